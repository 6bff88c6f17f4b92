''' <summary>
''' Edits one fixed-layout entry held in Form2orig.ud_data: a two-digit card type, a three-digit
''' item number and four three-digit value table numbers, plus a start row and column kept on
''' Form2orig. Load slices the entry into the ud_data_* fields by character position, fills the card
''' type and item lists from Form1's arrays and fills the four table lists from a binary index file.
''' Each list's change handler writes the list's leading number back into those fields and sets
''' Form2orig.something_changed. Setting SelectedIndex in code raises the same handlers, so each
''' handler returns early when the number already matches the stored field. Done and Repeat first
''' run chk_for_unchecked_srch_fields, then rebuild ud_data in the same layout that Load reads and
''' pass it to Form2orig.Process_Done_Logic.
''' </summary>
Public Class FormV
    ''' <summary>
    ''' Parsed fields of the entry, used both as starting values and as the current choice. Card
    ''' type and item number are Byte, so a field above 255 raises an overflow that the surrounding
    ''' Catch reports in a message box.
    ''' </summary>
    Public ud_data_card_type As Byte
    Public ud_data_item_nr As Byte
    Public ud_data_value_table1 As Integer
    Public ud_data_value_table2 As Integer
    Public ud_data_value_table3 As Integer
    Public ud_data_value_table4 As Integer
    ''' <summary>
    ''' Read state for Populate_cbo_value_tables: the index file name and path, the lock byte read
    ''' per record, the table count from the header, and string buffers whose length decides how
    ''' many characters each FileGet reads.
    ''' </summary>
    Private value_index_file_id As String
    Private value_index_pathfile As String
    Private value_index_lock As Byte
    Private value_index_max_tables As Int16
    Private value_index_first_buffer As String
    Private value_index_nr As String
    Private value_index_name As String
    Private bypass_buffer As String


    Private Sub FormV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)
            ' Positions match the layout Done writes. For "C-Type 03 Item 012 V-Tbl 005 000 000
            ' 000", Mid at 8 gives "03", Mid at 16 gives "012", and Mid at 26, 30, 34 and 38 gives
            ' the four tables; implicit conversion turns these into 3, 12, 5, 0, 0 and 0.
            ud_data_card_type = Mid(Form2orig.ud_data, 8, 2)
            ud_data_item_nr = Mid(Form2orig.ud_data, 16, 3)
            ud_data_value_table1 = Mid(Form2orig.ud_data, 26, 3)
            ud_data_value_table2 = Mid(Form2orig.ud_data, 30, 3)
            ud_data_value_table3 = Mid(Form2orig.ud_data, 34, 3)
            ud_data_value_table4 = Mid(Form2orig.ud_data, 38, 3)

            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col

            ' Selecting the stored card type here raises the card type handler, which builds the
            ' item list when the type passes validation.
            Populate_cbo_srch_card_type(1)

            Populate_cbo_value_tables()

            ' Only the Yes button has a handler, so setting No opens no dialog.
            rb_change_type_no.Checked = True

        Catch ex As Exception
            MsgBox("FormV_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_value_table1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table1.SelectedValueChanged
        Try
            cbo_value_table1.BackColor = Color.White
            ' Takes the text before the first space, so "005 Name" gives "005", which compares
            ' equal to a stored 5. An equal number exits, so selections made in code during
            ' loading flag no change.
            If Mid(cbo_value_table1.SelectedItem.ToString, 1, InStr(cbo_value_table1.SelectedItem.ToString, " ") - 1) = ud_data_value_table1 Then Exit Sub
            ' Index 0 is "000 None", which table 1 may not use. Moving to index 1 raises this
            ' handler again for the first real table.
            If cbo_value_table1.SelectedIndex = 0 Then
                MsgBox("You must have the first table selected to something")
                cbo_value_table1.SelectedIndex = 1
                Exit Sub

            End If
            ud_data_value_table1 = Mid(cbo_value_table1.SelectedItem.ToString, 1, InStr(cbo_value_table1.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_value_table1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_value_table2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table2.SelectedValueChanged
        Try
            cbo_value_table2.BackColor = Color.White
            ' Unlike table 1, tables 2 to 4 accept "000 None", which stores 0.
            If Mid(cbo_value_table2.SelectedItem.ToString, 1, InStr(cbo_value_table2.SelectedItem.ToString, " ") - 1) = ud_data_value_table2 Then Exit Sub

            ud_data_value_table2 = Mid(cbo_value_table2.SelectedItem.ToString, 1, InStr(cbo_value_table2.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_value_table2_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_value_table3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table3.SelectedValueChanged
        Try
            cbo_value_table3.BackColor = Color.White
            If Mid(cbo_value_table3.SelectedItem.ToString, 1, InStr(cbo_value_table3.SelectedItem.ToString, " ") - 1) = ud_data_value_table3 Then Exit Sub

            ud_data_value_table3 = Mid(cbo_value_table3.SelectedItem.ToString, 1, InStr(cbo_value_table3.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_value_table3_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_value_table4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table4.SelectedValueChanged
        Try
            cbo_value_table4.BackColor = Color.White
            If Mid(cbo_value_table4.SelectedItem.ToString, 1, InStr(cbo_value_table4.SelectedItem.ToString, " ") - 1) = ud_data_value_table4 Then Exit Sub

            ud_data_value_table4 = Mid(cbo_value_table4.SelectedItem.ToString, 1, InStr(cbo_value_table4.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_value_table4_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_srch_card_type1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_card_type1.SelectedValueChanged
        Try
            cbo_srch_card_type1.BackColor = Color.White
            Dim rtn_code As Boolean
            ' Form2orig.validate_lb_srch_card_type decides whether the picked type may be used; on
            ' False the selection is put back and nothing is stored.
            rtn_code = Form2orig.validate_lb_srch_card_type(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1))
            If rtn_code = False Then
                ' If the rejected type is the stored one, the list falls back to its first entry.
                ' Otherwise it returns to the stored type at index type minus one, so type 4 goes
                ' to index 3. Either move raises this handler again.
                If Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_data_card_type Then
                    cbo_srch_card_type1.SelectedIndex = 0
                Else
                    cbo_srch_card_type1.SelectedIndex = ud_data_card_type - 1
                End If
                Exit Sub
            End If
            ' When the type equals the stored one, as when Load preselects it, only the item list
            ' is rebuilt and no change is flagged.
            If Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_data_card_type Then
                Populate_cbo_srch_item_nr(1)
                Exit Sub
            End If


            ud_data_card_type = Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1)
            ' The old item list moves to index 1, or to index 0 when it holds one entry. A change
            ' there raises the item handler, which can store that entry's number, so the rebuilt
            ' list preselects the same position when the new type has that many items.
            If cbo_srch_item_nr1.Items.Count = 0 Then
                'do nothing
            Else
                cbo_srch_item_nr1.SelectedIndex = Math.Min(1, cbo_srch_item_nr1.Items.Count - 1)
            End If

            Populate_cbo_srch_item_nr(1)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_srch_card_type1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Populate_cbo_srch_card_type(ByVal which_one)
        Try
            ' Only which_one = 1 is handled; any other value leaves the lists as they are.
            If which_one = 1 Then
                cbo_srch_card_type1.BeginUpdate()
                cbo_srch_card_type1.Items.Clear()
                cbo_srch_card_type1.EndUpdate()

                cbo_srch_card_type1.BeginUpdate()
                ' Entries read "n name" with n from 1 to 9 and names from Form1.nc_card_name(0 to
                ' 8). A type therefore sits at index number minus one, and the handlers recover
                ' the number by cutting before the first space.
                cbo_srch_card_type1.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type1.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type1.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type1.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type1.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type1.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type1.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type1.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type1.Items.Add("9 " & Form1.nc_card_name(8))
                cbo_srch_card_type1.EndUpdate()
                ' Only types 1 to 9 can be preselected; any other value, including 0, hides the
                ' item list.
                If ud_data_card_type > 0 And ud_data_card_type < 10 Then
                    cbo_srch_card_type1.SelectedIndex = ud_data_card_type - 1
                    cbo_srch_item_nr1.Visible = True
                Else
                    cbo_srch_card_type1.SelectedItem = 0
                    cbo_srch_item_nr1.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_srch_item_nr1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_item_nr1.SelectedValueChanged
        Try
            cbo_srch_item_nr1.BackColor = Color.White
            If Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1) = ud_data_item_nr Then Exit Sub
            ud_data_item_nr = Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1)

            Dim ok_factor As Byte
            ' Card and item numbers are one-based, so both are lowered by one to index
            ' Form1.nf_type.
            ok_factor = Form1.nf_type(ud_data_card_type - 1, ud_data_item_nr - 1)
            If ok_factor = 0 Then
            ElseIf ok_factor = 1 Then
            End If
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_srch_item_nr1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Populate_cbo_srch_item_nr(ByVal which_one)
        Try
            If which_one = 1 Then
                ' The item list is cleared on every call, which also clears its selection before
                ' the new entries are added.
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()
                If ud_data_card_type > 0 And ud_data_card_type < 10 Then
                    cbo_srch_item_nr1.BeginUpdate()

                    Dim end_nr As Integer
                    ' Form1.nc_max_card_factors gives the item count for the type. Each entry is
                    ' the number formatted by "##0", so 7 gives "7", followed by the name from
                    ' Form1.nf_name.
                    end_nr = Form1.nc_max_card_factors(ud_data_card_type - 1)
                    Dim x As Integer

                    For x = 1 To end_nr
                        cbo_srch_item_nr1.Items.Add(Format(x, "##0") & " " & Form1.nf_name(ud_data_card_type - 1, x - 1))
                    Next
                    cbo_srch_item_nr1.EndUpdate()

                    ' An item number is preselected only when it lies between 1 and the count.
                    ' Item 12 on a type with 10 items leaves nothing selected, which
                    ' chk_for_unchecked_srch_fields then reports.
                    If ud_data_card_type > 0 And ud_data_item_nr <= Form1.nc_max_card_factors(ud_data_card_type - 1) And ud_data_item_nr > 0 Then
                        cbo_srch_item_nr1.SelectedIndex = ud_data_item_nr - 1
                    End If
                Else
                    cbo_srch_item_nr1.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    Public Sub Populate_cbo_value_tables()
        Dim ix As Integer
        Try
            ' Each list starts with "000 None" at index 0, so the nth record read from the file
            ' lands at index n.
            cbo_value_table1.BeginUpdate()
            cbo_value_table1.Items.Clear()
            cbo_value_table1.EndUpdate()
            cbo_value_table1.BeginUpdate()
            cbo_value_table1.Items.Add("000 None")
            cbo_value_table2.BeginUpdate()
            cbo_value_table2.Items.Clear()
            cbo_value_table2.EndUpdate()
            cbo_value_table2.BeginUpdate()
            cbo_value_table2.Items.Add("000 None")
            cbo_value_table3.BeginUpdate()
            cbo_value_table3.Items.Clear()
            cbo_value_table3.EndUpdate()
            cbo_value_table3.BeginUpdate()
            cbo_value_table3.Items.Add("000 None")
            cbo_value_table4.BeginUpdate()
            cbo_value_table4.Items.Clear()
            cbo_value_table4.EndUpdate()
            cbo_value_table4.BeginUpdate()
            cbo_value_table4.Items.Add("000 None")

            ' The index file name joins three values from Form1.rtn and is looked up under
            ' Form1.data_path.
            value_index_file_id = Form1.rtn.m202ndx & Form1.rtn.z_ver & Form1.rtn.z_user
            value_index_pathfile = Form1.data_path & value_index_file_id

            ' File number 1 is fixed, so no other file may be open under that number while this
            ' runs.
            FileOpen(1, value_index_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            ' Header: a lock byte, an Int16 table count, then 75 characters read only to move past
            ' them.
            FileGet(1, value_index_lock)
            FileGet(1, value_index_max_tables)

            value_index_first_buffer = Space(75)
            FileGet(1, value_index_first_buffer, , False)

            ' Stops at end of file or after value_index_max_tables records, whichever comes first;
            ' ix counts the records added.
            Do Until EOF(1) Or ix >= value_index_max_tables

                ' Each record holds a lock byte that is read and dropped, a three-character table
                ' number, a 40-character name and 34 skipped characters.
                FileGet(1, value_index_lock)

                value_index_nr = Space(3)
                FileGet(1, value_index_nr, , False)

                value_index_name = Space(40)
                FileGet(1, value_index_name, , False)

                bypass_buffer = Space(34)
                FileGet(1, bypass_buffer, , False)

                cbo_value_table1.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table2.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table3.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table4.Items.Add(value_index_nr & " " & value_index_name)
                ' ix is raised before the match checks because index 0 holds "000 None", so the
                ' third record read sits at index 3.
                ix += 1
                ' Val turns "005" into 5 for comparison with the stored numbers. A match sets
                ' SelectedIndex, which raises that list's handler, and the equal number makes the
                ' handler exit.
                If Val(value_index_nr) = ud_data_value_table1 Then
                    cbo_value_table1.SelectedIndex = ix
                End If
                If Val(value_index_nr) = ud_data_value_table2 Then
                    cbo_value_table2.SelectedIndex = ix
                End If
                If Val(value_index_nr) = ud_data_value_table3 Then
                    cbo_value_table3.SelectedIndex = ix
                End If
                If Val(value_index_nr) = ud_data_value_table4 Then
                    cbo_value_table4.SelectedIndex = ix
                End If
            Loop
            FileClose(1)
            cbo_value_table1.EndUpdate()
            cbo_value_table2.EndUpdate()
            cbo_value_table3.EndUpdate()
            cbo_value_table4.EndUpdate()
            ' A stored number not found in the file leaves a list unselected. Table 1 then falls
            ' to its first real table and tables 2 to 4 fall to "000 None". The handlers store the
            ' new number and flag a change unless it already equals the stored one.
            If cbo_value_table1.SelectedIndex = -1 Then
                cbo_value_table1.SelectedIndex = 1
            End If
            If cbo_value_table2.SelectedIndex = -1 Then
                cbo_value_table2.SelectedIndex = 0
            End If
            If cbo_value_table3.SelectedIndex = -1 Then
                cbo_value_table3.SelectedIndex = 0
            End If
            If cbo_value_table4.SelectedIndex = -1 Then
                cbo_value_table4.SelectedIndex = 0
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_value_tables rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click

        Try
            ' Form2orig.ud is one-based, since ListBox1 is selected at ud minus one. It is saved
            ' before Process_Done_Logic so the same position can be reselected and passed on to
            ' Process_Insert_Logic while this form stays open.
            Dim holder_ud As Integer
            holder_ud = Form2orig.ud

            chk_for_unchecked_srch_fields()
            ' chk_for_unchecked_srch_fields reports its result only through Form2orig.flash_error.
            If Form2orig.flash_error = True Then Exit Sub

            ' Same layout Load slices: a two-digit type, a three-digit item and tables, single
            ' spaces between tables, ending in Chr(0). Type 3, item 12 and tables 5, 0, 0, 0 give
            ' "C-Type 03 Item 012 V-Tbl 005 000 000 000" plus Chr(0).
            Form2orig.ud_data = "C-Type " & Format(ud_data_card_type, "00") & _
                                " Item " & Format(ud_data_item_nr, "000") & _
                                " V-Tbl " & Format(ud_data_value_table1, "000") & _
                                " " & Format(ud_data_value_table2, "000") & _
                                " " & Format(ud_data_value_table3, "000") & _
                                " " & Format(ud_data_value_table4, "000") & "" & Chr(0)

            Form2orig.Process_Done_Logic()

            Form2orig.ud = holder_ud
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            Form2orig.Process_Insert_Logic()
            num_row.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click

        Try

            chk_for_unchecked_srch_fields()
            If Form2orig.flash_error = True Then Exit Sub

            ' Built the same way as in Repeat, so a layout change must be made here, in Repeat and
            ' in the Mid positions in Load.
            Form2orig.ud_data = "C-Type " & Format(ud_data_card_type, "00") & _
                                " Item " & Format(ud_data_item_nr, "000") & _
                                " V-Tbl " & Format(ud_data_value_table1, "000") & _
                                " " & Format(ud_data_value_table2, "000") & _
                                " " & Format(ud_data_value_table3, "000") & _
                                " " & Format(ud_data_value_table4, "000") & "" & Chr(0)

            Form2orig.Process_Done_Logic()

            ' The form closes only after Process_Done_Logic returns without throwing; on an
            ' exception the Catch reports it and the form stays open.
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub chk_for_unchecked_srch_fields()
        ' pos keeps the first empty field, 1 for card type and 2 for item, so focus goes to the
        ' upper field even when both are empty.
        Dim pos As Integer = 0
        Try
            ' flash_error is reset on every call and is the only result callers see.
            Form2orig.flash_error = False
            If cbo_srch_card_type1.SelectedItem = Nothing Then
                ' Red marks the empty list until its handler sets the colour back to white on the
                ' next selection.
                cbo_srch_card_type1.BackColor = Color.Red
                Form2orig.flash_error = True
                If pos = 0 Then
                    pos = 1
                End If
            End If
            If cbo_srch_item_nr1.SelectedItem = Nothing Then
                cbo_srch_item_nr1.BackColor = Color.Red
                Form2orig.flash_error = True
                If pos = 0 Then
                    pos = 2
                End If
            End If

            If Form2orig.flash_error = True Then
                MsgBox("Must select a search criteria" & Chr(13) & "option before proceeding", vbExclamation)
                Select Case pos
                    Case 1
                        cbo_srch_card_type1.Focus()
                    Case 2
                        cbo_srch_item_nr1.Focus()
                End Select
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            ' CheckedChanged also fires when Yes is cleared below, so acting only when Checked
            ' keeps that from reopening FormType.
            If rb_change_type_yes.Checked = True Then
                FormType.ShowDialog()
                ' When which_type comes back "V", Yes is unchecked and this form stays open. Any
                ' other result closes it.
                If Form2orig.which_type = "V" Then
                    rb_change_type_yes.Checked = False
                    Exit Sub
                End If
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_row_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            ' Row and column are written to Form2orig when the field loses focus, and only a
            ' different value flags a change.
            If num_row.Value = Form2orig.ud_start_row Then Exit Sub
            Form2orig.ud_start_row = num_row.Value
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            ' Same rule as the row field, applied to the start column.
            If num_col.Value = Form2orig.ud_start_col Then Exit Sub
            Form2orig.ud_start_col = num_col.Value
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
