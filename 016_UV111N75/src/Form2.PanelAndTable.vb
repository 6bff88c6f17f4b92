' Loads one fixed-layout binary record of up to 38 field definitions into parallel 1-based arrays,
' lets the form edit it, and writes it back. Each field has a card type, item number, low and high
' range strings and a screen x/y. Load_Table reads the record and Unload_Table deletes and
' rewrites it in the same byte order, so the two routines must change together. Populate_Panel
' works out the position and caption for field ud and hands off to Build_Box_And_Labels, and
' Move_Box_And_Labels later places the selected field's controls. The card-type and item combo
' boxes share current_card_type and current_item_nr, and every accepted edit sets
' something_changed.
Imports System.IO

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places the textbox/label pair whose number equals num_qd_current_field at box_location and
    ''' label_location without recomputing either point, so those fields must already hold the
    ''' wanted positions. A value outside 1 to 38 matches no Case and nothing moves.
    ''' </summary>
    Sub Move_Box_And_Labels()
        Try
            ' The spinner's Value is a Decimal, and each Case compares it numerically with the
            ' integer literal.
            Select Case (num_qd_current_field.Value)

                Case 1
                    Panel1_Textbox1.Location = box_location
                    Panel1_Label1.Location = label_location
                Case 2
                    Panel1_Textbox2.Location = box_location
                    Panel1_Label2.Location = label_location
                Case 3
                    Panel1_Textbox3.Location = box_location
                    Panel1_Label3.Location = label_location
                Case 4
                    Panel1_Textbox4.Location = box_location
                    Panel1_Label4.Location = label_location
                Case 5
                    Panel1_Textbox5.Location = box_location
                    Panel1_Label5.Location = label_location
                Case 6
                    Panel1_Textbox6.Location = box_location
                    Panel1_Label6.Location = label_location
                Case 7
                    Panel1_Textbox7.Location = box_location
                    Panel1_Label7.Location = label_location
                Case 8
                    Panel1_Textbox8.Location = box_location
                    Panel1_Label8.Location = label_location
                Case 9
                    Panel1_Textbox9.Location = box_location
                    Panel1_Label9.Location = label_location
                Case 10
                    Panel1_Textbox10.Location = box_location
                    Panel1_Label10.Location = label_location
                Case 11
                    Panel1_Textbox11.Location = box_location
                    Panel1_Label11.Location = label_location
                Case 12
                    Panel1_Textbox12.Location = box_location
                    Panel1_Label12.Location = label_location
                Case 13
                    Panel1_Textbox13.Location = box_location
                    Panel1_Label13.Location = label_location
                Case 14
                    Panel1_Textbox14.Location = box_location
                    Panel1_Label14.Location = label_location
                Case 15
                    Panel1_Textbox15.Location = box_location
                    Panel1_Label15.Location = label_location
                Case 16
                    Panel1_Textbox16.Location = box_location
                    Panel1_Label16.Location = label_location
                Case 17
                    Panel1_Textbox17.Location = box_location
                    Panel1_Label17.Location = label_location
                Case 18
                    Panel1_Textbox18.Location = box_location
                    Panel1_Label18.Location = label_location
                Case 19
                    Panel1_Textbox19.Location = box_location
                    Panel1_Label19.Location = label_location
                Case 20
                    Panel1_Textbox20.Location = box_location
                    Panel1_Label20.Location = label_location
                Case 21
                    Panel1_Textbox21.Location = box_location
                    Panel1_Label21.Location = label_location
                Case 22
                    Panel1_Textbox22.Location = box_location
                    Panel1_Label22.Location = label_location
                Case 23
                    Panel1_Textbox23.Location = box_location
                    Panel1_Label23.Location = label_location
                Case 24
                    Panel1_Textbox24.Location = box_location
                    Panel1_Label24.Location = label_location
                Case 25
                    Panel1_Textbox25.Location = box_location
                    Panel1_Label25.Location = label_location
                Case 26
                    Panel1_Textbox26.Location = box_location
                    Panel1_Label26.Location = label_location
                Case 27
                    Panel1_Textbox27.Location = box_location
                    Panel1_Label27.Location = label_location
                Case 28
                    Panel1_Textbox28.Location = box_location
                    Panel1_Label28.Location = label_location
                Case 29
                    Panel1_Textbox29.Location = box_location
                    Panel1_Label29.Location = label_location
                Case 30
                    Panel1_Textbox30.Location = box_location
                    Panel1_Label30.Location = label_location
                Case 31
                    Panel1_Textbox31.Location = box_location
                    Panel1_Label31.Location = label_location
                Case 32
                    Panel1_Textbox32.Location = box_location
                    Panel1_Label32.Location = label_location
                Case 33
                    Panel1_Textbox33.Location = box_location
                    Panel1_Label33.Location = label_location
                Case 34
                    Panel1_Textbox34.Location = box_location
                    Panel1_Label34.Location = label_location
                Case 35
                    Panel1_Textbox35.Location = box_location
                    Panel1_Label35.Location = label_location
                Case 36
                    Panel1_Textbox36.Location = box_location
                    Panel1_Label36.Location = label_location
                Case 37
                    Panel1_Textbox37.Location = box_location
                    Panel1_Label37.Location = label_location
                Case 38
                    Panel1_Textbox38.Location = box_location
                    Panel1_Label38.Location = label_location
            End Select
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers carry on after a failure.
            MsgBox("Move_Box_And_Labels rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored position of field ud, which indexes the 1-based ud_ arrays, and seeds the
    ''' spinners and both control locations with it before the label is offset.
    ''' </summary>
    Sub Populate_Panel()
        Try
            current_location.X = ud_location_x(ud)
            num_qd_x.Value = ud_location_x(ud)
            current_location.Y = ud_location_y(ud)
            num_qd_y.Value = ud_location_y(ud)

            ' Box and label start at the same point, and only the label is shifted further down.
            label_location.X = current_location.X
            label_location.Y = current_location.Y
            box_location.X = current_location.X
            box_location.Y = current_location.Y

            ' Builds "item name": the item number formatted "##0" (7 gives "7"), a space, then the
            ' trimmed factor name. nf_name is indexed from zero, hence the two "- 1" offsets; item
            ' 12 of card 3 reads nf_name(2, 11).
            hold_text = Format(ud_item_nr(ud), "##0") & " " & RTrim(Form1.rtn.WipeOut(Form1.nf_name(ud_card_type(ud) - 1, ud_item_nr(ud) - 1)))
            ' Skips past the first space so only the name is kept; "12 ABC" gives InStr 3,
            ' start_pos 4 and text "ABC". Without a space the whole text is used from position 1.
            start_pos = InStr(hold_text, " ")
            If start_pos > 0 Then start_pos += 1 Else start_pos = 1
            ' lbl_test_size measures the caption. The label is moved left by that width so its
            ' right edge sits at the box's x coordinate.
            lbl_test_size.Text = Mid(hold_text, start_pos)
            label_location.X -= lbl_test_size.Width
            hold_label_text = Mid(hold_text, start_pos)

            ' Records which field is being edited before Build_Box_And_Labels creates the
            ' controls.
            num_qd_current_field.Value = ud
            Build_Box_And_Labels()
        Catch ex As Exception
            MsgBox("Populate_Panel rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only which_one = 1 does anything; other values leave the combo untouched. Because which_one
    ''' is an Object, the comparison is late bound.
    ''' </summary>
    Sub Populate_CBO_Srch_Card_Type(ByVal which_one As Object)
        'Purpose:       this rtn populates the combo boxes that hold the Card Type from the NC Factor file.
        Try
            If (which_one = 1) Then
                ' The clear and the refill are in separate Begin/EndUpdate blocks; each block
                ' keeps the list from redrawing during its changes.
                cbo_srch_card_type1.BeginUpdate()
                cbo_srch_card_type1.Items.Clear()
                cbo_srch_card_type1.EndUpdate()
                cbo_srch_card_type1.BeginUpdate()
                ' Each entry is "N name" with N from 1 to 9. The change handler parses the text
                ' before the first space as the card number, so that prefix format must be kept.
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

                ' Only card types 1 to 9 have an entry; entry N sits at index N - 1. Setting
                ' SelectedIndex can raise the combo's SelectedValueChanged handler.
                If (current_card_type > 0 And current_card_type < 10) Then
                    cbo_srch_card_type1.SelectedIndex = current_card_type - 1
                    cbo_srch_item_nr1.Visible = True
                Else
                    cbo_srch_card_type1.SelectedItem = 0
                    ' With no valid card type there is nothing to pick from, so the item combo is
                    ' hidden.
                    cbo_srch_item_nr1.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_CBO_Srch_Card_Type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the item list for current_card_type; as with the card-type combo, only which_one =
    ''' 1 acts.
    ''' </summary>
    Sub Populate_CBO_Srch_Item_Nr(ByVal which_one As Object)
        'Purpose:       this rtn populates the list box that holds the Item Nr from the NC Factor file.
        Try
            If (which_one = 1) Then
                Dim maxxer As Integer
                Dim y As Integer
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()

                If (current_card_type > 0 And current_card_type < 10) Then
                    cbo_srch_item_nr1.BeginUpdate()
                    ' nc_max_card_factors gives how many items the card has. Entry y - 1 holds
                    ' item y, formatted the same way as the caption in Populate_Panel.
                    maxxer = Form1.nc_max_card_factors(current_card_type - 1)
                    For y = 1 To maxxer
                        cbo_srch_item_nr1.Items.Add((Format(y, "##0") & " " & RTrim(Form1.rtn.WipeOut(Form1.nf_name(current_card_type - 1, y - 1)))))
                    Next
                    cbo_srch_item_nr1.EndUpdate()

                    ' Guards the index so it stays within the list just built; current_item_nr 5
                    ' selects index 4, and 0 or a value past the count leaves nothing selected.
                    If (((current_card_type > 0) And (current_item_nr <= Form1.nc_max_card_factors(current_card_type - 1))) And (current_item_nr > 0)) Then
                        cbo_srch_item_nr1.SelectedIndex = current_item_nr - 1
                    End If
                Else
                    ' Hides the item combo for a card type outside 1 to 9, after it was shown and
                    ' emptied above.
                    cbo_srch_item_nr1.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_CBO_Srch_Item_Nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Three outcomes follow the validation. A rejected card reverts the selection, which can
    ''' re-enter this handler. An accepted card equal to the current one only refreshes the item
    ''' list. Any other accepted card becomes current and sets something_changed.
    ''' </summary>
    Private Sub cbo_srch_card_type1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_card_type1.SelectedValueChanged
        'Purpose:       this rtn populates a list box with the Card Type from the Form1.nc (NC Factor) file.
        Try
            cbo_srch_card_type1.BackColor = Color.White
            ' Takes the leading number of the selected text: "3 NAME" has its space at 2, so
            ' Mid(…, 1, 1) gives "3".
            Dim result As Boolean = Validate_LB_Srch_Card_Type(Mid(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1))
            If result = False Then
                ' The string prefix is compared with the integer current_card_type by late-bound
                ' numeric conversion.
                If Mid$(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = current_card_type Then
                    ' If the rejected card is already the current one, the first entry is selected
                    ' instead; otherwise the previous card is restored.
                    cbo_srch_card_type1.SelectedIndex = 0
                Else
                    cbo_srch_card_type1.SelectedIndex = current_card_type - 1
                End If
                Return
            Else
                If Mid$(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1) = current_card_type Then
                    Populate_CBO_Srch_Item_Nr(1)
                    Return
                End If
            End If
            ' The string prefix is converted implicitly to the numeric card type.
            current_card_type = Mid$(cbo_srch_card_type1.SelectedItem.ToString, 1, InStr(cbo_srch_card_type1.SelectedItem.ToString, " ") - 1)
            If (cbo_srch_item_nr1.Items.Count <> 0) Then
                ' At this point the item list still holds the old card's items; the selection is
                ' reset before the list is rebuilt for the new card.
                cbo_srch_item_nr1.SelectedIndex = 0
            End If
            Populate_CBO_Srch_Item_Nr(1)
            something_changed = True
        Catch ex As Exception
            MsgBox("cbo_srch_card_type1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when Form1.using_card marks the card as in use, and otherwise warns and returns
    ''' False. which_card is the numeric text taken from the combo entry. The caller stores the
    ''' result in a Boolean, so the Nothing returned on an exception becomes False and counts as a
    ''' rejection.
    ''' </summary>
    Function Validate_LB_Srch_Card_Type(ByVal which_card As Object) As Object
        'Purpose:       this rtn validates the card_type selection on the Form1.nc file.

        Try
            Dim valid_selection As Boolean = True
            If Form1.using_card(which_card) = True Then
                Return valid_selection
            End If
            valid_selection = False
            MsgBox("You cannot select a Card Type if you have not selected" & vbCr & "a corresponding Card Type in the Selfil you are using.", MsgBoxStyle.Exclamation, "Card Type Error")
            Return valid_selection
        Catch ex As Exception
            MsgBox("Validate_LB_Srch_Card_Type rtn failed: " & ex.ToString)
            Return Nothing
        End Try
    End Function

    Sub Load_Table()
        Dim x As Integer
        Dim temp_len As Integer
        Try
            ' The file name is Form1.rtn.m111dat followed by Form1.ul as three digits, in the
            ' folder Form1.data_path.
            univers_data_file_id = Form1.rtn.m111dat & Format(Form1.ul, "000")
            univers_data_pathfile = Form1.data_path & univers_data_file_id

            ' In binary mode each FileGet into a string reads as many characters as the string
            ' currently holds, so every Space(n) sets how much is read next.
            FileOpen(1, univers_data_pathfile, OpenMode.Binary)
            univers_data_first_buffer = Space(48)
            FileGet(1, univers_data_first_buffer)
            ' These 3 characters are skipped here; Unload_Table writes the three-digit ul into
            ' this slot.
            temp_buffer = Space(3)
            FileGet(1, temp_buffer)
            FileGet(1, ud_lgth_heading1)
            FileGet(1, ud_lgth_heading2)
            ' Skips 43 filler bytes, then reads two 48-character heading slots and cuts each to
            ' its stored length.
            temp_buffer = Space(43)
            FileGet(1, temp_buffer)
            temp_buffer = Space(48)
            FileGet(1, temp_buffer)
            ud_heading1 = Mid(temp_buffer, 1, ud_lgth_heading1)
            temp_buffer = Space(48)
            FileGet(1, temp_buffer)
            ud_heading2 = Mid(temp_buffer, 1, ud_lgth_heading2)

            For x = 1 To 38
                FileGet(1, ud_card_type(x))
            Next
            ' Ten filler characters follow each 38-entry block of card types and item numbers.
            temp_buffer = Space(10)
            FileGet(1, temp_buffer)

            For x = 1 To 38
                FileGet(1, ud_item_nr(x))
            Next
            temp_buffer = Space(10)
            FileGet(1, temp_buffer)

            For x = 1 To 38
                temp_buffer = Space(12)
                FileGet(1, temp_buffer)
                ' Appending Chr(254) guarantees InStr finds a terminator. "ABC" + Chr(254) + 8
                ' nulls gives 4 - 1 = 3 and keeps "ABC". A full 12 characters with no terminator
                ' gives 12. A leading Chr(254) gives 0 and stores vbNullString.
                temp_len = InStr(temp_buffer & Chr(254), Chr(254)) - 1
                If temp_len <> 0 Then
                    ud_range_low(x) = Mid(temp_buffer, 1, temp_len)
                Else
                    ud_range_low(x) = vbNullString
                End If
            Next

            For x = 1 To 38
                temp_buffer = Space(12)
                FileGet(1, temp_buffer)
                temp_len = InStr(temp_buffer & Chr(254), Chr(254)) - 1
                If temp_len <> 0 Then
                    ud_range_high(x) = Mid(temp_buffer, 1, temp_len)
                Else
                    ud_range_high(x) = vbNullString
                End If
            Next

            ' A file of exactly 1200 bytes is treated as having no location block, so default
            ' positions are computed. Fields 1–19 go in a column at x 100 and fields 20–38 at x
            ' 325, 24 pixels apart from y 4: field 1 and field 20 get y 4, and field 19 gets y
            ' 436.
            If LOF(1) = 1200 Then
                For x = 1 To 38
                    If ud_card_type(x) > 0 Then
                        If x > 19 Then
                            ud_location_x(x) = 325
                            ud_location_y(x) = ((x - 19) * 24) - 20
                        Else
                            ud_location_x(x) = 100
                            ud_location_y(x) = (x * 24) - 20
                        End If
                    Else
                        ' Fields whose card type is not positive are parked at 0,0.
                        ud_location_x(x) = 0
                        ud_location_y(x) = 0
                    End If
                Next
            Else
                For x = 1 To 38
                    ' Any other length is read as 38 x/y pairs following the range blocks.
                    FileGet(1, ud_location_x(x))
                    FileGet(1, ud_location_y(x))
                Next
            End If
            FileClose(1)

        Catch ex As Exception
            ' Closing file number 1 on failure lets the next FileOpen(1, …) succeed.
            FileClose(1)
            MsgBox("Load_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the record from the arrays in the order Load_Table reads it, and always includes
    ''' the 38 location pairs at the end.
    ''' </summary>
    Sub Unload_Table()
        Dim x As Integer
        Try
            ' The old file is removed first so the new, possibly shorter, content leaves no stale
            ' bytes behind.
            If File.Exists(univers_data_pathfile) Then File.Delete(univers_data_pathfile)
            FileOpen(1, univers_data_pathfile, OpenMode.Binary, OpenAccess.Write) 'recreate file with current name

            FilePut(1, univers_data_first_buffer)
            ' Stores ul as three digits in the 3-character slot that Load_Table skips.
            FilePut(1, Format(Form1.ul, "000"))
            ' Heading lengths are written as single bytes. Load_Table uses them to cut the
            ' 48-character heading slots written below.
            FilePut(1, CByte(Len(ud_heading1)))
            FilePut(1, CByte(Len(ud_heading2)))
            FilePut(1, New String(Chr(0), 43))
            temp_buffer = Form1.rtn.Pad_With_Nulls(ud_heading1, 48)
            FilePut(1, temp_buffer)
            temp_buffer = Form1.rtn.Pad_With_Nulls(ud_heading2, 48)
            FilePut(1, temp_buffer)

            For x = 1 To 38
                FilePut(1, ud_card_type(x))
            Next
            FilePut(1, New String(Chr(0), 10))

            For x = 1 To 38
                FilePut(1, ud_item_nr(x))
            Next
            FilePut(1, New String(Chr(0), 10))

            For x = 1 To 38
                ' Each range fills a 12-character slot: the text, then a Chr(254) terminator, then
                ' nulls. "ABC" is written as 3 + 1 + 8 characters, an 11-character value gets only
                ' the terminator, and a 12-character value gets neither. The slot layout holds
                ' only for values of at most 12 characters.
                FilePut(1, ud_range_low(x))
                If Len(ud_range_low(x)) <> 12 Then
                    FilePut(1, Chr(254))
                    If Len(ud_range_low(x)) <> 11 Then
                        temp_buffer = New String(Chr(0), 11 - Len(ud_range_low(x)))
                        FilePut(1, temp_buffer)
                    End If
                End If
            Next

            For x = 1 To 38
                FilePut(1, ud_range_high(x))
                If Len(ud_range_high(x)) <> 12 Then
                    FilePut(1, Chr(254))
                    If Len(ud_range_high(x)) <> 11 Then
                        temp_buffer = New String(Chr(0), 11 - Len(ud_range_high(x)))
                        FilePut(1, temp_buffer)
                    End If
                End If
            Next

            ' Positions go last, matching the block Load_Table reads when the file length is not
            ' 1200.
            For x = 1 To 38
                FilePut(1, ud_location_x(x))
                FilePut(1, ud_location_y(x))
            Next

            FileClose(1)
        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Compares with the trimmed stored heading so that trailing padding alone does not count as an
    ''' edit. Only a real change is stored and sets something_changed.
    ''' </summary>
    Private Sub txt_heading1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_heading1.Leave
        'Purpose:       this rtn records information about the heading 1 text box.
        Try
            If txt_heading1.Text = RTrim(ud_heading1) Then
                Return
            End If
            ud_heading1 = txt_heading1.Text
            something_changed = True
        Catch ex As Exception
            MsgBox("txt_heading1_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as heading 1, applied to the second heading.
    ''' </summary>
    Private Sub txt_heading2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_heading2.Leave
        'Purpose:       this rtn records information about the heading 2 text box.
        Try
            If txt_heading2.Text = RTrim(ud_heading2) Then
                Return
            End If
            ud_heading2 = txt_heading2.Text
            something_changed = True
        Catch ex As Exception
            MsgBox("txt_heading2_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
