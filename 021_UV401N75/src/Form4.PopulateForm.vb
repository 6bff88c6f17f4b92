' Fills the controls of Form4 from two sources. One is a fixed-layout record string,
' temp_selfil_line, whose single characters are turned into small numbers with Asc; the other is
' the settings and lookup tables held on Form1 and Form2. Populate_lb_selfil_srch_criteria slices
' up to five search criteria out of the record into the selfil_srch arrays, and
' Populate_selfil_srch_info runs it before rendering those arrays as text lines in ListBox2. The
' item-number combos are built from whatever the matching card-type combo has selected, so
' Populate_cbo_srch_card_type must run for a slot before Populate_cbo_srch_item_nr. Every routine
' catches its own exceptions and reports them in a message box instead of passing them on.
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Public Sub Populate_gb_cn()
        Try
            ' The character at position 123 is read as a code: zero checks rb_cn_all and any
            ' nonzero value checks rb_cn_select. Only the first element of selfil_card_nr is
            ' filled here. If the record is shorter than 123 characters, Mid$ yields an empty
            ' string, Asc raises, and the Catch shows the message.
            selfil_card_nr(0) = Asc(Mid$(temp_selfil_line, 123, 1))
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
            ' The access key is the code of the character at position 43. Codes 0 to 8 each get
            ' their own label, and every other code falls to Case Else, so a code of 12 shows
            ' "9-999 Static".
            selfil_access_key = Asc(Mid$(temp_selfil_line, 43, 1))
            Select Case selfil_access_key
                Case 0
                    txt_selfil_access_key.Text = "0=Unknown"
                Case 1
                    txt_selfil_access_key.Text = "1 P.P.N"
                Case 2
                    txt_selfil_access_key.Text = "2 Parcel ID"
                Case 3
                    txt_selfil_access_key.Text = "3 Owners Name 1"
                Case 4
                    txt_selfil_access_key.Text = "4 Routing No"
                Case 5
                    txt_selfil_access_key.Text = "5 Map/Block/Lot #"
                Case 6
                    txt_selfil_access_key.Text = "6 Sort Property Loc"
                Case 7
                    txt_selfil_access_key.Text = "7 Side/Card No"
                Case 8
                    txt_selfil_access_key.Text = "8 GIS Plan Code"
                Case Else
                    txt_selfil_access_key.Text = "9-999 Static"
            End Select
        Catch ex As Exception
            MsgBox("Populate_lb_selfil_access_key rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_selfil_srch_info()
        Dim temp2 As Byte
        Try
            ' The criteria arrays are refilled from the record first, so all five slots are
            ' overwritten and the list reflects the current temp_selfil_line.
            Call Populate_lb_selfil_srch_criteria()
            'Criteria listbox and upd/del lines
            Dim selfil_srch_display_line As String
            ' Clearing is done in its own BeginUpdate/EndUpdate pair, and a second pair wraps the
            ' adds, so the list is not repainted once per added line.
            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            ListBox2.BeginUpdate()
            For I As Integer = 0 To 4
                selfil_srch_display_line = Nothing
                ' Slots are used in order and a card type of 0 marks the end, so criteria after
                ' the first empty slot are not shown even if they hold data. Exit For still
                ' reaches the EndUpdate after the loop.
                If selfil_srch_card_type(I) = 0 Then Exit For
                ' Card type and item number are 1-based and index Form1's name tables with 1
                ' subtracted, so both must be at least 1 here. Example: card type 2, item 5,
                ' condition 3, relation 1 gives "2 <card name>  005 <field name>  >  <search text>
                ' And".
                selfil_srch_display_line = Format$(selfil_srch_card_type(I), "0") & " " & _
                                           Form1.nc_card_name(selfil_srch_card_type(I) - 1) & "  " & _
                                           Format$(selfil_srch_item_nr(I), "000") & " " & _
                                           Form1.nf_name(selfil_srch_card_type(I) - 1, selfil_srch_item_nr(I) - 1) & "  "
                ' Conditions 1 to 6 map to comparison symbols padded to three characters so the
                ' search text lines up; any other value leaves three blanks.
                Select Case selfil_srch_condition(I)
                    Case 1
                        selfil_srch_display_line = selfil_srch_display_line & "=  "
                    Case 2
                        selfil_srch_display_line = selfil_srch_display_line & "<> "
                    Case 3
                        selfil_srch_display_line = selfil_srch_display_line & ">  "
                    Case 4
                        selfil_srch_display_line = selfil_srch_display_line & "<  "
                    Case 5
                        selfil_srch_display_line = selfil_srch_display_line & ">= "
                    Case 6
                        selfil_srch_display_line = selfil_srch_display_line & "<= "
                    Case Else
                        selfil_srch_display_line = selfil_srch_display_line & "   "
                End Select
                selfil_srch_display_line = selfil_srch_display_line & Form1.rtn.WipeOut(selfil_srch_string(I)) & " "
                ' Only the low three bits of the relation byte choose the joining word, so a
                ' stored 9 (binary 1001) reads as 1 and shows And. Results 3 to 7 add nothing to
                ' the line.
                temp2 = selfil_srch_relation(I) And 7
                Select Case temp2
                    Case 0
                        selfil_srch_display_line = selfil_srch_display_line & "End"
                    Case 1
                        selfil_srch_display_line = selfil_srch_display_line & "And"
                    Case 2
                        selfil_srch_display_line = selfil_srch_display_line & "Or "
                End Select
                ListBox2.Items.Add(selfil_srch_display_line)
            Next I
            ListBox2.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_lb_selfil_srch_criteria()
        Try
            ' Each criterion occupies a 33-character slot starting at position 136: four
            ' one-character codes followed by 29 characters of search text (4 + 29 = 33). For I =
            ' 2 the slot begins at 136 + 66 = 202, so card type is at 202, item at 203, condition
            ' at 204, relation at 205, and the text runs from 206 to 234. The last slot ends at
            ' position 300.
            For I = 0 To 4
                selfil_srch_card_type(I) = Asc(Mid$(temp_selfil_line, 136 + (I * 33), 1))
                selfil_srch_item_nr(I) = Asc(Mid$(temp_selfil_line, 137 + (I * 33), 1))
                selfil_srch_condition(I) = Asc(Mid$(temp_selfil_line, 138 + (I * 33), 1))
                selfil_srch_relation(I) = Asc(Mid$(temp_selfil_line, 139 + (I * 33), 1))
                ' The search text is stored as the record holds it, padding included; it only goes
                ' through Form1.rtn.WipeOut when it is displayed.
                selfil_srch_string(I) = Mid$(temp_selfil_line, 140 + (I * 33), 29)
            Next I
        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' which_one picks one of three card-type combos, paired with Form2's vertical, horizontal and
    ''' statistics card-type settings. Items are appended without clearing, so each combo is
    ''' expected to be empty when this runs. Each item starts with its 1-based card type digit,
    ''' which Populate_cbo_srch_item_nr reads back.
    ''' </summary>
    Public Sub Populate_cbo_srch_card_type(ByVal which_one)
        Try
            If which_one = 1 Then
                cbo_srch_card_type1.BeginUpdate()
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
                ' A stored type of 1 to 9 selects its own entry, so 4 selects index 3, the "4 ..."
                ' item. Any value outside 1 to 9 falls back to the first entry.
                If Form2.ud_vertical_card_type > 0 And Form2.ud_vertical_card_type < 10 Then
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
                If Form2.ud_horizontal_card_type > 0 And Form2.ud_horizontal_card_type < 10 Then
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
                If Form2.ud_statistics_card_type > 0 And Form2.ud_statistics_card_type < 10 Then
                    cbo_srch_card_type3.SelectedIndex = Form2.ud_statistics_card_type - 1
                Else
                    cbo_srch_card_type3.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_cbo_srch_item_nr(ByVal which_one)
        Try
            If which_one = 1 Then
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                ' The list is emptied before refilling, so repeated calls after a card-type change
                ' do not stack entries.
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()
                ' The card type is recovered from the first character of the selected card-type
                ' entry. For example, "3 ..." gives "3", which is converted implicitly and reduced
                ' by 1 to index the tables at 2. Entries built by Populate_cbo_srch_card_type
                ' start with 1 to 9, so this test only skips when an entry beginning with 0 is
                ' selected.
                If Mid$(cbo_srch_card_type1.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr1.BeginUpdate()
                    Dim temp_max_factor As Integer = Form1.nc_max_card_factors(Mid$(cbo_srch_card_type1.SelectedItem, 1, 1) - 1)
                    ' Entries are numbered from 1 to the card's factor count taken from
                    ' nc_max_card_factors. The "##0" format gives no leading zeros, so item 7
                    ' reads "7 <name>" here while ListBox2 shows it as "007".
                    For I As Integer = 1 To temp_max_factor
                        cbo_srch_item_nr1.Items.Add(Format(I, "##0") & " " & Form1.nf_name(Mid$(cbo_srch_card_type1.SelectedItem, 1, 1) - 1, I - 1))
                    Next I
                    cbo_srch_item_nr1.EndUpdate()
                    ' The saved item number is used without a range check. A value of 0 gives
                    ' index -1, which leaves nothing selected, while values below 0 or past the
                    ' item count make the assignment raise and end in the message box, which names
                    ' which_one.
                    cbo_srch_item_nr1.SelectedIndex = Form2.ud_vertical_item_nr - 1
                End If
            End If
            If which_one = 2 Then
                cbo_srch_item_nr2.Visible = True
                cbo_srch_item_nr2.BeginUpdate()
                cbo_srch_item_nr2.Items.Clear()
                cbo_srch_item_nr2.EndUpdate()
                If Mid$(cbo_srch_card_type2.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr2.BeginUpdate()
                    Dim temp_max_factor As Integer = Form1.nc_max_card_factors(Mid$(cbo_srch_card_type2.SelectedItem, 1, 1) - 1)
                    For I As Integer = 1 To temp_max_factor
                        cbo_srch_item_nr2.Items.Add(Format(I, "##0") & " " & Form1.nf_name(Mid$(cbo_srch_card_type2.SelectedItem, 1, 1) - 1, I - 1))
                    Next I
                    cbo_srch_item_nr2.EndUpdate()
                    ' Works as slot 1, with Form2's horizontal item number choosing the selected
                    ' entry.
                    cbo_srch_item_nr2.SelectedIndex = Form2.ud_horizontal_item_nr - 1
                End If
            End If
            If which_one = 3 Then
                cbo_srch_item_nr3.Visible = True
                cbo_srch_item_nr3.BeginUpdate()
                cbo_srch_item_nr3.Items.Clear()
                cbo_srch_item_nr3.EndUpdate()
                If Mid$(cbo_srch_card_type3.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr3.BeginUpdate()
                    Dim temp_max_factor As Integer = Form1.nc_max_card_factors(Mid$(cbo_srch_card_type3.SelectedItem, 1, 1) - 1)
                    For I As Integer = 1 To temp_max_factor
                        cbo_srch_item_nr3.Items.Add(Format(I, "##0") & " " & Form1.nf_name(Mid$(cbo_srch_card_type3.SelectedItem, 1, 1) - 1, I - 1))
                    Next I
                    cbo_srch_item_nr3.EndUpdate()
                    ' Works as slot 1, with Form2's statistics item number choosing the selected
                    ' entry.
                    cbo_srch_item_nr3.SelectedIndex = Form2.ud_statistics_item_nr - 1
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_Rest_Of_Form()
        Try
            ' Seven vertical and six horizontal break values are copied straight into their text
            ' boxes, element 0 into box 1 and so on.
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
            ' Each frequency box is checked only when its array element holds its own digit:
            ' element 0 must be "1", element 2 must be "3", and so on. Any other value, a blank
            ' included, unchecks the box, so no earlier checked state survives.
            If Form2.ud_frequency(0) = "1" Then
                cb_frequency1.Checked = True
            Else
                cb_frequency1.Checked = False
            End If
            If Form2.ud_frequency(1) = "2" Then
                cb_frequency2.Checked = True
            Else
                cb_frequency2.Checked = False
            End If
            If Form2.ud_frequency(2) = "3" Then
                cb_frequency3.Checked = True
            Else
                cb_frequency3.Checked = False
            End If
            If Form2.ud_frequency(3) = "4" Then
                cb_frequency4.Checked = True
            Else
                cb_frequency4.Checked = False
            End If
            If Form2.ud_frequency(4) = "5" Then
                cb_frequency5.Checked = True
            Else
                cb_frequency5.Checked = False
            End If
            If Form2.ud_frequency(5) = "6" Then
                cb_frequency6.Checked = True
            Else
                cb_frequency6.Checked = False
            End If
            If Form2.ud_frequency(6) = "7" Then
                cb_frequency7.Checked = True
            Else
                cb_frequency7.Checked = False
            End If
        Catch ex As Exception
            MsgBox("Populate_Rest_Of_Form rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
