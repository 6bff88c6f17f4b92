''' <summary>
''' Lets the user edit a set of report options that are stored as single characters and
''' four-character numbers at fixed positions 40 to 67 of one line of Form1.univers_index_line, the
''' line picked by Form1.ul. On load the positions are read into the public ud_opt_* fields, and the
''' fields then set the radio buttons, numeric boxes and combo boxes. Leave and SelectedValueChanged
''' handlers copy control values back into the fields and set something_changed only when a value
''' differs. Save checks the user's rights, writes the fields back into the same positions and calls
''' Form1.Unload_Table. Quit warns about unsaved edits, shows Form1 again and closes this form.
''' </summary>
Public Class Form4
    'Univers Index Options
    Public something_changed As Boolean
    ''' <summary>
    ''' Button_Save_Click reads this flag right after chk_for_unchecked_fields and stops before
    ''' writing anything when it is True.
    ''' </summary>
    Public flash_error As Boolean
    ''' <summary>
    ''' Stored in the line as one character each through Chr and Asc, so each holds 0 to 255; the
    ''' handlers only assign cpi 10, 12 or 17, lpi 6 or 8, and page-in-corner 0 or 3.
    ''' </summary>
    Public ud_opt_page_in_corner, ud_opt_cpi, ud_opt_lpi As Byte
    ''' <summary>
    ''' Stored as four characters in "00.0" form, so 7.5 is written as "07.5".
    ''' </summary>
    Public ud_opt_ipp As Single
    Public ud_opt_rpp As Byte
    ''' <summary>
    ''' One-character codes: landscape uses N, 1 or 2 and date-in-corner uses N or Y.
    ''' </summary>
    Public ud_opt_print_landscape, ud_opt_date_in_corner As String
    ''' <summary>
    ''' One-character code N, L or S.
    ''' </summary>
    Public ud_opt_print_duplex As String
    ''' <summary>
    ''' The card is 1 to 9, matching the nine combo entries; the item is a 1-based position in that
    ''' card's factor list, with 0 meaning no item chosen.
    ''' </summary>
    Public ud_opt_sketch_card, ud_opt_sketch_item, ud_opt_sketch_lines As Byte
    ''' <summary>
    ''' Both are stored as four characters in "00.0" form, like ud_opt_ipp.
    ''' </summary>
    Public ud_opt_sketch_width, ud_opt_sketch_height As Single
    Public ud_opt_display_sketch_errors As String
    ''' <summary>
    ''' Same meaning and ranges as the sketch card, item and lines fields, but for the addition
    ''' combos.
    ''' </summary>
    Public ud_opt_addition_card, ud_opt_addition_item, ud_opt_addition_lines As Byte
    
    ''' <summary>
    ''' The fields must be read from the line before Populate_Form4 runs, because the controls are
    ''' set from the fields. something_changed is cleared last because filling the controls can fire
    ''' the change handlers.
    ''' </summary>
    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Change Form Location to 0,0
            Me.SetDesktopLocation(0, 0)
            Update_UD_Opt_Items_From_Table()
            Populate_Form4()
            something_changed = False
        Catch ex As Exception
            ' The error is shown with the full exception text, and the form still opens with
            ' whatever was filled before the failure.
            MsgBox("Form4_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: rights check, validation flag, copy the fields into the line,
    ''' then Form1.Unload_Table. Any early exit leaves both the line and something_changed
    ''' untouched.
    ''' </summary>
    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        'Save all Changes to Table
        If Form1.rtn.security_is_on Then
            ' Only the low four bits (Mod 16) of each value are compared. For example, user_rw 35
            ' gives 3 and a parameter of 20 gives 4, and since 3 < 4 the save is cancelled.
            If (Form1.rtn.user_rw Mod 16) < (Form1.rtn.sys_par_100(25, 2) Mod 16) Then
                MsgBox("You have insufficient rights." & Chr(13) & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                Exit Sub
            End If
        End If
        ' Validate that each field has a valid input
        chk_for_unchecked_fields()

        ' If Required Fields are missing, stop the Processing
        If flash_error = True Then Exit Sub


        ' Must run before Form1.Unload_Table so that the line already holds the edited values when
        ' Form1 takes it over.
        Update_UD_Opt_Items_To_Table()
        Form1.Unload_Table()

        MsgBox("Report Generator Options Saved")
        ' Cleared so that a following Quit does not warn about changes that have just been saved.
        something_changed = False
    End Sub

    ''' <summary>
    ''' The fields are only written to the line by Save, so quitting after answering Yes leaves the
    ''' line as it was loaded.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim msg_result As MsgBoxResult
        If something_changed Then
            'Something Changed User didnt Save Table
            msg_result = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Quit without Saving?")
            ' No keeps this form open so the user can press Save; Yes falls through and closes the
            ' form.
            If msg_result = MsgBoxResult.No Then
                MsgBox("Now you can click Save and then Quit")
                Exit Sub
            Else
                MsgBox("All changes lost")
            End If
        End If

        'Locate Form Controls in Upper Corner
        Form1.SetDesktopLocation(0, 0)

        ' Form1 is made visible and activated before this form hides and closes, so there is
        ' always a visible window.
        Form1.Visible = True
        Form1.Activate()
        Me.Visible = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each stored code selects one radio button. An unknown code falls back to the first choice
    ''' (cpi 10, lpi 6, or N) without changing the field. The field then keeps the odd value until
    ''' that group's Leave handler sees that the checked button differs from it.
    ''' </summary>
    Public Sub Populate_Form4()
        ' initialise the values of all the televant fields on this display window
        Try
            ' Translate Fields from Table to Window



            If ud_opt_page_in_corner = 0 Then
                rb_page_in_corner_no.Checked = True
            Else
                rb_page_in_corner_yes.Checked = True
            End If

            Select Case ud_opt_cpi
                Case 10
                    rb_cpi_10.Checked = True
                Case 12
                    rb_cpi_12.Checked = True
                Case 17
                    rb_cpi_17.Checked = True
                Case Else
                    rb_cpi_10.Checked = True
            End Select

            Select Case ud_opt_lpi
                Case 6
                    rb_lpi_6.Checked = True
                Case 8
                    rb_lpi_8.Checked = True
                Case Else
                    rb_lpi_6.Checked = True
            End Select

            ' NumericUpDown.Value is a Decimal. A stored number outside the control's Minimum and
            ' Maximum raises an exception, and the Catch below then skips every control after this
            ' one.
            num_ipp.Value = ud_opt_ipp
            num_rpp.Value = ud_opt_rpp

            Select Case ud_opt_print_landscape
                Case "N"
                    rb_print_landscape_no.Checked = True
                Case "1"
                    rb_print_landscape_1.Checked = True
                Case "2"
                    rb_print_landscape_2.Checked = True
                Case Else
                    rb_print_landscape_no.Checked = True
            End Select

            Select Case ud_opt_date_in_corner
                Case "N"
                    rb_date_in_corner_no.Checked = True
                Case "Y"
                    rb_date_in_corner_yes.Checked = True
                Case Else
                    rb_date_in_corner_no.Checked = True
            End Select

            Select Case ud_opt_print_duplex
                Case "N"
                    rb_print_duplex_no.Checked = True
                Case "L"
                    rb_print_duplex_l.Checked = True
                Case "S"
                    rb_print_duplex_s.Checked = True
                Case Else
                    rb_print_duplex_no.Checked = True
            End Select
            num_sketch_width.Value = ud_opt_sketch_width
            num_sketch_height.Value = ud_opt_sketch_height

            Select Case ud_opt_display_sketch_errors
                Case "N"
                    rb_display_sketch_errors_no.Checked = True
                Case "Y"
                    rb_display_sketch_errors_yes.Checked = True
                Case Else
                    rb_display_sketch_errors_no.Checked = True
            End Select
            num_sketch_lines.Value = ud_opt_sketch_lines
            num_addition_lines.Value = ud_opt_addition_lines
            ' The card lists are filled before the item lists. Each item list is built from the
            ' card field rather than from the card combo's selection.
            Populate_Sketch_Card()
            Populate_Sketch_Item()
            Populate_Addition_Card()
            Populate_Addition_Item()
        Catch ex As Exception
            MsgBox("Populate_Form4 rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds nine entries, "1 " through "9 ", each followed by the name from Form1.nc_card_name(0)
    ''' to (8). The stored card c selects index c-1; for example card 4 selects "4 …" at index 3. A
    ''' value outside 1 to 9 leaves nothing selected.
    ''' </summary>
    Public Sub Populate_Sketch_Card()
        Try
            ' Clearing happens in its own BeginUpdate/EndUpdate pair before the nine entries are
            ' added in a second one.
            cbo_sketch_card.BeginUpdate()
            cbo_sketch_card.Items.Clear()
            cbo_sketch_card.EndUpdate()
            cbo_sketch_card.BeginUpdate()
            cbo_sketch_card.Items.Add("1 " & Form1.nc_card_name(0))
            cbo_sketch_card.Items.Add("2 " & Form1.nc_card_name(1))
            cbo_sketch_card.Items.Add("3 " & Form1.nc_card_name(2))
            cbo_sketch_card.Items.Add("4 " & Form1.nc_card_name(3))
            cbo_sketch_card.Items.Add("5 " & Form1.nc_card_name(4))
            cbo_sketch_card.Items.Add("6 " & Form1.nc_card_name(5))
            cbo_sketch_card.Items.Add("7 " & Form1.nc_card_name(6))
            cbo_sketch_card.Items.Add("8 " & Form1.nc_card_name(7))
            cbo_sketch_card.Items.Add("9 " & Form1.nc_card_name(8))
            cbo_sketch_card.EndUpdate()
            If ud_opt_sketch_card > 0 And ud_opt_sketch_card < 10 Then
                cbo_sketch_card.SelectedIndex = ud_opt_sketch_card - 1
            End If

        Catch ex As Exception
            MsgBox("Populate_Sketch_Card rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' For card c, adds entries 1 to Form1.nc_max_card_factors(c-1), each made of the number, a
    ''' space and Form1.nf_name(c-1, i-1). When the card is outside 1 to 9, the list is left empty.
    ''' </summary>
    Public Sub Populate_Sketch_Item()
        'Checking UD_Opt_Sketch_Item Nr
        Dim i, max As Integer
        Try
            cbo_sketch_item.BeginUpdate()
            cbo_sketch_item.Items.Clear()
            cbo_sketch_item.EndUpdate()

            cbo_sketch_item.Visible = True
            If ud_opt_sketch_card > 0 And ud_opt_sketch_card < 10 Then
                cbo_sketch_item.BeginUpdate()
                max = Form1.nc_max_card_factors(ud_opt_sketch_card - 1)
                For i = 1 To max
                    ' "##0" gives no padding, so item 12 reads "12 name". The item handler relies
                    ' on this number-then-space form and parses the text up to the first space.
                    cbo_sketch_item.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_opt_sketch_card - 1, i - 1))
                Next
                cbo_sketch_item.EndUpdate()
                ' An item is selected only when 1 ≤ item ≤ the card's factor count. With 5 factors
                ' and a stored item of 7, nothing is selected and the field keeps 7.
                If ud_opt_sketch_card > 0 And ud_opt_sketch_item <= Form1.nc_max_card_factors(ud_opt_sketch_card - 1) And ud_opt_sketch_item > 0 Then
                    cbo_sketch_item.SelectedIndex = ud_opt_sketch_item - 1
                End If

            End If
        Catch ex As Exception
            MsgBox("Populate_Sketch_Item rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Works like Populate_Sketch_Card, using the same nine card names but for the addition card
    ''' field and combo.
    ''' </summary>
    Public Sub Populate_Addition_Card()
        Try
            cbo_addition_card.BeginUpdate()
            cbo_addition_card.Items.Clear()
            cbo_addition_card.EndUpdate()
            cbo_addition_card.BeginUpdate()
            cbo_addition_card.Items.Add("1 " & Form1.nc_card_name(0))
            cbo_addition_card.Items.Add("2 " & Form1.nc_card_name(1))
            cbo_addition_card.Items.Add("3 " & Form1.nc_card_name(2))
            cbo_addition_card.Items.Add("4 " & Form1.nc_card_name(3))
            cbo_addition_card.Items.Add("5 " & Form1.nc_card_name(4))
            cbo_addition_card.Items.Add("6 " & Form1.nc_card_name(5))
            cbo_addition_card.Items.Add("7 " & Form1.nc_card_name(6))
            cbo_addition_card.Items.Add("8 " & Form1.nc_card_name(7))
            cbo_addition_card.Items.Add("9 " & Form1.nc_card_name(8))
            cbo_addition_card.EndUpdate()
            If ud_opt_addition_card > 0 And ud_opt_addition_card < 10 Then
                cbo_addition_card.SelectedIndex = ud_opt_addition_card - 1
            End If

        Catch ex As Exception
            MsgBox("Populate_Addition_Card rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Works like Populate_Sketch_Item, but lists the factors of the addition card and selects
    ''' ud_opt_addition_item when it is in range.
    ''' </summary>
    Public Sub Populate_Addition_Item()
        'Checking UD_Opt_Addition_Item Nr
        Dim i, max As Integer
        Try

            cbo_addition_item.Visible = True
            cbo_addition_item.BeginUpdate()
            cbo_addition_item.Items.Clear()
            cbo_addition_item.EndUpdate()

            cbo_addition_item.Visible = True
            ' A card outside 1 to 9 leaves the item list empty, for example after the field was
            ' just loaded as 0.
            If ud_opt_addition_card > 0 And ud_opt_addition_card < 10 Then
                cbo_addition_item.BeginUpdate()
                max = Form1.nc_max_card_factors(ud_opt_addition_card - 1)
                For i = 1 To max
                    cbo_addition_item.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_opt_addition_card - 1, i - 1))
                Next
                cbo_addition_item.EndUpdate()
                If ud_opt_addition_card > 0 And ud_opt_addition_item <= Form1.nc_max_card_factors(ud_opt_addition_card - 1) And ud_opt_addition_item > 0 Then
                    cbo_addition_item.SelectedIndex = ud_opt_addition_item - 1
                End If
            End If

        Catch ex As Exception
            MsgBox("Populate_Addition_Item rtn failed: " & ex.ToString)
        End Try

    End Sub



    ''' <summary>
    ''' Writes every field into fixed 1-based positions of the current line with the Mid$ statement,
    ''' which replaces characters in place and keeps the line's length. Positions 41 and 42 are not
    ''' touched. The positions must stay identical to those read in Update_UD_Opt_Items_From_Table.
    ''' </summary>
    Public Sub Update_UD_Opt_Items_To_Table()
        'Update the UD_OPT_INDEX items
        Try

            ' Byte fields are stored as the character whose code is the value, so a cpi of 12
            ' becomes the single character Chr(12), not the text "12".
            Mid$(Form1.univers_index_line(Form1.ul), 40, 1) = Chr(ud_opt_page_in_corner)
            Mid$(Form1.univers_index_line(Form1.ul), 43, 1) = Chr(ud_opt_cpi)
            Mid$(Form1.univers_index_line(Form1.ul), 44, 1) = Chr(ud_opt_lpi)
            ' "00.0" pads to two integer digits and one decimal, so 7.5 becomes "07.5", which
            ' exactly fills positions 45 to 48.
            Mid$(Form1.univers_index_line(Form1.ul), 45, 4) = Format(ud_opt_ipp, "00.0").ToString
            Mid$(Form1.univers_index_line(Form1.ul), 49, 1) = Chr(ud_opt_rpp)
            ' String fields are copied as one character each, straight from the codes the radio
            ' handlers assign.
            Mid$(Form1.univers_index_line(Form1.ul), 50, 1) = ud_opt_print_landscape
            Mid$(Form1.univers_index_line(Form1.ul), 51, 1) = ud_opt_date_in_corner
            Mid$(Form1.univers_index_line(Form1.ul), 52, 1) = ud_opt_print_duplex
            Mid$(Form1.univers_index_line(Form1.ul), 53, 1) = Chr(ud_opt_sketch_card)
            Mid$(Form1.univers_index_line(Form1.ul), 54, 1) = Chr(ud_opt_sketch_item)
            Mid$(Form1.univers_index_line(Form1.ul), 55, 1) = Chr(ud_opt_sketch_lines)
            Mid$(Form1.univers_index_line(Form1.ul), 56, 4) = Format(ud_opt_sketch_width, "00.0").ToString
            Mid$(Form1.univers_index_line(Form1.ul), 60, 4) = Format(ud_opt_sketch_height, "00.0").ToString
            Mid$(Form1.univers_index_line(Form1.ul), 64, 1) = ud_opt_display_sketch_errors
            Mid$(Form1.univers_index_line(Form1.ul), 65, 1) = Chr(ud_opt_addition_card)
            Mid$(Form1.univers_index_line(Form1.ul), 66, 1) = Chr(ud_opt_addition_item)
            Mid$(Form1.univers_index_line(Form1.ul), 67, 1) = Chr(ud_opt_addition_lines)
        Catch ex As Exception
            MsgBox("Update_UD_Opt_Items_To_Table rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' The reverse of Update_UD_Opt_Items_To_Table. Asc turns each one-character position back into
    ''' its Byte value, and the three four-character numbers pass through Form1.rtn.WipeOut before
    ''' being assigned to the Single fields.
    ''' </summary>
    Public Sub Update_UD_Opt_Items_From_Table()
        'Update the UD_OPT_INDEX items from the Table Item
        Try

            ud_opt_page_in_corner = Asc(Mid(Form1.univers_index_line(Form1.ul), 40, 1))
            ud_opt_cpi = Asc(Mid(Form1.univers_index_line(Form1.ul), 43, 1))
            ud_opt_lpi = Asc(Mid(Form1.univers_index_line(Form1.ul), 44, 1))
            ' Positions 45 to 48 hold the "00.0" text written on save, for example "07.5".
            ud_opt_ipp = Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 45, 4))
            ud_opt_rpp = Asc(Mid(Form1.univers_index_line(Form1.ul), 49, 1))
            ud_opt_print_landscape = Mid(Form1.univers_index_line(Form1.ul), 50, 1)
            ud_opt_date_in_corner = Mid(Form1.univers_index_line(Form1.ul), 51, 1)
            ud_opt_print_duplex = Mid(Form1.univers_index_line(Form1.ul), 52, 1)
            ud_opt_sketch_card = Asc(Mid(Form1.univers_index_line(Form1.ul), 53, 1))
            ud_opt_sketch_item = Asc(Mid(Form1.univers_index_line(Form1.ul), 54, 1))
            ud_opt_sketch_lines = Asc(Mid(Form1.univers_index_line(Form1.ul), 55, 1))
            ud_opt_sketch_width = Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 56, 4))
            ud_opt_sketch_height = Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 60, 4))
            ud_opt_display_sketch_errors = Mid(Form1.univers_index_line(Form1.ul), 64, 1)
            ud_opt_addition_card = Asc(Mid(Form1.univers_index_line(Form1.ul), 65, 1))
            ud_opt_addition_item = Asc(Mid(Form1.univers_index_line(Form1.ul), 66, 1))
            ud_opt_addition_lines = Asc(Mid(Form1.univers_index_line(Form1.ul), 67, 1))
        Catch ex As Exception
            MsgBox("Update_UD_Opt_Items_From_Table rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Sets flash_error to False; Button_Save_Click checks the flag immediately after this call.
    ''' </summary>
    Public Sub chk_for_unchecked_fields()
        Dim Error_Count As Integer = 0
        ' Validate that each field has a valid input
        Try
            flash_error = False
        Catch ex As Exception
            MsgBox("chk_for_unchecked_fields rtn failed: " & ex.ToString)
        End Try

    End Sub
   
    ''' <summary>
    ''' Each numeric Leave handler compares the control's Decimal value with its field when focus
    ''' leaves the box. An equal value exits without marking a change; otherwise the value is
    ''' converted into the field's type and something_changed is set.
    ''' </summary>
    Private Sub num_addition_lines_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_addition_lines.Leave
        Try
            If num_addition_lines.Value = ud_opt_addition_lines Then Exit Sub
            ' The Decimal value is narrowed to the Byte field here.
            ud_opt_addition_lines = num_addition_lines.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_addition_lines_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_ipp_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_ipp.Leave
        Try
            If num_ipp.Value = ud_opt_ipp Then Exit Sub
            ' The Decimal value is narrowed to the Single field; the save later rounds it to one
            ' decimal in the "00.0" form.
            ud_opt_ipp = num_ipp.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_ipp_lines_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_rpp_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_rpp.Leave
        Try
            If num_rpp.Value = ud_opt_rpp Then Exit Sub
            ud_opt_rpp = num_rpp.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_rpp_lines_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_sketch_height_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_sketch_height.Leave
        Try
            If num_sketch_height.Value = ud_opt_sketch_height Then Exit Sub
            ud_opt_sketch_height = num_sketch_height.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_sketch_height_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_sketch_lines_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_sketch_lines.Leave
        Try
            If num_sketch_lines.Value = ud_opt_sketch_lines Then Exit Sub
            ud_opt_sketch_lines = num_sketch_lines.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_sketch_lines_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_sketch_width_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_sketch_width.Leave
        Try
            If num_sketch_width.Value = ud_opt_sketch_width Then Exit Sub
            ud_opt_sketch_width = num_sketch_width.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_sketch_width_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    
    ''' <summary>
    ''' Leave on the group box fires only when focus moves out of the whole group, so the field is
    ''' updated from whichever radio button is checked at that moment.
    ''' </summary>
    Private Sub gb_cpi_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_cpi.Leave
        Try
            ' When no button in the group is checked, none of the branches match and the field
            ' stays as it is.
            If rb_cpi_10.Checked = True Then
                If ud_opt_cpi = 10 Then Exit Sub
                ud_opt_cpi = 10
                something_changed = True
            ElseIf rb_cpi_12.Checked = True Then
                If ud_opt_cpi = 12 Then Exit Sub
                ud_opt_cpi = 12
                something_changed = True
            ElseIf rb_cpi_17.Checked = True Then
                If ud_opt_cpi = 17 Then Exit Sub
                ud_opt_cpi = 17
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_cpi_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub gb_date_in_corner_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_date_in_corner.Leave
        Try
            If rb_date_in_corner_no.Checked = True Then
                If ud_opt_date_in_corner = "N" Then Exit Sub
                ud_opt_date_in_corner = "N"
                something_changed = True
            ElseIf rb_date_in_corner_yes.Checked = True Then
                If ud_opt_date_in_corner = "Y" Then Exit Sub
                ud_opt_date_in_corner = "Y"
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_date_in_corner_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub gb_display_sketch_errors_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_display_sketch_errors.Leave
        Try
            If rb_display_sketch_errors_no.Checked = True Then
                If ud_opt_display_sketch_errors = "N" Then Exit Sub
                ud_opt_display_sketch_errors = "N"
                something_changed = True
            ElseIf rb_display_sketch_errors_yes.Checked = True Then
                If ud_opt_display_sketch_errors = "Y" Then Exit Sub
                ud_opt_display_sketch_errors = "Y"
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_display_sketch_errors_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub gb_lpi_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_lpi.Leave
        Try
            If rb_lpi_6.Checked = True Then
                If ud_opt_lpi = 6 Then Exit Sub
                ud_opt_lpi = 6
                something_changed = True
            ElseIf rb_lpi_8.Checked = True Then
                If ud_opt_lpi = 8 Then Exit Sub
                ud_opt_lpi = 8
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_lpi_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores 0 for No and 3 for Yes; Populate_Form4 treats any nonzero value as Yes.
    ''' </summary>
    Private Sub gb_page_in_corner_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_page_in_corner.Leave
        Try
            If rb_page_in_corner_no.Checked = True Then
                If ud_opt_page_in_corner = 0 Then Exit Sub
                ud_opt_page_in_corner = &H0
                something_changed = True
            ElseIf rb_page_in_corner_yes.Checked = True Then
                If ud_opt_page_in_corner = 3 Then Exit Sub
                ud_opt_page_in_corner = &H3
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_page_in_corner_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub gb_print_duplex_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_print_duplex.Leave
        Try
            If rb_print_duplex_no.Checked = True Then
                If ud_opt_print_duplex = "N" Then Exit Sub
                ud_opt_print_duplex = "N"
                something_changed = True
            ElseIf rb_print_duplex_l.Checked = True Then
                If ud_opt_print_duplex = "L" Then Exit Sub
                ud_opt_print_duplex = "L"
                something_changed = True
            ElseIf rb_print_duplex_s.Checked = True Then
                If ud_opt_print_duplex = "S" Then Exit Sub
                ud_opt_print_duplex = "S"
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_print_duplex_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub gb_print_landscape_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_print_landscape.Leave
        Try
            If rb_print_landscape_no.Checked = True Then
                If ud_opt_print_landscape = "N" Then Exit Sub
                ud_opt_print_landscape = "N"
                something_changed = True
            ElseIf rb_print_landscape_1.Checked = True Then
                If ud_opt_print_landscape = "1" Then Exit Sub
                ud_opt_print_landscape = "1"
                something_changed = True
            ElseIf rb_print_landscape_2.Checked = True Then
                If ud_opt_print_landscape = "2" Then Exit Sub
                ud_opt_print_landscape = "2"
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("gb_print_landscape_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The first character of the entry text is the card digit 1 to 9, and it is compared as text
    ''' with the field. A different card is converted into the Byte field, the item is reset to 0
    ''' and the item list is rebuilt. For example, choosing "3 …" while the field holds 5 sets the
    ''' card to 3 and the item to 0.
    ''' </summary>
    Private Sub cbo_sketch_card_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_sketch_card.SelectedValueChanged
        Try
            'Check Sketch Card Field
            If Mid(cbo_sketch_card.SelectedItem.ToString, 1, 1) = ud_opt_sketch_card.ToString Then Exit Sub
            ud_opt_sketch_card = Mid(cbo_sketch_card.SelectedItem.ToString, 1, 1)
            ' Clearing the item selection first makes the item handler exit on index -1, so it
            ' cannot overwrite the item value of 0 that is set next.
            cbo_sketch_item.SelectedIndex = -1
            ud_opt_sketch_item = 0
            Populate_Sketch_Item()
            something_changed = True
        Catch ex As Exception
            MsgBox("cbo_sketch_card_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the number in front of the first space. For "12 name", InStr finds the space at 3, and
    ''' Mid(…, 1, 2) gives "12", which is compared with and stored into the Byte field.
    ''' </summary>
    Private Sub cbo_sketch_item_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_sketch_item.SelectedValueChanged
        'Check Sketch Item Field
        Try

            ' The index is -1 after the list is cleared or reset by the card handler, and nothing
            ' is recorded then.
            If cbo_sketch_item.SelectedIndex = -1 Then Exit Sub
            If Mid(cbo_sketch_item.SelectedItem.ToString, 1, InStr(cbo_sketch_item.SelectedItem.ToString, " ") - 1) = ud_opt_sketch_item Then Exit Sub
            ud_opt_sketch_item = Mid(cbo_sketch_item.SelectedItem.ToString, 1, InStr(cbo_sketch_item.SelectedItem.ToString, " ") - 1)

            something_changed = True
        Catch ex As Exception
            MsgBox("cbo_sketch_item_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the sketch card handler: it updates the addition card from the first character of
    ''' the entry, resets the addition item to 0 and rebuilds the addition item list.
    ''' </summary>
    Private Sub cbo_addition_card_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_addition_card.SelectedValueChanged
        Try
            'Check addition Card Field
            If Mid(cbo_addition_card.SelectedItem.ToString, 1, 1) = ud_opt_addition_card.ToString Then Exit Sub
            ud_opt_addition_card = Mid(cbo_addition_card.SelectedItem.ToString, 1, 1)
            ' Clearing the item selection first keeps the item handler from overwriting the reset
            ' item value.
            cbo_addition_item.SelectedIndex = -1
            ud_opt_addition_item = 0
            Populate_Addition_Item()
            something_changed = True
        Catch ex As Exception
            MsgBox("cbo_addition_card_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the sketch item handler: the number in front of the first space becomes
    ''' ud_opt_addition_item.
    ''' </summary>
    Private Sub cbo_addition_item_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_addition_item.SelectedValueChanged
        'Check addition Item Field
        Try
            ' The index is -1 while the list is being cleared or rebuilt after a card change.
            If cbo_addition_item.SelectedIndex = -1 Then Exit Sub
            If Mid(cbo_addition_item.SelectedItem.ToString, 1, InStr(cbo_addition_item.SelectedItem.ToString, " ") - 1) = ud_opt_addition_item Then Exit Sub
            ud_opt_addition_item = Mid(cbo_addition_item.SelectedItem.ToString, 1, InStr(cbo_addition_item.SelectedItem.ToString, " ") - 1)
            something_changed = True
        Catch ex As Exception
            MsgBox("cbo_addition_item_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub


End Class
