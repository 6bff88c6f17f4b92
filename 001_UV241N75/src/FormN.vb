''' <summary>
''' Edits one step held by Form2orig: a two-digit addition line plus four value-table numbers, all
''' packed into the fixed-width text Form2orig.ud_data. Load unpacks that text by character
''' position, fills four combo boxes from a binary index file, and preselects the entries whose
''' numbers match. The combo and numeric handlers keep the unpacked values in fields and set
''' Form2orig.something_changed only when a value really differs, while row and column go straight
''' back to Form2orig. Done and Repeat validate through chk_for_unchecked_srch_fields, repack the
''' text in the same layout and hand it to Form2orig.Process_Done_Logic.
''' </summary>
Public Class FormN
    ''' <summary>
    ''' Kept as two characters to fit the fixed layout; it comes from positions 5-6 of ud_data at
    ''' load, or from Format(..., "00") when the numeric field is left.
    ''' </summary>
    Public ud_data_addition_line As String
    ''' <summary>
    ''' Table numbers are held as integers, and "000 None" counts as 0. Assigning the Mid text
    ''' converts it implicitly, so "012" becomes 12.
    ''' </summary>
    Public ud_data_value_table1 As Integer
    Public ud_data_value_table2 As Integer
    Public ud_data_value_table3 As Integer
    Public ud_data_value_table4 As Integer
    ''' <summary>
    ''' Built in Populate from Form1.rtn fields and joined to Form1.data_path to name the index
    ''' file.
    ''' </summary>
    Dim value_index_file_id As String
    Dim value_index_pathfile As String
    ''' <summary>
    ''' Receives the lock byte of the header and then of each record, which is read only to move
    ''' past it.
    ''' </summary>
    Dim value_index_lock As Byte
    ''' <summary>
    ''' Declared as Int16 so FileGet reads exactly two bytes for the record count.
    ''' </summary>
    Dim value_index_max_tables As Int16
    Dim value_index_first_buffer As String
    Dim value_index_nr As String
    Dim value_index_name As String
    ''' <summary>
    ''' Receives the 34 bytes after each name, which this form skips.
    ''' </summary>
    Dim bypass_buffer As String


    Private Sub FormN_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)

            ud_data_addition_line = Mid(Form2orig.ud_data, 5, 2)
            ud_data_value_table1 = Mid(Form2orig.ud_data, 26, 3)
            ud_data_value_table2 = Mid(Form2orig.ud_data, 30, 3)
            ud_data_value_table3 = Mid(Form2orig.ud_data, 34, 3)
            ud_data_value_table4 = Mid(Form2orig.ud_data, 38, 3)
            ' A Value outside the control's Minimum..Maximum throws, which lands in the Catch
            ' below and skips the rest of the load.
            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col
            num_addition_line.Value = Val(ud_data_addition_line)

            ' Must run after the unpacking above, because it compares each record number with the
            ' ud_data_value_table fields to choose the preselected items.
            Populate_cbo_srch_card_type()

            ' Starting with No checked means the Yes handler opens FormType only when the user
            ' picks Yes.
            rb_change_type_no.Checked = True

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("FormN_Load rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub cbo_value_table1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table1.SelectedValueChanged
        Try
            cbo_value_table1.BackColor = Color.White

            ' Takes the text before the first space, which is the three-digit number, and compares
            ' it numerically with the stored value, so "012" matches 12. This early exit also
            ' absorbs the SelectedIndex changes Populate makes, so loading does not set
            ' something_changed.
            If Mid(cbo_value_table1.SelectedItem.ToString, 1, InStr(cbo_value_table1.SelectedItem.ToString, " ") - 1) = ud_data_value_table1 Then
                Exit Sub
            End If

            ' Index 0 is always "000 None". Moving to index 1 fires this handler again with the
            ' first file entry, which is then stored and sets something_changed.
            If cbo_value_table1.SelectedIndex = 0 Then
                MsgBox("You must have the first table selected to something")
                cbo_value_table1.SelectedIndex = 1
                Exit Sub
            End If

            ' The stored value reaches Form2orig only when Done or Repeat repacks ud_data.
            ud_data_value_table1 = Mid(cbo_value_table1.SelectedItem.ToString, 1, InStr(cbo_value_table1.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("cbo_value_table1_SelectedValueChanged rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub cbo_value_table2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table2.SelectedValueChanged
        Try
            cbo_value_table2.BackColor = Color.White

            If Mid(cbo_value_table2.SelectedItem.ToString, 1, InStr(cbo_value_table2.SelectedItem.ToString, " ") - 1) = ud_data_value_table2 Then
                Exit Sub
            End If

            ' Unlike table1, tables 2 to 4 accept "000 None", which stores 0.
            ud_data_value_table2 = Mid(cbo_value_table2.SelectedItem.ToString, 1, InStr(cbo_value_table2.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("cbo_value_table2_SelectedValueChanged rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub cbo_value_table3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table3.SelectedValueChanged
        Try
            cbo_value_table3.BackColor = Color.White

            If Mid(cbo_value_table3.SelectedItem.ToString, 1, InStr(cbo_value_table3.SelectedItem.ToString, " ") - 1) = ud_data_value_table3 Then
                Exit Sub
            End If

            ud_data_value_table3 = Mid(cbo_value_table3.SelectedItem.ToString, 1, InStr(cbo_value_table3.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("cbo_value_table3_SelectedValueChanged rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub cbo_value_table4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_value_table4.SelectedValueChanged
        Try
            cbo_value_table4.BackColor = Color.White

            If Mid(cbo_value_table4.SelectedItem.ToString, 1, InStr(cbo_value_table4.SelectedItem.ToString, " ") - 1) = ud_data_value_table4 Then
                Exit Sub
            End If

            ud_data_value_table4 = Mid(cbo_value_table4.SelectedItem.ToString, 1, InStr(cbo_value_table4.SelectedItem.ToString, " ") - 1)
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("cbo_value_table4_SelectedValueChanged rtn failed: " & ex.ToString())
        End Try
    End Sub

    Public Sub Populate_cbo_srch_card_type()
        Dim counter As Integer

        Try
            ' Each combo is cleared and seeded with "000 None" at index 0, so file record n ends
            ' up at index n. The second BeginUpdate stays open through the loop and is closed by
            ' the EndUpdate calls after FileClose.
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

            value_index_file_id = Form1.rtn.m202ndx & Form1.rtn.z_ver & Form1.rtn.z_user
            value_index_pathfile = Form1.data_path & value_index_file_id
            ' Binary mode reads raw bytes, and FileGet into a String reads as many characters as
            ' the string currently holds. That is why each buffer is set with Space before it is
            ' read.
            FileOpen(1, value_index_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
            ' The header is 1 lock byte, a 2-byte Int16 count and 75 bytes, 78 bytes in all, the
            ' same size as each record below.
            FileGet(1, value_index_lock)
            FileGet(1, value_index_max_tables)
            value_index_first_buffer = Space(75)
            FileGet(1, value_index_first_buffer)

            ' Stops at end of file or after value_index_max_tables records, whichever comes first.
            Do Until EOF(1) Or counter >= value_index_max_tables
                ' Each record holds 1 lock byte, a 3-character number, a 40-character name and 34
                ' skipped bytes, 78 bytes in all.
                FileGet(1, value_index_lock)
                value_index_nr = Space(3)
                FileGet(1, value_index_nr)
                value_index_name = Space(40)
                FileGet(1, value_index_name)
                bypass_buffer = Space(34)
                FileGet(1, bypass_buffer)
                cbo_value_table1.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table2.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table3.Items.Add(value_index_nr & " " & value_index_name)
                cbo_value_table4.Items.Add(value_index_nr & " " & value_index_name)
                ' Incremented before selecting because "000 None" sits at index 0; the third
                ' record, for example, is at index 3.
                counter = counter + 1
                ' Val turns the three-digit text into a number, so "012" matches a stored 12.
                ' Setting SelectedIndex fires the matching change handler, which exits early
                ' because the values are equal.
                If Val(value_index_nr) = ud_data_value_table1 Then cbo_value_table1.SelectedIndex = counter
                If Val(value_index_nr) = ud_data_value_table2 Then cbo_value_table2.SelectedIndex = counter
                If Val(value_index_nr) = ud_data_value_table3 Then cbo_value_table3.SelectedIndex = counter
                If Val(value_index_nr) = ud_data_value_table4 Then cbo_value_table4.SelectedIndex = counter
            Loop

            FileClose(1)
            cbo_value_table1.EndUpdate()
            cbo_value_table2.EndUpdate()
            cbo_value_table3.EndUpdate()
            cbo_value_table4.EndUpdate()

            '-----------------------------------
            'Set default blank values
            '-----------------------------------
            If cbo_value_table1.SelectedIndex = -1 Then cbo_value_table1.SelectedIndex = 1
            ' For tables 2 to 4, an unmatched number falls back to "000 None". Table1 falls back
            ' to index 1, the first file entry, because it may not be None. If the stored value
            ' was not 0, this fallback runs the change handler, which stores 0 and sets
            ' something_changed.
            If cbo_value_table2.SelectedIndex = -1 Then cbo_value_table2.SelectedIndex = 0
            If cbo_value_table3.SelectedIndex = -1 Then cbo_value_table3.SelectedIndex = 0
            If cbo_value_table4.SelectedIndex = -1 Then cbo_value_table4.SelectedIndex = 0
            '-----------------------------------

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & ex.ToString())
        End Try


    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            '-------------------------------------------
            'define 
            Dim hold_ud As Integer
            Dim some_string As String
            '-------------------------------------------

            hold_ud = Form2orig.ud
            ' The ud saved just above is restored after Process_Done_Logic and used to reselect
            ' the list row. Validation reports its result through Form2orig.flash_error.
            Call chk_for_unchecked_srch_fields()

            If Form2orig.flash_error = True Then
                Exit Sub
            End If

            ' Uses the same layout that FormN_Load reads back. Format pads to three digits, so
            ' table 7 becomes "007", and Chr(0) is appended as character 41.
            some_string = "Add " & RSet(ud_data_addition_line, 2) _
            & " - Name from V-Tbl " _
            & Format(ud_data_value_table1, "000") & " " _
            & Format(ud_data_value_table2, "000") & " " _
            & Format(ud_data_value_table3, "000") & " " _
            & Format(ud_data_value_table4, "000") & Chr(0)
            Form2orig.ud_data = some_string
            Form2orig.Process_Done_Logic()
            ' ListBox1 is zero-based while ud counts from 1, hence the minus one.
            ' Process_Insert_Logic then works from that reselected row.
            Form2orig.ud = hold_ud
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            Form2orig.Process_Insert_Logic()

            ' Focus returns to the row field so the next step can be entered on this form.
            num_row.Focus()

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            Dim some_string As String

            Call chk_for_unchecked_srch_fields()

            If Form2orig.flash_error = True Then
                Exit Sub
            End If

            ' Same packing as Button_Repeat_Click, but here the form closes after
            ' Process_Done_Logic instead of inserting another step.
            some_string = "Add " & RSet(ud_data_addition_line, 2) _
            & " - Name from V-Tbl " _
            & Format(ud_data_value_table1, "000") & " " _
            & Format(ud_data_value_table2, "000") & " " _
            & Format(ud_data_value_table3, "000") & " " _
            & Format(ud_data_value_table4, "000") & Chr(0)
            Form2orig.ud_data = some_string
            Form2orig.Process_Done_Logic()

            Me.Close()

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString())
        End Try
    End Sub


    Public Sub chk_for_unchecked_srch_fields()
        Dim number_of_error_fields As Integer = 0

        Try
            ' Cleared first so a failure from an earlier call does not block this one; callers
            ' read this shared flag right after the call.
            Form2orig.flash_error = False

            ' Only the first table is required; tables 2 to 4 may stay at "000 None". The table1
            ' change handler resets the red background to white once a choice is made.
            If cbo_value_table1.SelectedItem = Nothing Then
                cbo_value_table1.BackColor = Color.Red
                Form2orig.flash_error = True
                If number_of_error_fields = 0 Then number_of_error_fields = 1
            End If

            If Form2orig.flash_error = True Then
                MsgBox("Must select a search criteria" & Chr(13) & "option before proceeding", MsgBoxStyle.Exclamation)
                ' number_of_error_fields picks which control gets focus. Only table1 is checked,
                ' so case 1 is the only case.
                Select Case number_of_error_fields
                    Case 1 : cbo_value_table1.Focus()
                End Select
            End If

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub num_addition_line_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_addition_line.Leave
        Try

            ' Compares as numbers, so a stored "05" and a shown 5 count as equal. A real change is
            ' stored as two digits, so 5 becomes "05".
            If Convert.ToDouble(num_addition_line.Value) = Val(ud_data_addition_line) Then
                Exit Sub
            End If

            ud_data_addition_line = Format(num_addition_line.Value, "00")
            Form2orig.something_changed = True

        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("num_addition_line_Leave rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try

            If rb_change_type_yes.Checked = True Then
                ' ShowDialog blocks until FormType closes, so which_type is read only after the
                ' user has finished there.
                FormType.ShowDialog()
                ' If FormType leaves which_type as "N", this dialog stays open with No
                ' re-selected. Any other value closes it. Setting Checked to False fires this
                ' handler again, but the Checked test stops it there.
                If Form2orig.which_type = "N" Then
                    rb_change_type_yes.Checked = False
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString())
        End Try
    End Sub



    Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            ' Row and column are written straight into Form2orig, unlike the other fields, which
            ' wait for Done or Repeat.
            If num_row.Value = Form2orig.ud_start_row Then Exit Sub
            Form2orig.ud_start_row = num_row.Value
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("num_row_Leave rtn failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            If num_col.Value = Form2orig.ud_start_col Then Exit Sub
            Form2orig.ud_start_col = num_col.Value
            Form2orig.something_changed = True
        Catch ex As Exception      'Catch any errors which might occur
            MsgBox("num_col_Leave rtn failed: " & ex.ToString())
        End Try
    End Sub

End Class
