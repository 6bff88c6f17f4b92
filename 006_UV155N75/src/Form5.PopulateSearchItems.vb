' Fills one of five search-item combo boxes on this form with the numbered names for the card type
' chosen in the matching Form2 slot, then reselects the item number stored in that slot. The
' caller picks the slot with which_one. Each block reads Form2.ud_card_typeN and
' Form2.ud_item_nrN, takes the item count from Form1.nc_max_card_factors and the labels from
' Form1.nf_name, and indexes both from zero. A card type outside 1 to 9 leaves the box emptied and
' hidden.
Partial Class Form5
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' which_one is untyped, so it is compared as a number against 1 to 5. Any other value matches
    ''' no block and the method changes nothing, and only one box is rebuilt per call.
    ''' </summary>
    Public Sub Populate_cb_srch_item_nr(ByVal which_one)

        Dim i, max_cards As Integer

        Try

            ' Each of the five blocks below repeats this pattern for its own combo box and Form2
            ' fields.
            If which_one = 1 Then
                ' The box is made visible first, so a valid type shows it again after an earlier
                ' call hid it.
                cb_srch_item_nr1.Visible = True
                cb_srch_item_nr1.BeginUpdate()
                ' Clearing happens before the range check, so an invalid type leaves the box empty
                ' rather than showing a stale list.
                cb_srch_item_nr1.Items.Clear()
                cb_srch_item_nr1.EndUpdate()
                ' Only types 1 to 9 are accepted. The type is one-based while Form1's arrays are
                ' zero-based, hence the minus one below.
                If Form2.ud_card_type1 > 0 And Form2.ud_card_type1 < 10 Then
                    cb_srch_item_nr1.BeginUpdate()
                    max_cards = Form1.nc_max_card_factors(Form2.ud_card_type1 - 1)
                    ' A max_cards of zero or less makes the loop run no times, which leaves an
                    ' empty but visible box.
                    For i = 1 To max_cards
                        ' Format "##0" adds no leading zeros, so item 7 gives "7 " followed by its
                        ' name and item 12 gives "12 ".
                        cb_srch_item_nr1.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Form2.ud_card_type1 - 1, i - 1))
                    Next i
                    cb_srch_item_nr1.EndUpdate()
                    ' The stored item number is one-based, so ud_item_nr1 of 3 selects index 2,
                    ' the third entry. Numbers outside 1 to max_cards leave the freshly cleared
                    ' box with no selection.
                    If Form2.ud_card_type1 > 0 And Form2.ud_item_nr1 <= Form1.nc_max_card_factors(Form2.ud_card_type1 - 1) And Form2.ud_item_nr1 > 0 Then
                        cb_srch_item_nr1.SelectedIndex = Form2.ud_item_nr1 - 1
                    End If
                Else
                    ' Hiding the emptied box keeps an unusable list out of view.
                    cb_srch_item_nr1.Visible = False
                End If
            End If

            If which_one = 2 Then
                cb_srch_item_nr2.Visible = True
                cb_srch_item_nr2.BeginUpdate()
                cb_srch_item_nr2.Items.Clear()
                cb_srch_item_nr2.EndUpdate()
                If Form2.ud_card_type2 > 0 And Form2.ud_card_type2 < 10 Then
                    cb_srch_item_nr2.BeginUpdate()
                    max_cards = Form1.nc_max_card_factors(Form2.ud_card_type2 - 1)
                    For i = 1 To max_cards
                        cb_srch_item_nr2.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Form2.ud_card_type2 - 1, i - 1))
                    Next i
                    cb_srch_item_nr2.EndUpdate()
                    If Form2.ud_card_type2 > 0 And Form2.ud_item_nr2 <= Form1.nc_max_card_factors(Form2.ud_card_type2 - 1) And Form2.ud_item_nr2 > 0 Then
                        cb_srch_item_nr2.SelectedIndex = Form2.ud_item_nr2 - 1
                    End If
                Else
                    cb_srch_item_nr2.Visible = False
                End If
            End If

            If which_one = 3 Then
                cb_srch_item_nr3.Visible = True
                cb_srch_item_nr3.BeginUpdate()
                cb_srch_item_nr3.Items.Clear()
                cb_srch_item_nr3.EndUpdate()
                If Form2.ud_card_type3 > 0 And Form2.ud_card_type3 < 10 Then
                    cb_srch_item_nr3.BeginUpdate()
                    max_cards = Form1.nc_max_card_factors(Form2.ud_card_type3 - 1)
                    For i = 1 To max_cards
                        cb_srch_item_nr3.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Form2.ud_card_type3 - 1, i - 1))
                    Next i
                    cb_srch_item_nr3.EndUpdate()
                    If Form2.ud_card_type3 > 0 And Form2.ud_item_nr3 <= Form1.nc_max_card_factors(Form2.ud_card_type3 - 1) And Form2.ud_item_nr3 > 0 Then
                        cb_srch_item_nr3.SelectedIndex = Form2.ud_item_nr3 - 1
                    End If
                Else
                    cb_srch_item_nr3.Visible = False
                End If
            End If

            If which_one = 4 Then
                cb_srch_item_nr4.Visible = True
                cb_srch_item_nr4.BeginUpdate()
                cb_srch_item_nr4.Items.Clear()
                cb_srch_item_nr4.EndUpdate()
                If Form2.ud_card_type4 > 0 And Form2.ud_card_type4 < 10 Then
                    cb_srch_item_nr4.BeginUpdate()
                    max_cards = Form1.nc_max_card_factors(Form2.ud_card_type4 - 1)
                    For i = 1 To max_cards
                        cb_srch_item_nr4.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Form2.ud_card_type4 - 1, i - 1))
                    Next i
                    cb_srch_item_nr4.EndUpdate()
                    If Form2.ud_card_type4 > 0 And Form2.ud_item_nr4 <= Form1.nc_max_card_factors(Form2.ud_card_type4 - 1) And Form2.ud_item_nr4 > 0 Then
                        cb_srch_item_nr4.SelectedIndex = Form2.ud_item_nr4 - 1
                    End If
                Else
                    cb_srch_item_nr4.Visible = False
                End If
            End If

            If which_one = 5 Then
                cb_srch_item_nr5.Visible = True
                cb_srch_item_nr5.BeginUpdate()
                cb_srch_item_nr5.Items.Clear()
                cb_srch_item_nr5.EndUpdate()
                If Form2.ud_card_type5 > 0 And Form2.ud_card_type5 < 10 Then
                    cb_srch_item_nr5.BeginUpdate()
                    max_cards = Form1.nc_max_card_factors(Form2.ud_card_type5 - 1)
                    For i = 1 To max_cards
                        cb_srch_item_nr5.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Form2.ud_card_type5 - 1, i - 1))
                    Next i
                    cb_srch_item_nr5.EndUpdate()
                    If Form2.ud_card_type5 > 0 And Form2.ud_item_nr5 <= Form1.nc_max_card_factors(Form2.ud_card_type5 - 1) And Form2.ud_item_nr5 > 0 Then
                        cb_srch_item_nr5.SelectedIndex = Form2.ud_item_nr5 - 1
                    End If
                Else
                    cb_srch_item_nr5.Visible = False
                End If
            End If

        Catch ex As Exception
            ' which_one is joined straight onto the exception text, so the message shows the slot
            ' number followed directly by the error details.
            MsgBox("Populate_cb_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub
End Class
