' Handles the delete, modify, print and add actions of the table list. These actions keep three
' things in step: the ListBox1 rows, the univers_index_line array indexed by table number 1–999,
' and the index file that Unload_Table rewrites. Every list row starts with a space and a
' three-digit table number, so Mid$(…, 2, 3) recovers the number that keys univers_index_line and
' names the table's data file (rtn.m133dat plus three digits under data_path). Each action first
' calls Add_Canceled when an add is pending, so a half-entered add never survives another action.
' Adding runs through the two text boxes: the number box checks 1–999, and the description box
' calls Process_Add_Table, which updates the list, array and index file, then builds the data file
' through Form2 and hands control to it.
Imports System.IO
Imports UniversRtns
Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for confirmation, then removes the table from the list, the index array and the index
    ''' file, and deletes its data file if one exists; a No answer removes nothing.
    ''' </summary>
    Private Sub Button_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete.Click
        Dim response As MsgBoxResult
        Try
            If rtn.security_is_on Then
                ' Only the low four bits of the user's rights and of the required level are
                ' compared, e.g. user_rw 35 gives 3, which fails against a requirement of 20
                ' (giving 4).
                If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                    MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", _
                            MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If

            If add_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If

            response = MsgBox("OK to Delete report generator number " & Mid$(ListBox1.SelectedItem.ToString, 2, 3) & "? ", MsgBoxStyle.YesNo, "Delete Confirmation")
            If response = vbYes Then ' User chose Yes.
                ' The number comes from characters 2–4 of the row, so " 007 …" gives 7; setting
                ' that entry to Nothing makes Unload_Table skip it.
                ul = CInt(Mid$(ListBox1.SelectedItem.ToString, 2, 3))
                univers_index_line(ul) = Nothing
                ListBox1.Items.Remove(ListBox1.SelectedItem)

                ' The count must drop before Unload_Table runs, because that routine stops writing
                ' once it has written this many entries.
                univers_index_max_tables = univers_index_max_tables - 1
                Unload_Table()

                ' Unload_Table reports its own errors and returns normally, so this step runs
                ' either way; the name is built as in printing and adding, from the same
                ' three-digit number.
                Form2.univers_data_file_id = rtn.m133dat & Format$(ul, "000")
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                If File.Exists(Form2.univers_data_pathfile) Then File.Delete(Form2.univers_data_pathfile)
                MsgBox("Selected Item Deleted")
            Else
                MsgBox("Delete Canceled")
            End If
        Catch ex As Exception
            MsgBox("Button_Delete_Click rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Reads the selected table's record counts from its index line, labels Form2 with the number
    ''' and the 39-character description, then shows Form2 at the top left and hides this form.
    ''' </summary>
    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If

            ul = CInt(Mid$(ListBox1.SelectedItem.ToString, 2, 3))
            ' In the 78-character index line, positions 75–76 hold the data record count and 77–78
            ' the calculation record count, both read through rtn.Convert_String_to_Integer.
            univers_index_max_data_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(ul), 75, 2))
            univers_index_max_calc_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(ul), 77, 2))
            Form2.Label2.Text = "Table : " & Mid$(ListBox1.SelectedItem.ToString, 2, 3) + "   " + rtn.WipeOut(Mid$(univers_index_line(ul), 1, 39))
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False

        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub Button_Print_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If

            ' Only a right-button press starts a preview; the Click handler covers the printer
            ' path with doing_preview set to False.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Process_Print_Button reads doing_preview to choose the preview dialog over the
                ' print dialog, so it must be set first.
                doing_preview = True
                Process_Print_Button()
            End If


        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If

            doing_preview = False
            Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the shared print state for all listings (which_to_print "s", ul = 1) or for one
    ''' table (which_to_print "d"), then shows a preview or the print dialog according to
    ''' doing_preview. A No answer to either question returns before any print setting changes.
    ''' </summary>
    Public Sub Process_Print_Button()
        Dim response As MsgBoxResult
        Dim result As DialogResult
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                response = MsgBox("You have selected to print all Table Listings", MsgBoxStyle.YesNo, "Print Selection")
                If response = vbYes Then
                    printFont = New Font("Courier New", 7)
                    ul = 1
                    which_to_print = "s"
                Else
                    Exit Sub
                End If
            Else
                response = MsgBox("You have selected entry nr " & Mid$(ListBox1.SelectedItem.ToString, 2, 3) & " to be printed", MsgBoxStyle.YesNo, "Print Selection")
                If response = vbYes Then
                    printFont = New Font("Courier New", 7)
                    ' For one table, the record counts are read and Form2 loads the table from its
                    ' data file. Form2's ud and udc are reset to 1 after loading, and return_ul
                    ' keeps the list position.
                    ul = CInt(Mid$(ListBox1.SelectedItem.ToString, 2, 3))
                    univers_index_max_data_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(ul), 75, 2))
                    univers_index_max_calc_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(ul), 77, 2))
                    return_ul = ListBox1.SelectedIndex

                    doing_multi_pages_2 = False

                    Form2.univers_data_file_id = rtn.m133dat & Format$(ul, "000")
                    Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                    Form2.Load_Table()
                    Form2.ud = 1
                    Form2.udc = 1
                    which_to_print = "d"
                Else
                    Exit Sub
                End If
            End If


            ' The page counters are reset on every run, so a second print or preview starts again
            ' at page 1.
            print_page_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True

            Select Case which_to_print
                Case "d"
                    ' A page range is offered only when a single table is printed.
                    PrintDialog1.AllowSomePages = True
                Case "s"
                    PrintDialog1.AllowSomePages = False
                Case Else
            End Select
            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"


            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            printFont = New Font("Courier New", 7)

            If doing_preview = True Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                PrintPreviewDialog1.ShowDialog()
            Else
                result = PrintDialog1.ShowDialog()
                If result = DialogResult.OK Then
                    PrintDocument1.Print()
                End If
            End If

            ' Clearing the range afterwards stops a range chosen for one print from carrying over
            ' to the next dialog.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages

        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the index through file number 1 in ascending table order. It writes the lock value,
    ''' the table count and the stamped first buffer, then, for each non-empty line, the entry lock,
    ''' its three-digit number and the line itself.
    ''' </summary>
    Public Sub Unload_Table()
        Dim i As Integer = 1
        Dim rcd_count As Integer = 0

        Try
            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Write)

            'FILEIO - Writing the Administrative lock
            FilePut(1, univers_index_index_lock)

            'FILEIO - Writing the Administrative data
            FilePut(1, univers_index_max_tables)
            ' DateString is MM-dd-yyyy and TimeString is HH:mm:ss, so the buffer's first 12
            ' characters become a two-digit year, then month, day, hour, minute and second.
            Mid$(univers_index_first_buffer, 1, 2) = Mid$(DateString, 9, 2)
            Mid$(univers_index_first_buffer, 3, 2) = Mid$(DateString, 1, 2)
            Mid$(univers_index_first_buffer, 5, 2) = Mid$(DateString, 4, 2)
            Mid$(univers_index_first_buffer, 7, 2) = Mid$(TimeString, 1, 2)
            Mid$(univers_index_first_buffer, 9, 2) = Mid$(TimeString, 4, 2)
            Mid$(univers_index_first_buffer, 11, 2) = Mid$(TimeString, 7, 2)
            FilePut(1, univers_index_first_buffer, , False)

            Do Until i > 999
                ' In VB string comparison an empty line equals Nothing, so deleted and empty
                ' entries are both left out of the file.
                If univers_index_line(i) <> Nothing Then 'Write the whole table out - not just from modified line onward
                    'FILEIO - Writing the Table number
                    FilePut(1, univers_index_lock)
                    FilePut(1, Format$(i, "000"))

                    'FILEIO - Writing the Table data
                    FilePut(1, univers_index_line(i), , False)
                    rcd_count = rcd_count + 1
                    ' Stops once univers_index_max_tables entries are written. The count must
                    ' match the number of non-empty lines: a lower count leaves higher-numbered
                    ' tables out, and a higher one lets the loop run to 999.
                    If rcd_count = univers_index_max_tables Then Exit Do
                End If
                i = i + 1
            Loop
            FileClose(1)

        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub txt_add_table_nr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_nr.KeyPress
        Try
            ' Non-numeric or empty text makes CInt throw, which lands in the same Catch as an
            ' out-of-range number; the box is then cleared and keeps focus.
            If e.KeyChar = Chr(13) Then
                If CInt(txt_add_table_nr.Text) < 1 OrElse CInt(txt_add_table_nr.Text) > 999 Then Throw New ArgumentOutOfRangeException()
                add_table_nr = CInt(txt_add_table_nr.Text)
                ' This flag tells the Leave handler, which fires as focus moves to the description
                ' box, that the number is already checked.
                pressed_enter_in_nr_box = True
                e.Handled = True
                txt_add_table_description.Focus()

            End If

        Catch ex As System.Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Checks the number when focus leaves without Enter; the first Leave after an Enter only
    ''' clears the flag.
    ''' </summary>
    Private Sub txt_add_table_nr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_nr.Leave
        Try
            If pressed_enter_in_nr_box = True Then
                pressed_enter_in_nr_box = False
                Exit Sub
            End If
            If CInt(txt_add_table_nr.Text) < 1 OrElse CInt(txt_add_table_nr.Text) > 999 Then Throw New ArgumentOutOfRangeException()
            add_table_nr = CInt(txt_add_table_nr.Text)

        Catch ex As System.Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Enter completes whichever of add, copy or rename is pending. Each flag is tested on its own,
    ''' so every one that is set runs, in that order.
    ''' </summary>
    Private Sub txt_add_table_description_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_description.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                pressed_enter_in_description_box = True
                If add_in_progress = True Then
                    Process_Add_Table()
                End If
                If copy_in_progress Then
                    Process_Copy_Table()
                End If
                If rename_in_progress Then
                    Process_Rename_Table()
                End If
                e.Handled = True
            End If

        Catch ex As Exception
            MsgBox("txt_add_table_description_KeyPress rtn failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the box without Enter completes only an add; copy and rename still wait for Enter.
    ''' </summary>
    Private Sub txt_add_table_description_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_description.Leave
        Try
            If pressed_enter_in_description_box = True Then
                pressed_enter_in_description_box = False
                Exit Sub
            End If
            If add_in_progress = True Then Process_Add_Table()

        Catch ex As Exception
            MsgBox("txt_add_table_description_Leave rtn failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the entry and rejects a number already in use. It then adds the list row, builds
    ''' the index line, rewrites the index file, creates the table's data file through Form2 and
    ''' switches to Form2.
    ''' </summary>
    Public Sub Process_Add_Table()
        Dim response As MsgBoxResult

        Try
            response = MsgBox("You have entered " & vbCr & _
                              "Table number = " & Format$(add_table_nr, "000") & vbCr & _
                              "Table Descripiton = " & txt_add_table_description.Text, _
                              MsgBoxStyle.YesNo, "Is this Correct?")
            If response = vbYes Then
                If univers_index_line(add_table_nr) <> Nothing Then
                    MsgBox("Table already exists.")
                    Add_Canceled()
                    Exit Sub
                End If

                ListBox1.BeginUpdate()

                'set the table property info 
                univers_index_date_yr = CInt(Mid$(DateString, 7, 4))
                univers_index_date_mo = CInt(Mid$(DateString, 1, 2))
                univers_index_date_da = CInt(Mid$(DateString, 4, 2))
                ' Packs the date into two bytes: date1 = ((year - 1900) Mod 128) * 2 + month \ 8,
                ' and date2 = (month Mod 8) * 32 + day. The day uses the low 5 bits of date2, and
                ' bit 3 of the month goes into date1. Example: month 10, day 5 gives date2 = 2 * 32
                ' + 5 = 69. The year has 7 bits, so 2028 stores 0 again and the list adds the 128
                ' years back.
                univers_index_date1 = ((univers_index_date_yr - 1900) Mod 128) * 2 + Int(univers_index_date_mo / 8)
                ' Both packed values stay within 0–255 (at most 127 * 2 + 1 and 7 * 32 + 31), so
                ' each fits one Chr character at positions 41 and 42.
                univers_index_date2 = ((univers_index_date_mo - Int(univers_index_date_mo / 8) * 8) * 32) + univers_index_date_da

                ' The Mid$ statement overwrites the space-filled buffer. It cuts longer text and
                ' leaves trailing spaces after shorter text, so the description is always exactly
                ' 39 characters for the list columns and the index field.
                bypass_buffer = StrDup(39, " ")
                Mid$(bypass_buffer, 1, 39) = txt_add_table_description.Text
                txt_add_table_description.Text = bypass_buffer

                ' The row is a space, three digits, six spaces, the 39-character description, two
                ' spaces and mm/dd/yyyy; the other handlers rely on the number sitting at
                ' characters 2–4.
                ListBox1.Items.Add(" " & Format$(add_table_nr, "000").ToString _
                    & "      " & txt_add_table_description.Text _
                    & "  " & Format$(univers_index_date_mo, "00") & "/" & Format$(univers_index_date_da, "00") & "/" & (univers_index_date_yr))

                ListBox1.EndUpdate()
                ' Selecting the new last row lets the code below read the new table number back
                ' from SelectedItem.
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                ' The count rises before Unload_Table runs, so the new line falls within the
                ' number of entries it writes.
                univers_index_max_tables = univers_index_max_tables + 1

                ' Layout: 1–39 is the description, 40 a zero character, 41–42 the packed date,
                ' 75–76 the data count field seeded as Chr(1) then Chr(0), and 77–78 the
                ' calculation count left as zero characters.
                univers_index_line(add_table_nr) = StrDup(78, Chr(0))
                Mid$(univers_index_line(add_table_nr), 1, 39) = bypass_buffer
                Mid$(univers_index_line(add_table_nr), 41, 1) = Chr(univers_index_date1)
                Mid$(univers_index_line(add_table_nr), 42, 1) = Chr(univers_index_date2)
                Mid$(univers_index_line(add_table_nr), 75, 1) = Chr(1)

                'write out the new file
                Unload_Table()
                txt_add_table_nr.Text = Nothing
                txt_add_table_description.Text = Nothing
                txt_add_table_nr.Visible = False
                txt_add_table_description.Visible = False
                Label5.Visible = False
                Label6.Visible = False
                add_in_progress = False


                'create the data file itself 
                ul = CInt(Mid$(ListBox1.SelectedItem.ToString, 2, 3))

                ' The new data file gets a blank record 0, a header built from rtn.z_ver and
                ' rtn.z_user, and a zero-filled record 1. It also gets one "C" item reading
                ' "Report Generator" at row 1, column 1, placed by Update_UD_Items_To_Table.
                Form2.univers_data(0) = Space(48)
                Form2.univers_data_first_buffer = rtn.z_ver & rtn.z_user & vbNullChar & vbNullChar & "  UNIVERS -- (c) 1986 --" & Space(16)
                Form2.univers_data(1) = StrDup(48, Chr(0))
                Form2.ud_start_row = 1
                Form2.ud_start_col = 1
                Form2.ud_item_type = "C"
                Form2.ud_data = "Report Generator"
                Form2.ud = 1
                Form2.Update_UD_Items_To_Table()

                ' The id and path must be set before Form2.Unload_Table writes the table out.
                Form2.univers_data_file_id = rtn.m133dat & Format$(ul, "000")
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                Form2.Unload_Table()

                Form2.Label2.Text = "Table : " & Mid$(ListBox1.SelectedItem.ToString, 2, 3) + "   " + rtn.WipeOut(Mid$(univers_index_line(ul), 1, 39))

                'set the max values for the calculation and data portions of the report generator
                univers_index_max_data_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(add_table_nr), 75, 2))
                univers_index_max_calc_rcds = rtn.Convert_String_to_Integer(Mid$(univers_index_line(ul), 77, 2))

                Form2.SetDesktopLocation(0, 0)
                Form2.Visible = True
                Form2.Activate()
                Form2.something_changed = True
                Me.Visible = False

            Else
                Add_Canceled()
            End If

        Catch ex As System.Exception
            MsgBox("Process_Add_Table rtn failed: " & ex.ToString())
        End Try
    End Sub

End Class
