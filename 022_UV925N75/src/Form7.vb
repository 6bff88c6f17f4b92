''' <summary>
''' Shows a nine-row summary of database files and acts as a hub that hides itself while opening
''' forms for checking, repairing, missing items and pictures. On load it calls
''' Form1.rtn.Btrieve_Stat, then builds each row from Form1.rtn.DBuf, Form1.rtn.b_univers_table and
''' Form1.nc_max_card_factors. Quit calls Btrieve_Stat_Close, shows Form1 again and restores its
''' selection from Form1.return_ul. Check needs logins locked and a single user, and repair needs
''' Form1.DbCheckFlag to be True. Process_Get runs one Btrieve_Normal_Read driven by the public
''' fields, then stops at the first abort, end-of-file or not-found condition.
''' </summary>
Public Class Form7

    Inherits System.Windows.Forms.Form
    Public Abort, ErStat As Integer, ErMsg As String, EOFile As Integer, Eoc As Integer
    Public temp_selfil_line, temp_chain_selfil_line As String
    Public b_max_base_rcds, b_processed_count As Integer
    Public record_not_found, user_abort As Boolean
    Public u011_pathfile, u011_file_id, u011_low_value, u011_high_value As String
    Public u011_key_nr, u011_find_nr, u011_sample_rate As Short
    Public u011_current_selfil, u011_chain_selfil, u011_sales_ratio_report As Short

    Dim Gl_DB As New btrnet.Acc

    Public op_code As Short

    Public b_series_card_present As Boolean
    Public listbox_index As Int32
    Public which_card As Int16
    Public num_series_card As Integer = 1

    Private Sub Form7_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.Load
        Try
            Me.SetDesktopLocation(0, 0)
            ' The list is built from Form1.rtn.DBuf as it stands after Load_Table returns, so
            ' these two calls run in this order.
            Call Load_Table()

            Call Populate_List_Box()
            ' SetSelected(0) throws on an empty list, for example when Populate_List_Box caught an
            ' exception before adding any row.
            If ListBox1.Items.Count > 0 Then
                ListBox1.SetSelected(0, True)
            End If

        Catch ex As Exception
            MsgBox("Form7 Load rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Load_Table()
        Try
            Form1.rtn.Btrieve_Stat()

        Catch ex As Exception
            MsgBox("Load_Table rtn failed: " & ex.ToString)

        End Try
    End Sub

    Public Sub Populate_List_Box()
        Dim card_number As Integer
        Dim nc_file_ver, key_ch As String
        Dim d_ver, curr_ver As Integer
        Dim c_items As String
        Dim file_item As String
        Dim c_temp As String
        Dim c_temp1 As String

        Try

            ' Clearing uses its own update block, separate from the batch of added rows below.
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()

            ListBox1.BeginUpdate()
            ' Rows 1 to 9 read DBuf(1) to DBuf(9), and nc_max_card_factors is read at item - 1, so
            ' it is indexed 0 to 8.
            For item As Integer = 1 To 9
                ' Characters 1-2 of the buffer give the card number; a three-digit result gets one
                ' leading space, so 925 becomes " 925", while other widths are left unpadded.
                card_number = Form1.rtn.Convert_String_to_Integer(Mid(Form1.rtn.DBuf(item), 1, 2))
                c_temp = card_number
                If Len(c_temp) = 3 Then
                    c_temp = " " & c_temp
                End If
                ' Asc gives the character code of byte 5, so a byte with code 40 is displayed as
                ' 40.
                file_item = Asc(Mid(Form1.rtn.DBuf(item), 5, 1)) 'file item length


                ' Byte 6 becomes a hex string, and only its first two characters are shown, split
                ' by a dot, so "12" is displayed as "1.2".
                key_ch = Form1.rtn.Convert_String_to_Hex(Mid(Form1.rtn.DBuf(item), 6, 1)) 'num keys
                ' Bytes 7-10 are converted to the value shown in the version column, and a
                ' three-digit value gets a leading space, like the card number.
                d_ver = Form1.rtn.Convert_String_to_True_Integer(Mid(Form1.rtn.DBuf(item), 7, 4))
                c_temp1 = d_ver
                If Len(c_temp1) = 3 Then
                    c_temp1 = " " & c_temp1
                End If
                ' A two-character allocated-items count gets one leading space, so "50" becomes "
                ' 50".
                c_items = Form1.nc_max_card_factors(item - 1)  ' num items allocated
                If Len(c_items) = 2 Then
                    c_items = " " & c_items
                End If

                ' Column alignment depends on these fixed Space widths together with the
                ' single-space padding above, so values of other lengths shift the columns to
                ' their right.
                ListBox1.Items.Add(Form1.rtn.b_univers_table(item) & Space(7) & c_items & Space(10) & file_item & Space(10) & c_temp1 & Space(8) & c_temp & Space(10) & Mid(key_ch, 1, 1) & "." & Mid(key_ch, 2, 1))

            Next
            ListBox1.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)

        End Try
    End Sub



    Private Sub Button_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim flag As Integer = 1
        Try
            ' Btrieve_Stat_Close pairs with the Btrieve_Stat call made in Load_Table.
            Form1.rtn.Btrieve_Stat_Close()

            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Call Form1.Populate_List_Box()
            ' Form1's list is rebuilt first, so the saved index return_ul is applied to the fresh
            ' items.
            Form1.ListBox1.SelectedIndex = Form1.return_ul
            If Me.Visible = True Then
                Me.Close()
            End If


        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_CheckDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_CheckDB.Click
        Try
            ' Work goes ahead only when Form1.LockSystem equals Form1.NetSta.
            If Form1.LockSystem <> Form1.NetSta Then
                MsgBox("Logins must be disabled before this routine is run")
                Exit Sub
            End If

            ' A count of 1 means only this session is in, and any higher count blocks the check.
            If Form1.UserCount > 1 Then
                MsgBox("All other users must exit UNIVERS before this routine is run")
                Exit Sub
            End If

            Form8.SetDesktopLocation(0, 0)
            Form8.Visible = True
            Form8.Activate()

            ' Form7 is hidden rather than closed, so its fields and list remain for when it is
            ' shown again.
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_CheckDB_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_RepairDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_RepairDB.Click
        Try
            If Form1.DbCheckFlag = False Then
                MsgBox("CheckDb must be run first")
                Exit Sub
            End If
            Form11.SetDesktopLocation(0, 0)
            Form11.Visible = True
            Form11.Activate()

            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_RepairDB_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_Missing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Missing.Click
        Try
            Form10.SetDesktopLocation(0, 0)
            Form10.Visible = True
            Form10.Activate()

            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Missing_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_Pictures_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Pictures.Click
        Try
            Form13.SetDesktopLocation(0, 0)
            Form13.Visible = True
            Form13.Activate()

            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Pictures_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Process_Get()

        Try
            user_abort = False

            Abort = 0
            EOFile = 0
            record_not_found = False

            ' op_code, u011_key_nr and u011_low_value must be set before this call, because they
            ' supply the read parameters.
            Form1.rtn.Btrieve_Normal_Read(op_code, Abort, EOFile, u011_key_nr, u011_low_value, b_max_base_rcds, record_not_found, num_series_card, b_series_card_present)

            If b_max_base_rcds > 0 Then

            End If

            If user_abort = True Then

                MsgBox("User Abort")
                Exit Sub
            End If

            ' A Btrieve abort is reported to the user, while end-of-file and not-found below end
            ' the method silently.
            If Abort <> 0 Then

                MsgBox("Btrieve Abort")
                Exit Sub
            End If

            If EOFile <> 0 Then

                Exit Sub
            End If

            If record_not_found = True Then

                Exit Sub
            End If


        Catch ex As Exception
            MsgBox("Process_Get rtn failed: " & ex.ToString)
        End Try

    End Sub


    Public Sub Btrieve_Defaults()
        Try

            'initialize card types to series 900 normal cards
            Dim i As Integer

            For i = 1 To 9

                ' Slots 0 to 8 of card_type receive the values 1 to 9.
                Form1.rtn.card_type(i - 1) = i

            Next

            Exit Sub

        Catch ex As Exception
            MsgBox("Btrieve_Defaults rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
