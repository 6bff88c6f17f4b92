' Fills Form4x's controls from two sources: a fixed-layout record in temp_selfil_line, read one
' character at a time by position, and settings and name tables held on Form2 and Form1.
' Populate_selfil_srch_info first calls Populate_lb_selfil_srch_criteria to unpack five search
' slots into the selfil_srch_* arrays, then formats those arrays into lines of ListBox2. The
' card-type and item-number combo routines take which_one as 1, 2 or 3 and use Form2's vertical,
' horizontal or statistics settings for that slot. An item-number list is built from whatever card
' type is currently selected in the matching card-type combo, so that combo must be filled and
' selected first. Each routine catches any exception and shows it in a message box instead of
' passing it on.
Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

    Public Sub Populate_gb_cn()

        Try

            ' Asc turns the single character at position 123 into its code. A code of zero selects
            ' the "all" radio button, and any other code selects "select".
            selfil_card_nr(0) = Asc(Mid(temp_selfil_line, 123, 1))

            If selfil_card_nr(0) = 0 Then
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

            ' The character at position 43 holds the access key code. Codes 0 to 8 get their own
            ' label, and any other code gets the catch-all text. For example, a character with
            ' code 5 shows "5 Map/Block/Lot #".
            selfil_access_key = Asc(Mid(temp_selfil_line, 43, 1))

            Select Case selfil_access_key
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

        Dim temp_relation As Byte
        Dim temp_string As String
        Try

            ' This runs first so that the selfil_srch_* arrays match the current record before
            ' they are formatted below.
            Populate_lb_selfil_srch_criteria()

            ListBox2.BeginUpdate()
            ' The list is emptied before it is refilled so that lines from an earlier record do
            ' not remain.
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()

            ListBox2.BeginUpdate()

            For i As Int32 = 0 To 4

                temp_string = Nothing

                ' A card type of zero marks the end of the used slots. Later slots are not shown,
                ' even if they hold data.
                If selfil_srch_card_type(i) = 0 Then Exit For

                ' Card type and item number are 1-based in the record and become 0-based indexes
                ' into Form1's name tables. For example, card type 2 and item 7 give "2 <card 2
                ' name>  007 <item 7 name>  ".
                temp_string = Format(selfil_srch_card_type(i), "0") & " " & Form1.nc_card_name(selfil_srch_card_type(i) - 1) & _
                              "  " & Format(selfil_srch_item_nr(i), "000") & " " & _
                              Form1.nf_name(selfil_srch_card_type(i) - 1, selfil_srch_item_nr(i) - 1) & "  "

                ' Condition codes 1 to 6 map to comparison operators. Each is padded to three
                ' characters so the columns line up, and any other code adds three spaces.
                Select Case selfil_srch_condition(i)
                    Case 1 : temp_string = temp_string & "=  "
                    Case 2 : temp_string = temp_string & "<> "
                    Case 3 : temp_string = temp_string & ">  "
                    Case 4 : temp_string = temp_string & "<  "
                    Case 5 : temp_string = temp_string & ">= "
                    Case 6 : temp_string = temp_string & "<= "
                    Case Else : temp_string = temp_string & "   "
                End Select


                temp_string = temp_string & Form1.rtn.WipeOut(selfil_srch_string(i)) & " "

                ' Only the low three bits of the relation byte are used. For example, a byte of 9
                ' masks to 1 and appends "And". Masked values 3 to 7 append nothing.
                temp_relation = selfil_srch_relation(i) And 7

                Select Case temp_relation
                    Case 0 : temp_string = temp_string & "End"
                    Case 1 : temp_string = temp_string & "And"
                    Case 2 : temp_string = temp_string & "Or "
                End Select


                ListBox2.Items.Add(temp_string)

            Next

            ListBox2.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
        End Try


    End Sub

    Public Sub Populate_lb_selfil_srch_criteria()

        Try

            ' Each of the five slots is 33 characters wide and starts at position 136. A slot
            ' holds one byte each for card type, item number, condition and relation, followed by
            ' a 29-character search string. Slot 0 covers positions 136 to 168, and slot 1 starts
            ' at 169.
            For i As Object = 0 To 4

                ' If the record is too short, Mid returns an empty string, Asc throws on it, and
                ' the loop ends in the catch handler.
                selfil_srch_card_type(i) = Asc(Mid(temp_selfil_line, (i * 33) + 136, 1))
                selfil_srch_item_nr(i) = Asc(Mid(temp_selfil_line, (i * 33) + 137, 1))
                selfil_srch_condition(i) = Asc(Mid(temp_selfil_line, (i * 33) + 138, 1))
                selfil_srch_relation(i) = Asc(Mid(temp_selfil_line, (i * 33) + 139, 1))
                ' The search string is kept at its full stored width, including any padding.
                selfil_srch_string(i) = Mid(temp_selfil_line, (i * 33) + 140, 29)

            Next

        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Populate_cbo_srch_card_type(ByVal which_one As Object)

        Try


            If which_one = 1 Then

                cbo_srch_card_type1.BeginUpdate()

                ' The nine entries are fixed as "1 " to "9 " followed by Form1's card names. The
                ' leading digit is what Populate_cbo_srch_item_nr reads back as the card type.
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

                ' A stored card type from 1 to 9 selects the matching entry (type 3 selects index
                ' 2). Any value outside that range falls back to the first entry.
                If (Form2.ud_vertical_card_type > 0 And Form2.ud_vertical_card_type < 10) Then
                    cbo_srch_card_type1.SelectedIndex = Form2.ud_vertical_card_type - 1
                Else
                    cbo_srch_card_type1.SelectedIndex = 0
                End If
            End If

            If which_one = 2 Then

                cbo_srch_card_type2.BeginUpdate()

                cbo_srch_card_type2.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type2.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type2.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type2.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type2.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type2.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type2.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type2.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type2.Items.Add("9 " & Form1.nc_card_name(8))

                cbo_srch_card_type2.EndUpdate()

                ' This uses the same 1 to 9 range check as slot 1, but with Form2's horizontal
                ' card type.
                If (Form2.ud_horizontal_card_type > 0 And Form2.ud_horizontal_card_type < 10) Then
                    cbo_srch_card_type2.SelectedIndex = Form2.ud_horizontal_card_type - 1
                Else
                    cbo_srch_card_type2.SelectedIndex = 0
                End If
            End If


            If which_one = 3 Then

                cbo_srch_card_type3.BeginUpdate()

                cbo_srch_card_type3.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type3.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type3.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type3.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type3.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type3.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type3.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type3.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type3.Items.Add("9 " & Form1.nc_card_name(8))

                cbo_srch_card_type3.EndUpdate()

                ' This uses the same 1 to 9 range check, but with Form2's statistics card type.
                If (Form2.ud_statistics_card_type > 0 And Form2.ud_statistics_card_type < 10) Then
                    cbo_srch_card_type3.SelectedIndex = Form2.ud_statistics_card_type - 1
                Else
                    cbo_srch_card_type3.SelectedIndex = 0
                End If
            End If


        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try

    End Sub

    Public Sub Populate_cbo_srch_item_nr(ByVal which_one As Object)

        Dim product As Int32
        Dim i As Int32

        Try


            If which_one = 1 Then

                cbo_srch_item_nr1.Visible = True

                cbo_srch_item_nr1.BeginUpdate()
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()

                ' The first character of the selected card-type text is the card type digit put
                ' there by Populate_cbo_srch_card_type.
                If Mid(cbo_srch_card_type1.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr1.BeginUpdate()

                    ' The digit string converts implicitly to a number, and subtracting 1 gives a
                    ' 0-based card index. nc_max_card_factors supplies the item count for that
                    ' card. For example, card "4" with a count of 12 lists items "1 …" to "12 …",
                    ' and the "##0" format leaves out leading zeros.
                    product = Form1.nc_max_card_factors(Mid(cbo_srch_card_type1.SelectedItem, 1, 1) - 1)

                    For i = 1 To product

                        cbo_srch_item_nr1.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Mid(cbo_srch_card_type1.SelectedItem, 1, 1) - 1, i - 1))

                    Next

                    cbo_srch_item_nr1.EndUpdate()

                    ' The stored item number is 1-based. A stored 0 gives index -1, which leaves
                    ' nothing selected. A number above the item count throws and ends in the catch
                    ' handler.
                    cbo_srch_item_nr1.SelectedIndex = Form2.ud_vertical_item_nr - 1

                End If

            End If

            If which_one = 2 Then

                cbo_srch_item_nr2.Visible = True

                cbo_srch_item_nr2.BeginUpdate()
                cbo_srch_item_nr2.Items.Clear()
                cbo_srch_item_nr2.EndUpdate()

                If Mid(cbo_srch_card_type2.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr2.BeginUpdate()

                    product = Form1.nc_max_card_factors(Mid(cbo_srch_card_type2.SelectedItem, 1, 1) - 1)

                    For i = 1 To product

                        cbo_srch_item_nr2.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Mid(cbo_srch_card_type2.SelectedItem, 1, 1) - 1, i - 1))

                    Next

                    cbo_srch_item_nr2.EndUpdate()

                    ' This follows the same 1-based selection rule, using Form2's horizontal item
                    ' number.
                    cbo_srch_item_nr2.SelectedIndex = Form2.ud_horizontal_item_nr - 1

                End If

            End If

            If which_one = 3 Then

                cbo_srch_item_nr3.Visible = True

                cbo_srch_item_nr3.BeginUpdate()
                cbo_srch_item_nr3.Items.Clear()
                cbo_srch_item_nr3.EndUpdate()

                If Mid(cbo_srch_card_type3.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr3.BeginUpdate()

                    product = Form1.nc_max_card_factors(Mid(cbo_srch_card_type3.SelectedItem, 1, 1) - 1)

                    For i = 1 To product

                        cbo_srch_item_nr3.Items.Add(Format(i, "##0") & " " & Form1.nf_name(Mid(cbo_srch_card_type3.SelectedItem, 1, 1) - 1, i - 1))

                    Next

                    cbo_srch_item_nr3.EndUpdate()

                    ' This follows the same 1-based selection rule, using Form2's statistics item
                    ' number.
                    cbo_srch_item_nr3.SelectedIndex = Form2.ud_statistics_item_nr - 1

                End If

            End If


        Catch ex As Exception
            MsgBox("Populate_cbo_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try

    End Sub


    Public Sub Populate_Rest_Of_Form()

        Try

            ' Seven vertical and six horizontal break values are copied from Form2 into their text
            ' boxes in order.
            txt_vertical_break1.Text = Form2.ud_vertical_break(0)
            txt_vertical_break2.Text = Form2.ud_vertical_break(1)
            txt_vertical_break3.Text = Form2.ud_vertical_break(2)
            txt_vertical_break4.Text = Form2.ud_vertical_break(3)
            txt_vertical_break5.Text = Form2.ud_vertical_break(4)
            txt_vertical_break6.Text = Form2.ud_vertical_break(5)
            txt_vertical_break7.Text = Form2.ud_vertical_break(6)

            txt_horizontal_break1.Text = Form2.ud_horizontal_break(0)
            txt_horizontal_break2.Text = Form2.ud_horizontal_break(1)
            txt_horizontal_break3.Text = Form2.ud_horizontal_break(2)
            txt_horizontal_break4.Text = Form2.ud_horizontal_break(3)
            txt_horizontal_break5.Text = Form2.ud_horizontal_break(4)
            txt_horizontal_break6.Text = Form2.ud_horizontal_break(5)

            ' Each frequency box is checked only when its slot holds its own position digit: slot
            ' 0 must hold "1", and slot 6 must hold "7". Any other content clears the box.
            If Form2.ud_frequency(0) = "1" Then cb_frequency1.Checked = True Else cb_frequency1.Checked = False
            If Form2.ud_frequency(1) = "2" Then cb_frequency2.Checked = True Else cb_frequency2.Checked = False
            If Form2.ud_frequency(2) = "3" Then cb_frequency3.Checked = True Else cb_frequency3.Checked = False
            If Form2.ud_frequency(3) = "4" Then cb_frequency4.Checked = True Else cb_frequency4.Checked = False
            If Form2.ud_frequency(4) = "5" Then cb_frequency5.Checked = True Else cb_frequency5.Checked = False
            If Form2.ud_frequency(5) = "6" Then cb_frequency6.Checked = True Else cb_frequency6.Checked = False
            If Form2.ud_frequency(6) = "7" Then cb_frequency7.Checked = True Else cb_frequency7.Checked = False

        Catch ex As Exception
            MsgBox("Populate_Rest_Of_Form rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
