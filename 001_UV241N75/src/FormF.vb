' Edits one entry of Form2orig's list: a card type, an item number within that type, a factor
' name, and a start row and column. On load it splits Form2orig.ud_data into the three fields and
' fills the card-type combo from Form1's card names. That selection cascades into filling the item
' combo from Form1's factor names. Combo and Leave handlers copy changes into the fields and set
' Form2orig.something_changed. Done and Repeat first run chk_for_unchecked_srch_fields, then
' rebuild ud_data in the same fixed layout the load parses and pass it to
' Form2orig.Process_Done_Logic.
Option Explicit On

Public Class FormF


    ''' <summary>
    ''' Working copy of the entry being edited, written back to Form2orig.ud_data only by Done or
    ''' Repeat. A valid card type is 1 to 9 and equals its combo index plus one.
    ''' </summary>
    Public ud_data_card_type As Byte
    Public ud_data_item_nr As Byte
    Public ud_data_card_item_factor_name As String

    Private Sub FormF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)
            ' ud_data has the fixed layout that Done builds: "C-Type " is characters 1-7, the
            ' two-digit type 8-9, " Item " 10-15, the three-digit item 16-18, a space at 19 and
            ' the name from 20. For "C-Type 03 Item 012 PRESSURE" this gives type 3, item 12 and
            ' name "PRESSURE".
            ud_data_card_type = CByte(Mid(Form2orig.ud_data, 8, 2))
            ud_data_item_nr = CByte(Mid(Form2orig.ud_data, 16, 3))
            ud_data_card_item_factor_name = RTrim(Mid(Form2orig.ud_data, 20))
            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col
            ' The fields must be set first. Filling the combo selects the stored type, which
            ' raises the type handler, and that handler fills and selects the item combo.
            Populate_cbo_srch_card_type(1)
            txt_srch_factor_name.Text = ud_data_card_item_factor_name
            rb_change_type_no.Checked = True
        Catch ex As Exception
            MsgBox("FormF_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entries read "n NAME", so the text before the first space is the card number: for "3 NAME",
    ''' InStr gives 2 and Mid takes "3". Setting SelectedIndex inside this handler raises it again,
    ''' so a revert leads to a second call with the restored entry.
    ''' </summary>
    Private Sub cbo_srch_card_type1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_card_type1.SelectedValueChanged
        Try
            cbo_srch_card_type1.BackColor = System.Drawing.Color.White
            Dim flag_sel_clear As Boolean = Form2orig.validate_lb_srch_card_type(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1))
            If Not flag_sel_clear Then
                ' A rejected choice is undone. If it is already the stored type, the list falls
                ' back to the first entry; otherwise it returns to the stored type's entry at
                ' index type minus one.
                If CDbl(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1)) = ud_data_card_type Then
                    cbo_srch_card_type1.SelectedIndex = 0
                Else
                    cbo_srch_card_type1.SelectedIndex = ud_data_card_type - 1
                End If
            Else
                If CDbl(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1)) = ud_data_card_type Then
                    ' For the same type, only the item list is refilled, which reselects the
                    ' stored item as during load.
                    Populate_cbo_srch_item_nr(1)
                Else
                    ' A different accepted type becomes the stored type before the refill, because
                    ' Populate_cbo_srch_item_nr reads ud_data_card_type to choose its list.
                    ud_data_card_type = CByte(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1))
                    Populate_cbo_srch_item_nr(1)
                    If cbo_srch_item_nr1.Items.Count <> 0 Then
                        ' Index 1 is item number 2, because items are numbered from 1; a list of
                        ' one item uses index 0. Selecting it also runs the item handler, so the
                        ' fields below are set to the same values there.
                        cbo_srch_item_nr1.SelectedIndex = Math.Min(1, cbo_srch_item_nr1.Items.Count - 1)
                        ud_data_item_nr = CByte(cbo_srch_item_nr1.SelectedIndex + 1)
                        ud_data_card_item_factor_name = RTrim(Mid(cbo_srch_item_nr1.SelectedItem.ToString, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") + 1, 20).ToUpper)
                        txt_srch_factor_name.Text = ud_data_card_item_factor_name
                    End If
                    Form2orig.something_changed = True
                End If
            End If
        Catch ex As Exception
            MsgBox("cbo_srch_card_type1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the nine card types as "1 NAME" to "9 NAME", so index k holds type k+1. Only which_one
    ''' = 1 is handled. A stored type outside 1 to 9 leaves no valid selection and hides the item
    ''' combo.
    ''' </summary>
    Public Sub Populate_cbo_srch_card_type(ByVal which_one As Object)
        Try
            If which_one = 1 Then
                With cbo_srch_card_type1
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                    .BeginUpdate()
                    .Items.Add("1 " & Form1.nc_card_name(0))
                    .Items.Add("2 " & Form1.nc_card_name(1))
                    .Items.Add("3 " & Form1.nc_card_name(2))
                    .Items.Add("4 " & Form1.nc_card_name(3))
                    .Items.Add("5 " & Form1.nc_card_name(4))
                    .Items.Add("6 " & Form1.nc_card_name(5))
                    .Items.Add("7 " & Form1.nc_card_name(6))
                    .Items.Add("8 " & Form1.nc_card_name(7))
                    .Items.Add("9 " & Form1.nc_card_name(8))
                    .EndUpdate()
                    If ud_data_card_type > 0 And ud_data_card_type < 10 Then
                        ' Selecting raises the type handler, which fills the item combo.
                        .SelectedIndex = ud_data_card_type - 1
                        cbo_srch_item_nr1.Visible = True
                    Else
                        .SelectedItem = 0
                        cbo_srch_item_nr1.Visible = False
                    End If
                End With
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_srch_item_nr1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_item_nr1.SelectedValueChanged
        Try
            Me.cbo_srch_item_nr1.BackColor = System.Drawing.Color.White
            ' Only a different number counts as a change, so reselecting the stored item, as a
            ' refill does, leaves the name text alone. The name is the text after the first space,
            ' at most 20 characters, upper-cased and right-trimmed.
            If CDbl(Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1)) = ud_data_item_nr Then
            Else
                ud_data_item_nr = CByte(Mid(cbo_srch_item_nr1.SelectedItem.ToString, 1, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") - 1))
                ud_data_card_item_factor_name = RTrim(Mid(cbo_srch_item_nr1.SelectedItem.ToString, InStr(cbo_srch_item_nr1.SelectedItem.ToString, " ") + 1, 20).ToUpper)
                txt_srch_factor_name.Text = ud_data_card_item_factor_name
                txt_srch_factor_name.BackColor = System.Drawing.Color.White
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("cbo_srch_item_nr1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the item combo for the stored card type with entries from 1 up to that type's factor
    ''' count. "##0" writes no leading zeros, giving "7 NAME" or "12 NAME", unlike the "000" used in
    ''' ud_data. Both Form1 arrays are indexed from zero, hence type-1 and i-1.
    ''' </summary>
    Public Sub Populate_cbo_srch_item_nr(ByVal which_one As Object)
        Dim i As Integer
        Dim max_allowed As Integer
        Try
            If which_one = 1 Then
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()
                If ud_data_card_type > 0 And ud_data_card_type < 10 Then
                    cbo_srch_item_nr1.BeginUpdate()
                    max_allowed = Form1.nc_max_card_factors(ud_data_card_type - 1)
                    For i = 1 To max_allowed
                        cbo_srch_item_nr1.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_data_card_type - 1, i - 1))
                    Next i
                    cbo_srch_item_nr1.EndUpdate()
                    ' The stored item is reselected only when it lies between 1 and the factor
                    ' count. Otherwise nothing stays selected, and the Done check marks the combo
                    ' red.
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

    Private Sub txt_srch_factor_name_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_factor_name.Leave
        Try
            ' A typed name is kept as entered, not upper-cased like names taken from the item
            ' combo.
            If txt_srch_factor_name.Text = ud_data_card_item_factor_name Then
            Else
                ud_data_card_item_factor_name = txt_srch_factor_name.Text
                Form2orig.something_changed = True
                txt_srch_factor_name.BackColor = System.Drawing.Color.White
            End If
        Catch ex As Exception
            MsgBox("txt_srch_factor_name_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the entry like Done but does not close the dialog. Form2orig.ud is saved before
    ''' Process_Done_Logic and restored after it. ListBox1 is then pointed back at that entry, with
    ''' ud counted from 1, before Process_Insert_Logic runs.
    ''' </summary>
    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            Dim hold_ud As Integer
            Dim hold_ud_data As String
            hold_ud = Form2orig.ud
            chk_for_unchecked_srch_fields()
            If Form2orig.flash_error Then Return
            ' Builds the layout the load parses: type 3, item 12 and name PRESSURE give "C-Type 03
            ' Item 012 PRESSURE".
            hold_ud_data = "C-Type " & Format(ud_data_card_type, "00") & " Item " & Format(ud_data_item_nr, "000") & " " & ud_data_card_item_factor_name
            Form2orig.ud_data = hold_ud_data
            Form2orig.Process_Done_Logic()
            Form2orig.ud = hold_ud
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            Form2orig.Process_Insert_Logic()
            num_row.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates, writes the edited entry back and closes. A failed check returns before anything
    ''' is written.
    ''' </summary>
    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Dim hold_ud_data As String
        Try
            chk_for_unchecked_srch_fields()
            If Form2orig.flash_error Then Return
            hold_ud_data = "C-Type " & Format(ud_data_card_type, "00") & " Item " & Format(ud_data_item_nr, "000") & " " & ud_data_card_item_factor_name
            Form2orig.ud_data = hold_ud_data
            Form2orig.Process_Done_Logic()
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Form2orig.flash_error for the callers to read. Each empty control turns red, and
    ''' focus_set_to keeps only the first one found, in the order type, item, name, so focus goes
    ''' there. An empty string compares equal to Nothing in Visual Basic, so blank text counts as
    ''' missing.
    ''' </summary>
    Public Sub chk_for_unchecked_srch_fields()
        Dim focus_set_to As Integer = 0
        Try
            Form2orig.flash_error = False
            If cbo_srch_card_type1.SelectedItem = Nothing Then
                cbo_srch_card_type1.BackColor = Color.Red
                Form2orig.flash_error = True
                If focus_set_to = 0 Then focus_set_to = 1
            End If
            If cbo_srch_item_nr1.SelectedItem = Nothing Then
                cbo_srch_item_nr1.BackColor = Color.Red
                Form2orig.flash_error = True
                If focus_set_to = 0 Then focus_set_to = 2
            End If
            If txt_srch_factor_name.Text = Nothing Then
                txt_srch_factor_name.BackColor = Color.Red
                Form2orig.flash_error = True
                If focus_set_to = 0 Then focus_set_to = 3
            End If

            If Form2orig.flash_error Then
                MsgBox("Must select a search criteria" & vbCr & "option before proceeding", MsgBoxStyle.Exclamation)
                Select Case focus_set_to
                    Case 1
                        cbo_srch_card_type1.Focus()
                    Case 2
                        cbo_srch_item_nr1.Focus()
                    Case 3
                        txt_srch_factor_name.Focus()
                End Select
            End If
        Catch ex As Exception
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked Then
                ' ShowDialog blocks until FormType closes, so which_type is read after FormType
                ' has finished.
                FormType.ShowDialog()
                ' "F" keeps this dialog open and unchecks Yes. Any other type closes it.
                ' Unchecking raises this handler again, but it does nothing when Checked is False.
                If Form2orig.which_type = "F" Then
                    rb_change_type_yes.Checked = False
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            ' Only a changed value is written back, narrowed to Short, and it marks the entry as
            ' changed. num_col_Leave does the same for the column.
            If num_row.Value = Form2orig.ud_start_row Then
            Else
                Form2orig.ud_start_row = CShort(num_row.Value)
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            If num_col.Value = Form2orig.ud_start_col Then
            Else
                Form2orig.ud_start_col = CShort(num_col.Value)
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
