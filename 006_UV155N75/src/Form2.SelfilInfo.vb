' Fills the select-file part of Form2 from the ud_sf_* fields and records edits from several
' controls back into the matching ud_* fields. Populate_Selfil_Info drives the display: it sets
' the nine card-type checkboxes, picks the card-number radio button, labels the access key, and
' shows the low value, high value and find count. It then calls Populate_selfil_srch_info, which
' first unpacks the five ud_sf_searchN strings into the indexed ud_sf_srch_* arrays and then
' renders those arrays as lines in ListBox2. The event handlers compare a control's value with its
' field, write it only when it differs, and then set something_changed. The slot-5 item handler
' also pulls name, type, format and size for the chosen item from Form1's tables.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub cb_srch_item_nr5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_srch_item_nr5.SelectedValueChanged
        Try
            cb_srch_item_nr5.BackColor = Color.White
            ' The item number is the text before the first space of the selected entry, so "12
            ' Name" gives 12. Re-selecting the current item exits here without flagging a change
            ' or prompting. If the entry has no space, InStr returns 0, Mid gets length -1 and
            ' raises, and the Catch reports the error.
            If Mid(cb_srch_item_nr5.SelectedItem.ToString, 1, InStr(cb_srch_item_nr5.SelectedItem.ToString, " ") - 1) = ud_item_nr5 Then Exit Sub
            ud_item_nr5 = Mid(cb_srch_item_nr5.SelectedItem.ToString, 1, InStr(cb_srch_item_nr5.SelectedItem.ToString, " ") - 1)
            something_changed = True
            ' With Save disabled, only ud_item_nr5 and something_changed are updated; the factor
            ' fields keep their previous values.
            If Button_Save.Enabled = False Then Exit Sub
            ' Form1's tables are zero-based while card types and item numbers start at 1, so card
            ' type 3, item 12 reads entry (2, 11).
            ud_factor_name5 = Form1.nf_name(ud_card_type5 - 1, ud_item_nr5 - 1)
            ud_factor_type5 = Form1.nf_type(ud_card_type5 - 1, ud_item_nr5 - 1)
            ' For string items the user chooses the justification, stored as 0 for left and 1 for
            ' right. Other types take their format straight from nf_format.
            If Form1.nf_type(ud_card_type5 - 1, ud_item_nr5 - 1) = 1 Then 'It is a string
                Dim answer = MsgBox("Click Yes for Left Justified, or No for Right Justified", MsgBoxStyle.YesNo, "String Justification")
                If answer = MsgBoxResult.Yes Then
                    ud_factor_format5 = 0
                Else
                    ud_factor_format5 = 1
                End If
            Else
                ud_factor_format5 = Form1.nf_format(ud_card_type5 - 1, ud_item_nr5 - 1)
            End If
            ' This overwrites any places value the user entered earlier with the item's size from
            ' the table.
            ud_format_places5 = Form1.nf_size(ud_card_type5 - 1, ud_item_nr5 - 1)
            Populate_txt_fields5()
        Catch ex As Exception
            MsgBox("cb_srch_item_nr5_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_Selfil_Info()
        Try
            Populate_gb_ct()
            Populate_gb_cn()
            Populate_lb_selfil_access_key()
            ' A null character in the first position stands for an unset low value and shows the
            ' placeholder text. Otherwise the text is cut at the first null, so "AB" followed by
            ' nulls shows "AB". The value must contain a null; without one Left gets length -1 and
            ' the Catch fires.
            If Mid(ud_sf_low_value, 1, 1) = vbNullChar Then
                txt_selfil_low_value.Text = "Low Value"
            Else
                txt_selfil_low_value.Text = Microsoft.VisualBasic.Left(ud_sf_low_value, InStr(ud_sf_low_value, vbNullChar) - 1)
            End If
            ' The high value uses Chr(255) in the first position as its unset marker. Otherwise it
            ' is trimmed at the first null in the same way as the low value.
            If Mid(ud_sf_high_value, 1, 1) = Chr(255) Then
                txt_selfil_high_value.Text = "High Value"
            Else
                txt_selfil_high_value.Text = Microsoft.VisualBasic.Left(ud_sf_high_value, InStr(ud_sf_high_value, vbNullChar) - 1)
            End If
            ' Zero means no limit on the number of finds, so the box shows "All" instead of 0.
            If ud_sf_find_nr = 0 Then
                txt_selfil_nr_of_finds.Text = "All"
            Else
                txt_selfil_nr_of_finds.Text = ud_sf_find_nr
            End If
            Populate_selfil_srch_info()
        Catch ex As Exception
            MsgBox("Populate_Selfil_Info rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_gb_ct()
        Try
            ' All nine boxes are cleared first because check_ct only ever sets boxes to True.
            ' Without this, boxes from a previous record would stay checked.
            cb_ct1.Checked = False : cb_ct2.Checked = False : cb_ct3.Checked = False
            cb_ct4.Checked = False : cb_ct5.Checked = False : cb_ct6.Checked = False
            cb_ct7.Checked = False : cb_ct8.Checked = False : cb_ct9.Checked = False
            check_ct(ud_sf_card_type1)
            check_ct(ud_sf_card_type2)
            check_ct(ud_sf_card_type3)
            check_ct(ud_sf_card_type4)
            check_ct(ud_sf_card_type5)
        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' ct is compared by late binding. Any value outside 1 to 9, such as 0 for an unused slot,
    ''' checks nothing, and a repeated card type just checks the same box again.
    ''' </summary>
    Public Sub check_ct(ByVal ct As Object)
        If ct = 1 Then cb_ct1.Checked = True
        If ct = 2 Then cb_ct2.Checked = True
        If ct = 3 Then cb_ct3.Checked = True
        If ct = 4 Then cb_ct4.Checked = True
        If ct = 5 Then cb_ct5.Checked = True
        If ct = 6 Then cb_ct6.Checked = True
        If ct = 7 Then cb_ct7.Checked = True
        If ct = 8 Then cb_ct8.Checked = True
        If ct = 9 Then cb_ct9.Checked = True

    End Sub
    Public Sub Populate_gb_cn()
        Try
            ' Card number 0 means all cards. Any other value selects the specific-card option.
            If ud_sf_card_nr = 0 Then
                rb_cn_all.Checked = True
            Else
                rb_cn_select.Checked = True
            End If
        Catch ex As Exception
            MsgBox("Populate_gb_cn rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_lb_selfil_access_key()
        Try
            ' Codes 0 to 8 have fixed labels. Every other value, including negatives, falls to the
            ' static-range label.
            Select Case ud_sf_access_key
                Case 0 : txt_selfil_access_key.Text = "0=Unknown"
                Case 1 : txt_selfil_access_key.Text = "1 P.P.N"
                Case 2 : txt_selfil_access_key.Text = "2 Parcel ID"
                Case 3 : txt_selfil_access_key.Text = "3 Owners Name 1"
                Case 4 : txt_selfil_access_key.Text = "4 Routing No"
                Case 5 : txt_selfil_access_key.Text = "5 Map/Block/Lot #"
                Case 6 : txt_selfil_access_key.Text = "6 Sort Property Loc"
                Case 7 : txt_selfil_access_key.Text = "7 Side/Card No"
                Case 8 : txt_selfil_access_key.Text = "8 GIS Plan Code"
                Case Else : txt_selfil_access_key.Text = "9-999 Static"
            End Select
        Catch ex As Exception
            MsgBox("Populate_lb_selfil_access_key rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_selfil_srch_info()
        Try
            Populate_lb_selfil_srch_criteria()
            ListBox2.BeginUpdate()
            ' The list is cleared inside its own update pair, and a second BeginUpdate then covers
            ' the whole refill.
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            ListBox2.BeginUpdate()
            With Me
                Dim formatted_line As String
                For i = 1 To 5
                    formatted_line = Nothing
                    ' A card type of 0 ends the list, so filled slots after the first empty one
                    ' are not shown. An empty first slot produces the single "Retreive All" line.
                    If ud_sf_srch_card_type(i) = 0 Then
                        If i = 1 Then
                            formatted_line = "Retreive All"
                            .ListBox2.Items.Add(formatted_line)
                        End If
                        Exit For
                    End If
                    ' Builds the card and item columns. For example, card type 2 and item 7 give
                    ' "2 <card name>  007 <field name>  ". Both lookups subtract 1 for the
                    ' zero-based tables.
                    formatted_line = Format(.ud_sf_srch_card_type(i), "0") & " " & Form1.nc_card_name(.ud_sf_srch_card_type(i) - 1) & "  " & Format(.ud_sf_srch_item_nr(i), "000") _
                        & " " & Form1.nf_name(.ud_sf_srch_card_type(i) - 1, .ud_sf_srch_item_nr(i) - 1) & "  "
                    ' Condition codes 1 to 6 map to comparison operators padded to three
                    ' characters. Other codes add three spaces so the value column still lines up.
                    Select Case .ud_sf_srch_condition(i)
                        Case 1 : formatted_line &= "=  "
                        Case 2 : formatted_line &= "<> "
                        Case 3 : formatted_line &= ">  "
                        Case 4 : formatted_line &= "<  "
                        Case 5 : formatted_line &= ">= "
                        Case 6 : formatted_line &= "<= "
                        Case Else : formatted_line &= "   "
                    End Select
                    formatted_line &= Form1.rtn.WipeOut(.ud_sf_srch_string(i)) & " "
                    ' Only the low three bits are used, so a stored 9 becomes 9 And 7 = 1 and
                    ' shows "And". Values 3 to 7 add no relation text.
                    Dim relation As Byte = .ud_sf_srch_relation(i) And 7
                    Select Case relation
                        Case 0 : formatted_line &= "End"
                        Case 1 : formatted_line &= "And"
                        Case 2 : formatted_line &= "Or "
                    End Select
                    .ListBox2.Items.Add(formatted_line)
                Next i
                .ListBox2.EndUpdate()
            End With
        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each search string is a packed record: character 1 is the card type, with a space marking an
    ''' empty slot; character 2 is the item number; character 3 is the condition; character 4 is the
    ''' relation; and characters 5 to 33 are the 29-character value. Each numeric field is the
    ''' character code taken with Asc. An empty search string makes Asc raise, and the Catch then
    ''' skips the remaining slots.
    ''' </summary>
    Public Sub Populate_lb_selfil_srch_criteria()
        Try
            If Asc(Mid(ud_sf_search1, 1, 1)) = 32 Then
                ' Only the card type is reset for an empty slot. The other arrays keep old values,
                ' which the listing never reads because it stops at card type 0.
                ud_sf_srch_card_type(1) = 0
            Else
                ud_sf_srch_card_type(1) = Asc(Mid(ud_sf_search1, 1, 1))
                ud_sf_srch_item_nr(1) = Asc(Mid(ud_sf_search1, 2, 1))
                ud_sf_srch_condition(1) = Asc(Mid(ud_sf_search1, 3, 1))
                ud_sf_srch_relation(1) = Asc(Mid(ud_sf_search1, 4, 1))
                ' Mid returns whatever exists after position 4, so a shorter string gives a
                ' shorter value rather than an error.
                ud_sf_srch_string(1) = Mid(ud_sf_search1, 5, 29)
            End If

            If Asc(Mid(ud_sf_search2, 1, 1)) = 32 Then
                ud_sf_srch_card_type(2) = 0
            Else
                ud_sf_srch_card_type(2) = Asc(Mid(ud_sf_search2, 1, 1))
                ud_sf_srch_item_nr(2) = Asc(Mid(ud_sf_search2, 2, 1))
                ud_sf_srch_condition(2) = Asc(Mid(ud_sf_search2, 3, 1))
                ud_sf_srch_relation(2) = Asc(Mid(ud_sf_search2, 4, 1))
                ud_sf_srch_string(2) = Mid(ud_sf_search2, 5, 29)
            End If

            If Asc(Mid(ud_sf_search3, 1, 1)) = 32 Then
                ud_sf_srch_card_type(3) = 0
            Else
                ud_sf_srch_card_type(3) = Asc(Mid(ud_sf_search3, 1, 1))
                ud_sf_srch_item_nr(3) = Asc(Mid(ud_sf_search3, 2, 1))
                ud_sf_srch_condition(3) = Asc(Mid(ud_sf_search3, 3, 1))
                ud_sf_srch_relation(3) = Asc(Mid(ud_sf_search3, 4, 1))
                ud_sf_srch_string(3) = Mid(ud_sf_search3, 5, 29)
            End If

            If Asc(Mid(ud_sf_search4, 1, 1)) = 32 Then
                ud_sf_srch_card_type(4) = 0
            Else
                ud_sf_srch_card_type(4) = Asc(Mid(ud_sf_search4, 1, 1))
                ud_sf_srch_item_nr(4) = Asc(Mid(ud_sf_search4, 2, 1))
                ud_sf_srch_condition(4) = Asc(Mid(ud_sf_search4, 3, 1))
                ud_sf_srch_relation(4) = Asc(Mid(ud_sf_search4, 4, 1))
                ud_sf_srch_string(4) = Mid(ud_sf_search4, 5, 29)
            End If

            If Asc(Mid(ud_sf_search5, 1, 1)) = 32 Then
                ud_sf_srch_card_type(5) = 0
            Else
                ud_sf_srch_card_type(5) = Asc(Mid(ud_sf_search5, 1, 1))
                ud_sf_srch_item_nr(5) = Asc(Mid(ud_sf_search5, 2, 1))
                ud_sf_srch_condition(5) = Asc(Mid(ud_sf_search5, 3, 1))
                ud_sf_srch_relation(5) = Asc(Mid(ud_sf_search5, 4, 1))
                ud_sf_srch_string(5) = Mid(ud_sf_search5, 5, 29)
            End If
        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the control. The change flag is set only when the value really
    ''' differs from the stored one.
    ''' </summary>
    Private Sub num_static_set_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_static_set.Leave
        Try
            If num_static_set.Value = ud_static_set Then Exit Sub
            ud_static_set = num_static_set.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_max_comps_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same compare-then-store pattern for slot 1. Each of the five places controls
    ''' updates only its own ud_format_places field.
    ''' </summary>
    Private Sub num_format_places1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_format_places1.Leave
        Try
            If num_format_places1.Value = ud_format_places1 Then Exit Sub
            ud_format_places1 = num_format_places1.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_format_places1_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_format_places2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_format_places2.Leave
        Try
            If num_format_places2.Value = ud_format_places2 Then Exit Sub
            ud_format_places2 = num_format_places2.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_format_places2_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_format_places3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_format_places3.Leave
        Try
            If num_format_places3.Value = ud_format_places3 Then Exit Sub
            ud_format_places3 = num_format_places3.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_format_places3_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_format_places4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_format_places4.Leave
        Try
            If num_format_places4.Value = ud_format_places4 Then Exit Sub
            ud_format_places4 = num_format_places4.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_format_places4_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' ud_format_places5 is also set from nf_size when the slot-5 item changes. A later Leave with
    ''' a different control value replaces that size.
    ''' </summary>
    Private Sub num_format_places5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_format_places5.Leave
        Try
            If num_format_places5.Value = ud_format_places5 Then Exit Sub
            ud_format_places5 = num_format_places5.Value
            something_changed = True
        Catch ex As Exception
            MsgBox("num_format_places5_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
