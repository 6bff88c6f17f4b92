''' <summary>
''' Edits one "C-Type" entry held in Form2orig.ud_data. On load the entry string is split into card
''' type, item number and format text. The user then picks a card type and an item from lists built
''' from Form1's tables, and Done or Repeat writes the entry back in the same fixed layout. The
''' three public fields carry the values being edited from one event to the next, and choosing a
''' card type rebuilds the item list. Each accepted edit sets Form2orig.something_changed, and row
''' and column go straight back to Form2orig.ud_start_row and ud_start_col.
''' </summary>
Public Class FormD
    ''' <summary>
    ''' Card types run from 1 to 9. The populate routines treat any other value as no selection and
    ''' hide the item list.
    ''' </summary>
    Public ud_data_card_type As Byte
    Public ud_data_item_nr As Byte
    Public ud_data_card_item_format As String

    Private Sub FormD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.SetDesktopLocation(59, 385)
            ' The positions match the layout that Button_Done_Click builds, for example "C-Type 03
            ' Item 012 LEFT JUSTIFIED". Characters 8-9 hold "03", giving type 3. Characters 16-18
            ' hold "012", giving item 12. Everything from character 20 on is the format.
            ud_data_card_type = Mid(Form2orig.ud_data, 8, 2)
            ud_data_item_nr = Mid(Form2orig.ud_data, 16, 3)
            ud_data_card_item_format = RTrim(Mid(Form2orig.ud_data, 20))
            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col
            ' Selecting the stored card type here fires the card type handler. That handler builds
            ' the item list and selects the stored item. Because the item matches ud_data_item_nr,
            ' the item handler exits without replacing the loaded format.
            Call Populate_cbo_srch_card_type(1)
            txt_srch_format1.Text = ud_data_card_item_format
            rb_change_type_no.Checked = True
        Catch ex As Exception
            MsgBox("FormD_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_srch_card_type1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_srch_card_type1.SelectedValueChanged
        Try
            cbo_srch_card_type1.BackColor = Color.White
            ' Each list entry starts with its number and a space. The text before the first space
            ' is the type number checked by Form2orig.
            Dim boo_card_type As Boolean = Form2orig.validate_lb_srch_card_type(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1))
            If boo_card_type = False Then
                ' On an invalid pick, the selection goes back to the current type, or to the first
                ' entry if the current type was the one picked. Setting SelectedIndex fires this
                ' handler again for the new selection.
                If Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_data_card_type Then
                    cbo_srch_card_type1.SelectedIndex = 0
                Else
                    cbo_srch_card_type1.SelectedIndex = ud_data_card_type - 1
                End If
                Exit Sub
            End If

            ' Reselecting the current type only rebuilds the item list. Only a real type change
            ' marks the entry as changed.
            If Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_data_card_type Then
                Call Populate_cbo_srch_item_nr(1)
            Else
                ud_data_card_type = Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1)
                If cbo_srch_item_nr1.Items.Count <> 0 Then
                    cbo_srch_item_nr1.SelectedIndex = Math.Min(1, cbo_srch_item_nr1.Items.Count - 1)
                End If
                Call Populate_cbo_srch_item_nr(1)
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("cbo_srch_card_type1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub Populate_cbo_srch_card_type(ByVal which_one)
        Try
            ' Only list 1 exists on this form, so any other which_one value does nothing.
            If which_one = 1 Then   'card_type
                cbo_srch_card_type1.BeginUpdate()
                cbo_srch_card_type1.Items.Clear()
                cbo_srch_card_type1.EndUpdate()
                cbo_srch_card_type1.BeginUpdate()
                ' The "N " prefix on each entry is what both selection handlers parse to get the
                ' type number, so the leading number and its space must stay.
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
                ' The index is the type minus one, so type 1 selects the first entry.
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

    Private Sub cbo_srch_item_nr1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_srch_item_nr1.SelectedValueChanged
        Try
            cbo_srch_item_nr1.BackColor = Color.White
            ' Reselecting the item already held keeps the current format text, including any text
            ' the user typed.
            If Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1) = ud_data_item_nr Then
                Exit Sub
            End If

            ud_data_item_nr = Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1)
            ' nf_type decides where the format comes from. Type 0 has no format. Type 1 is a
            ' justification chosen by nf_format, where 0 means left. Any other type uses nf_format
            ' as an index into Form1.nr_format, which is cut to 21 characters.
            Dim ud_data_card_item_format_type As Byte = Form1.nf_type(ud_data_card_type - 1, ud_data_item_nr - 1)
            If ud_data_card_item_format_type = 0 Then
                ud_data_card_item_format = Nothing
                txt_srch_format1.Text = ""
            ElseIf ud_data_card_item_format_type = 1 Then
                If Form1.nf_format(ud_data_card_type - 1, ud_data_item_nr - 1) = 0 Then
                    ud_data_card_item_format = "LEFT JUSTIFIED"
                    txt_srch_format1.Text = ud_data_card_item_format
                Else
                    ud_data_card_item_format = "RIGHT JUSTIFIED"
                    txt_srch_format1.Text = ud_data_card_item_format
                End If
            Else
                Dim ud_data_card_item_format_nr_format As Byte = Form1.nf_format(ud_data_card_type - 1, ud_data_item_nr - 1)
                ud_data_card_item_format = Mid(Form1.nr_format(ud_data_card_item_format_nr_format), 1, 21)
                ' The stored format keeps the Mid result. Only the text shown in the box is
                ' trimmed.
                txt_srch_format1.Text = RTrim(ud_data_card_item_format)
            End If
            txt_srch_format1.BackColor = Color.White
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_srch_item_nr1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub Populate_cbo_srch_item_nr(ByVal which_one)
        Try
            If which_one = 1 Then  'select item_nr1
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                ' The list is cleared before checking the type, so an out-of-range type leaves an
                ' empty, hidden item list.
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()
                If ud_data_card_type > 0 And ud_data_card_type < 10 Then
                    cbo_srch_item_nr1.BeginUpdate()
                    Dim max_card_factors As Integer = Form1.nc_max_card_factors(ud_data_card_type - 1)
                    For x As Integer = 1 To max_card_factors
                        ' Format "##0" prints item 7 as "7" with no padding. The space after it
                        ' lets the item handler read the number back.
                        cbo_srch_item_nr1.Items.Add(Format(x, "##0") & " " & Form1.nf_name(ud_data_card_type - 1, x - 1))
                    Next
                    cbo_srch_item_nr1.EndUpdate()
                    ' An item outside 1 to nc_max_card_factors for the type is left unselected.
                    ' That unselected item is later caught by chk_for_unchecked_srch_fields.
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

    Private Sub txt_srch_format1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_format1.Leave
        Try
            ' A change is flagged only when the box text differs from the stored format. The
            ' stored value is updated on leave, not on each keystroke.
            If txt_srch_format1.Text = ud_data_card_item_format Then Exit Sub 'no change
            ud_data_card_item_format = txt_srch_format1.Text
            Form2orig.something_changed = True
            txt_srch_format1.BackColor = Color.White
        Catch ex As Exception
            MsgBox("txt_srch_format1_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            ' Process_Done_Logic may move Form2orig.ud, so it is saved here. It is restored
            ' afterwards so that the insert happens at the original list position.
            Dim orig_ud As Integer = Form2orig.ud
            Call chk_for_unchecked_srch_fields()
            If Form2orig.flash_error = True Then Exit Sub
            ' Format "00" and "000" keep the numbers at the fixed positions that FormD_Load reads
            ' back. For example, type 3 and item 12 give "C-Type 03 Item 012 " followed by the
            ' format.
            Dim ud_data As String = "C-Type " & Format(ud_data_card_type, "00") & " Item " & Format(ud_data_item_nr, "000") & " " & ud_data_card_item_format
            Form2orig.ud_data = ud_data
            Form2orig.Process_Done_Logic()
            Form2orig.ud = orig_ud
            ' ud is 1-based while ListBox indices start at 0, so the index is ud minus one.
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            Form2orig.Process_Insert_Logic()
            num_row.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            Call chk_for_unchecked_srch_fields()
            If Form2orig.flash_error = True Then Exit Sub
            ' Done builds the same string as Repeat but closes the form instead of starting a new
            ' insert.
            Dim ud_data As String = "C-Type " & Format(ud_data_card_type, "00") & " Item " & Format(ud_data_item_nr, "000") & " " & ud_data_card_item_format
            Form2orig.ud_data = ud_data
            Form2orig.Process_Done_Logic()
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub chk_for_unchecked_srch_fields()
        ' p records the first failing field in screen order: 1 for card type, 2 for item, 3 for
        ' format. Only that field gets focus.
        Dim p As Integer = 0 'position of 1st err
        Try
            ' flash_error is reset on every check. Callers read it straight after this call to
            ' decide whether to stop.
            Form2orig.flash_error = False
            If cbo_srch_card_type1.SelectedItem = Nothing Then
                cbo_srch_card_type1.BackColor = Color.Red
                Form2orig.flash_error = True
                If p = 0 Then p = 1
            End If
            If cbo_srch_item_nr1.SelectedItem = Nothing Then
                cbo_srch_item_nr1.BackColor = Color.Red
                Form2orig.flash_error = True
                If p = 0 Then p = 2
            End If
            ' In Visual Basic, comparing a string with Nothing treats it as "", so an empty format
            ' box fails this check.
            If txt_srch_format1.Text = Nothing Then
                txt_srch_format1.BackColor = Color.Red
                Form2orig.flash_error = True
                If p = 0 Then p = 3
            End If

            If Form2orig.flash_error Then
                MsgBox("Must select a search criteria" & vbCr & "option before proceeding", MsgBoxStyle.Exclamation)
                Select Case p
                    Case 1
                        cbo_srch_card_type1.Focus()
                    Case 2
                        cbo_srch_item_nr1.Focus()
                    Case 3
                        txt_srch_format1.Focus()
                End Select
            End If
        Catch ex As Exception
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked Then
                ' FormType runs modally and reports the choice through Form2orig.which_type. If
                ' "D" is still chosen, this form stays open with the button cleared. Any other
                ' type closes this form.
                FormType.ShowDialog()
                If Form2orig.which_type = "D" Then
                    rb_change_type_yes.Checked = False
                Else
                    Close()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            ' Only a changed value is copied back as Int16 and flagged as a change. Leaving the
            ' field without editing it leaves something_changed alone.
            If num_row.Value = Form2orig.ud_start_row Then Exit Sub
            Form2orig.ud_start_row = Convert.ToInt16(num_row.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            ' This follows the same rule as num_row_Leave, applied to the start column.
            If num_col.Value = Form2orig.ud_start_col Then Exit Sub
            Form2orig.ud_start_col = Convert.ToInt16(num_col.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
