' Validates and tracks five search rows on this form, each a card-type combo box paired with an
' item-number combo box. Every handler reads the number in front of the first space of the chosen
' entry and compares it with the stored ud_ value for its row; only a real change updates that
' value and sets something_changed. A card-type change clears the row's item number and refills
' its item list, so the item is chosen after the card. When Button_Save is enabled, an item choice
' copies that factor's name, type, format and size from Form1's nf_ tables and refills the row's
' text fields. Option Strict Off is needed for the implicit conversions here, such as comparing
' the Object answer with MsgBoxResult.Yes.
Option Strict Off
Option Explicit On
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks all ten search combo boxes, turns each one with no selection red, and sets the
    ''' form-level flash_error so callers can tell whether to go on.
    ''' </summary>
    Public Sub chk_for_unchecked_srch_fields()
        Dim j As Integer
        Try
            ' Reset first so that a failure from an earlier call does not carry over when every
            ' box is now filled.
            flash_error = False
            ' j keeps the position of the first empty box, in the order card1, item1, card2, item2
            ' and so on up to item5; the "If j = 0" guards keep later empty boxes from overwriting
            ' it. Example: with item1 and card3 empty, j becomes 2 and stays 2, so focus goes to
            ' cb_srch_item_nr1.
            j = 0
            If cb_srch_card_type1.SelectedItem = Nothing Then
                cb_srch_card_type1.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 1
            End If
            If cb_srch_item_nr1.SelectedItem = Nothing Then
                cb_srch_item_nr1.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 2
            End If
            If cb_srch_card_type2.SelectedItem = Nothing Then
                cb_srch_card_type2.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 3
            End If
            If cb_srch_item_nr2.SelectedItem = Nothing Then
                cb_srch_item_nr2.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 4
            End If
            If cb_srch_card_type3.SelectedItem = Nothing Then
                cb_srch_card_type3.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 5
            End If
            If cb_srch_item_nr3.SelectedItem = Nothing Then
                cb_srch_item_nr3.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 6
            End If
            If cb_srch_card_type4.SelectedItem = Nothing Then
                cb_srch_card_type4.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 7
            End If
            If cb_srch_item_nr4.SelectedItem = Nothing Then
                cb_srch_item_nr4.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 8
            End If
            If cb_srch_card_type5.SelectedItem = Nothing Then
                cb_srch_card_type5.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 9
            End If
            If cb_srch_item_nr5.SelectedItem = Nothing Then
                cb_srch_item_nr5.BackColor = Color.Red
                flash_error = True
                If j = 0 Then j = 10
            End If
            ' One message covers every empty box; the red colours show the user which ones they
            ' are.
            If flash_error = True Then
                MsgBox("Must select a card or item" & vbCr & "before proceeding", MsgBoxStyle.Exclamation)
                ' Moves focus to the first empty box in screen order, not the last one checked.
                Select Case j
                    Case 1 : cb_srch_card_type1.Focus()
                    Case 2 : cb_srch_item_nr1.Focus()
                    Case 3 : cb_srch_card_type2.Focus()
                    Case 4 : cb_srch_item_nr2.Focus()
                    Case 5 : cb_srch_card_type3.Focus()
                    Case 6 : cb_srch_item_nr3.Focus()
                    Case 7 : cb_srch_card_type4.Focus()
                    Case 8 : cb_srch_item_nr4.Focus()
                    Case 9 : cb_srch_card_type5.Focus()
                    Case 10 : cb_srch_item_nr5.Focus()
                End Select
            End If
        Catch ex As Exception
            ' Any exception is shown to the user rather than passed on, so flash_error may be left
            ' True from an earlier step.
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a new card type in row 1: it rejects types that fail validation, refills the item
    ''' list, and records a real change.
    ''' </summary>
    Private Sub cb_srch_card_type1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_card_type1.SelectedValueChanged
        Dim is_it_valid As Boolean
        Try
            ' Clears any red set by chk_for_unchecked_srch_fields as soon as the user picks
            ' something.
            cb_srch_card_type1.BackColor = Color.White
            ' The card type is the text before the first space. For "3 Something", InStr returns
            ' 2, so Mid takes one character and gives "3". The entry must have a space and
            ' SelectedItem must not be Nothing; otherwise the call throws and the Catch shows the
            ' message.
            is_it_valid = validate_cb_srch_card_type(Mid(cb_srch_card_type1.SelectedItem.ToString, 1, InStr(cb_srch_card_type1.SelectedItem.ToString, " ") - 1))
            If is_it_valid = False Then
                ' An invalid type that is already the stored one is left alone, so the revert
                ' below cannot loop.
                If Mid(cb_srch_card_type1.SelectedItem.ToString, 1, InStr(cb_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_card_type1 Then : Exit Sub
                Else
                    ' A stored 0 means no type has been accepted yet, so the box falls back to its
                    ' first entry.
                    If ud_card_type1 = 0 Then ud_card_type1 = 1
                    ' Entry index is taken as card type minus 1. Setting SelectedIndex raises this
                    ' event again, and that second pass runs with the restored type.
                    cb_srch_card_type1.SelectedIndex = ud_card_type1 - 1
                    Exit Sub
                End If
            End If

            ' Picking the same type again refills the item list but does not mark the form as
            ' changed.
            If Mid(cb_srch_card_type1.SelectedItem.ToString, 1, InStr(cb_srch_card_type1.SelectedItem.ToString, " ") - 1) = ud_card_type1 Then
                Populate_cb_srch_item_nr(1)
                Exit Sub
            End If

            ' Store the new type, then reset the item number to 0 so the next item pick differs
            ' from the stored value (unless that entry's prefix is 0) and is treated as a change.
            ud_card_type1 = Mid(cb_srch_card_type1.SelectedItem.ToString, 1, InStr(cb_srch_card_type1.SelectedItem.ToString, " ") - 1)
            ud_item_nr1 = 0
            Populate_cb_srch_item_nr(1)
            something_changed = True
            Exit Sub

        Catch ex As Exception
            ' The message names the routine so the user can report where it failed.
            MsgBox("cb_srch_card_type1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Handles a new item number in row 1. It records the change, and while saving is enabled it
    ''' loads that factor's settings from Form1 for row 1.
    ''' </summary>
    Private Sub cb_srch_item_nr1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_item_nr1.SelectedValueChanged
        Dim answer As Object
        Try
            ' Clears the red marking left by the empty-field check.
            cb_srch_item_nr1.BackColor = Color.White

            ' The item number is the prefix before the first space, parsed the same way as the
            ' card type; an unchanged number ends the handler with nothing else done.
            If Mid(cb_srch_item_nr1.SelectedItem.ToString, 1, InStr(cb_srch_item_nr1.SelectedItem.ToString, " ") - 1) = ud_item_nr1 Then
                Exit Sub
            Else
                ud_item_nr1 = Mid(cb_srch_item_nr1.SelectedItem.ToString, 1, InStr(cb_srch_item_nr1.SelectedItem.ToString, " ") - 1)
                something_changed = True
            End If

            ' Factor details are copied only while Button_Save is enabled; otherwise only the item
            ' number and the change flag are updated.
            If Button_Save.Enabled = True Then
                ' Form1's tables are zero-based, so both stored numbers are reduced by 1. Example:
                ' card type 2, item 3 reads nf_name(1, 2). ud_card_type1 must already hold the
                ' row's card type for this lookup to be right.
                ud_factor_name1 = Form1.nf_name(ud_card_type1 - 1, ud_item_nr1 - 1)
                ud_factor_type1 = Form1.nf_type(ud_card_type1 - 1, ud_item_nr1 - 1)
                ' Type 1 entries take their justification from the user instead of from nf_format.
                If Form1.nf_type(ud_card_type1 - 1, ud_item_nr1 - 1) = 1 Then
                    answer = MsgBox("Click Yes for Left Justified, or No for Right Justified", MsgBoxStyle.YesNo, "String Justification")
                    ' Yes stores 0 for left justified and No stores 1 for right justified; closing
                    ' the box any other way also counts as not Yes, giving 1.
                    If answer = MsgBoxResult.Yes Then
                        ud_factor_format1 = 0
                    Else
                        ud_factor_format1 = 1
                    End If
                Else
                    ' Other types copy their format code straight from Form1's table.
                    ud_factor_format1 = Form1.nf_format(ud_card_type1 - 1, ud_item_nr1 - 1)
                End If
                ' The size is copied for every type, including the user-justified one.
                ud_format_places1 = Form1.nf_size(ud_card_type1 - 1, ud_item_nr1 - 1)
                ' Refills row 1's text fields from the ud_ values set above, so it has to run
                ' after them.
                Populate_txt_fields1()
            End If
            Exit Sub

        Catch ex As Exception
            ' Exceptions, including a bad table index, are shown to the user and not passed on.
            MsgBox("cb_srch_item_nr1_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 card-type handler, but using row 2's combo box and ud_card_type2 and
    ''' ud_item_nr2.
    ''' </summary>
    Private Sub cb_srch_card_type2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_card_type2.SelectedValueChanged
        Dim is_it_valid As Boolean
        Try
            cb_srch_card_type2.BackColor = Color.White
            is_it_valid = validate_cb_srch_card_type(Mid(cb_srch_card_type2.SelectedItem.ToString, 1, InStr(cb_srch_card_type2.SelectedItem.ToString, " ") - 1))
            If is_it_valid = False Then
                ' An invalid type that is already stored is kept; any other invalid type makes the
                ' box revert to the stored one.
                If Mid(cb_srch_card_type2.SelectedItem.ToString, 1, InStr(cb_srch_card_type2.SelectedItem.ToString, " ") - 1) = ud_card_type2 Then : Exit Sub
                Else
                    If ud_card_type2 = 0 Then ud_card_type2 = 1
                    cb_srch_card_type2.SelectedIndex = ud_card_type2 - 1
                    Exit Sub
                End If
            End If

            ' Re-picking the current type only refills row 2's item list.
            If Mid(cb_srch_card_type2.SelectedItem.ToString, 1, InStr(cb_srch_card_type2.SelectedItem.ToString, " ") - 1) = ud_card_type2 Then
                Populate_cb_srch_item_nr(2)
                Exit Sub
            End If

            ud_card_type2 = Mid(cb_srch_card_type2.SelectedItem.ToString, 1, InStr(cb_srch_card_type2.SelectedItem.ToString, " ") - 1)
            ud_item_nr2 = 0
            Populate_cb_srch_item_nr(2)
            something_changed = True
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_card_type2_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 card-type handler, for row 3's controls and values.
    ''' </summary>
    Private Sub cb_srch_card_type3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_card_type3.SelectedValueChanged
        Dim is_it_valid As Boolean
        Try
            cb_srch_card_type3.BackColor = Color.White
            is_it_valid = validate_cb_srch_card_type(Mid(cb_srch_card_type3.SelectedItem.ToString, 1, InStr(cb_srch_card_type3.SelectedItem.ToString, " ") - 1))
            If is_it_valid = False Then
                ' An invalid entry that matches the stored type exits here; otherwise the box is
                ' reset, which raises this event again.
                If Mid(cb_srch_card_type3.SelectedItem.ToString, 1, InStr(cb_srch_card_type3.SelectedItem.ToString, " ") - 1) = ud_card_type3 Then : Exit Sub
                Else
                    If ud_card_type3 = 0 Then ud_card_type3 = 1
                    cb_srch_card_type3.SelectedIndex = ud_card_type3 - 1
                    Exit Sub
                End If
            End If

            ' An unchanged valid type refills the item list without setting something_changed.
            If Mid(cb_srch_card_type3.SelectedItem.ToString, 1, InStr(cb_srch_card_type3.SelectedItem.ToString, " ") - 1) = ud_card_type3 Then
                Populate_cb_srch_item_nr(3)
                Exit Sub
            End If

            ud_card_type3 = Mid(cb_srch_card_type3.SelectedItem.ToString, 1, InStr(cb_srch_card_type3.SelectedItem.ToString, " ") - 1)
            ud_item_nr3 = 0
            Populate_cb_srch_item_nr(3)
            something_changed = True
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_card_type3_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 card-type handler, for row 4's controls and values.
    ''' </summary>
    Private Sub cb_srch_card_type4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_card_type4.SelectedValueChanged
        Dim is_it_valid As Boolean
        Try
            cb_srch_card_type4.BackColor = Color.White
            is_it_valid = validate_cb_srch_card_type(Mid(cb_srch_card_type4.SelectedItem.ToString, 1, InStr(cb_srch_card_type4.SelectedItem.ToString, " ") - 1))
            If is_it_valid = False Then
                If Mid(cb_srch_card_type4.SelectedItem.ToString, 1, InStr(cb_srch_card_type4.SelectedItem.ToString, " ") - 1) = ud_card_type4 Then : Exit Sub
                Else
                    ' 0 means row 4 has no accepted type yet, so the first entry is selected.
                    If ud_card_type4 = 0 Then ud_card_type4 = 1
                    cb_srch_card_type4.SelectedIndex = ud_card_type4 - 1
                    Exit Sub
                End If
            End If

            If Mid(cb_srch_card_type4.SelectedItem.ToString, 1, InStr(cb_srch_card_type4.SelectedItem.ToString, " ") - 1) = ud_card_type4 Then
                Populate_cb_srch_item_nr(4)
                Exit Sub
            End If

            ' A new type clears row 4's item number so the next item pick counts as a change.
            ud_card_type4 = Mid(cb_srch_card_type4.SelectedItem.ToString, 1, InStr(cb_srch_card_type4.SelectedItem.ToString, " ") - 1)
            ud_item_nr4 = 0
            Populate_cb_srch_item_nr(4)
            something_changed = True
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_card_type4_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 card-type handler, for row 5's controls and values.
    ''' </summary>
    Private Sub cb_srch_card_type5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_card_type5.SelectedValueChanged
        Dim is_it_valid As Boolean
        Try
            cb_srch_card_type5.BackColor = Color.White
            is_it_valid = validate_cb_srch_card_type(Mid(cb_srch_card_type5.SelectedItem.ToString, 1, InStr(cb_srch_card_type5.SelectedItem.ToString, " ") - 1))
            If is_it_valid = False Then
                If Mid(cb_srch_card_type5.SelectedItem.ToString, 1, InStr(cb_srch_card_type5.SelectedItem.ToString, " ") - 1) = ud_card_type5 Then : Exit Sub
                Else
                    ' Falls back to the first entry when no type has been stored for row 5.
                    If ud_card_type5 = 0 Then ud_card_type5 = 1
                    cb_srch_card_type5.SelectedIndex = ud_card_type5 - 1
                    Exit Sub
                End If
            End If

            If Mid(cb_srch_card_type5.SelectedItem.ToString, 1, InStr(cb_srch_card_type5.SelectedItem.ToString, " ") - 1) = ud_card_type5 Then
                Populate_cb_srch_item_nr(5)
                Exit Sub
            End If

            ' Records row 5's new card type, then refills its item list and flags the change.
            ud_card_type5 = Mid(cb_srch_card_type5.SelectedItem.ToString, 1, InStr(cb_srch_card_type5.SelectedItem.ToString, " ") - 1)
            ud_item_nr5 = 0
            Populate_cb_srch_item_nr(5)
            something_changed = True
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_card_type5_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 item handler, using row 2's card type and item number to index
    ''' Form1's tables.
    ''' </summary>
    Private Sub cb_srch_item_nr2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_item_nr2.SelectedValueChanged
        Dim answer As Object
        Try
            cb_srch_item_nr2.BackColor = Color.White

            If Mid(cb_srch_item_nr2.SelectedItem.ToString, 1, InStr(cb_srch_item_nr2.SelectedItem.ToString, " ") - 1) = ud_item_nr2 Then
                Exit Sub
            Else
                ud_item_nr2 = Mid(cb_srch_item_nr2.SelectedItem.ToString, 1, InStr(cb_srch_item_nr2.SelectedItem.ToString, " ") - 1)
                something_changed = True
            End If

            If Button_Save.Enabled = True Then
                ud_factor_name2 = Form1.nf_name(ud_card_type2 - 1, ud_item_nr2 - 1)
                ud_factor_type2 = Form1.nf_type(ud_card_type2 - 1, ud_item_nr2 - 1)
                If Form1.nf_type(ud_card_type2 - 1, ud_item_nr2 - 1) = 1 Then
                    ' Type 1 factors ask the user for justification: Yes stores 0 and No stores 1.
                    answer = MsgBox("Click Yes for Left Justified, or No for Right Justified", MsgBoxStyle.YesNo, "String Justification")
                    If answer = MsgBoxResult.Yes Then
                        ud_factor_format2 = 0
                    Else
                        ud_factor_format2 = 1
                    End If
                Else
                    ud_factor_format2 = Form1.nf_format(ud_card_type2 - 1, ud_item_nr2 - 1)
                End If
                ud_format_places2 = Form1.nf_size(ud_card_type2 - 1, ud_item_nr2 - 1)
                ' Runs after every row 2 ud_ value above has been set.
                Populate_txt_fields2()
            End If
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_item_nr2_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 item handler, for row 3's values and text fields.
    ''' </summary>
    Private Sub cb_srch_item_nr3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_item_nr3.SelectedValueChanged
        Dim answer As Object
        Try
            cb_srch_item_nr3.BackColor = Color.White

            If Mid(cb_srch_item_nr3.SelectedItem.ToString, 1, InStr(cb_srch_item_nr3.SelectedItem.ToString, " ") - 1) = ud_item_nr3 Then
                Exit Sub
            Else
                ud_item_nr3 = Mid(cb_srch_item_nr3.SelectedItem.ToString, 1, InStr(cb_srch_item_nr3.SelectedItem.ToString, " ") - 1)
                something_changed = True
            End If

            If Button_Save.Enabled = True Then
                ud_factor_name3 = Form1.nf_name(ud_card_type3 - 1, ud_item_nr3 - 1)
                ud_factor_type3 = Form1.nf_type(ud_card_type3 - 1, ud_item_nr3 - 1)
                ' Only type 1 asks for justification; every other type copies nf_format.
                If Form1.nf_type(ud_card_type3 - 1, ud_item_nr3 - 1) = 1 Then
                    answer = MsgBox("Click Yes for Left Justified, or No for Right Justified", MsgBoxStyle.YesNo, "String Justification")
                    If answer = MsgBoxResult.Yes Then
                        ud_factor_format3 = 0
                    Else
                        ud_factor_format3 = 1
                    End If
                Else
                    ud_factor_format3 = Form1.nf_format(ud_card_type3 - 1, ud_item_nr3 - 1)
                End If
                ud_format_places3 = Form1.nf_size(ud_card_type3 - 1, ud_item_nr3 - 1)
                ' Refills row 3's text fields from the values just loaded.
                Populate_txt_fields3()
            End If
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_item_nr3_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the row 1 item handler, for row 4's values and text fields.
    ''' </summary>
    Private Sub cb_srch_item_nr4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_item_nr4.SelectedValueChanged
        Dim answer As Object
        Try
            cb_srch_item_nr4.BackColor = Color.White

            If Mid(cb_srch_item_nr4.SelectedItem.ToString, 1, InStr(cb_srch_item_nr4.SelectedItem.ToString, " ") - 1) = ud_item_nr4 Then
                Exit Sub
            Else
                ud_item_nr4 = Mid(cb_srch_item_nr4.SelectedItem.ToString, 1, InStr(cb_srch_item_nr4.SelectedItem.ToString, " ") - 1)
                something_changed = True
            End If

            If Button_Save.Enabled = True Then
                ud_factor_name4 = Form1.nf_name(ud_card_type4 - 1, ud_item_nr4 - 1)
                ud_factor_type4 = Form1.nf_type(ud_card_type4 - 1, ud_item_nr4 - 1)
                ' Type 1 prompts for justification; other types copy their format from Form1.
                If Form1.nf_type(ud_card_type4 - 1, ud_item_nr4 - 1) = 1 Then
                    answer = MsgBox("Click Yes for Left Justified, or No for Right Justified", MsgBoxStyle.YesNo, "String Justification")
                    If answer = MsgBoxResult.Yes Then
                        ud_factor_format4 = 0
                    Else
                        ud_factor_format4 = 1
                    End If
                Else
                    ud_factor_format4 = Form1.nf_format(ud_card_type4 - 1, ud_item_nr4 - 1)
                End If
                ud_format_places4 = Form1.nf_size(ud_card_type4 - 1, ud_item_nr4 - 1)
                ' Refills row 4's text fields once name, type, format and size are all set.
                Populate_txt_fields4()
            End If
            Exit Sub

        Catch ex As Exception
            MsgBox("cb_srch_item_nr4_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try

    End Sub
End Class
