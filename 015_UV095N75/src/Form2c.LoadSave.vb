Partial Public Class Form2c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the editor from Form1.selfil_line(Form1.sl): access key (43-44), low and high values
    ''' (45 and 75), card types (105-109), set numbers (110-122), card numbers (123-135), five
    ''' 33-byte search lines (136-300), number of finds (301-302) and read/write flag (303).
    ''' </summary>
    Private Sub Form2c_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i, k As Integer
        Try
            ' Working copy of the selected record: the search-line handlers splice edits into it,
            ' and Save keeps its positions 1-42 and 304-305 while rebuilding the rest from the
            ' controls.
            temp_selfil_line = Form1.selfil_line(Form1.sl)
            empty_srch_line = StrDup(33, Chr(0))
            cbo_selfil_access_key.Items.Clear()
            ' The stored key is the item index plus one, so this order decides which text goes
            ' with keys 1 to 8.
            cbo_selfil_access_key.Items.AddRange(New Object() {"1 P.P.N.", "2 Parcel ID", "3 Owners Name 1", "4 Routing No", "5 Map/Block/Lot #", "6 Sort Property Loc", "7 Side/Card No", "8 GIS Plan Code"})
            ' The low byte comes first, so bytes 3 and 0 give 3, which selects "3 Owners Name 1".
            ' Any value outside 1-8 leaves nothing selected.
            k = Asc(Mid(temp_selfil_line, 43, 1)) + Asc(Mid(temp_selfil_line, 44, 1)) * 256
            If k >= 1 And k <= 8 Then cbo_selfil_access_key.SelectedIndex = k - 1
            ' Chr(0) is appended before InStr so that a field with no null still yields all 30
            ' characters. Without it InStr returns 0, and Left rejects the length of -1.
            txt_selfil_low_value.Text = Strings.Left(Mid(temp_selfil_line, 45, 30), InStr(Mid(temp_selfil_line, 45, 30) & Chr(0), Chr(0)) - 1)
            ' A first byte of Chr(255) means no high value. This matches the 30 Chr(255) that Save
            ' writes for an empty box.
            If Mid(temp_selfil_line, 75, 1) = Chr(255) Then
                txt_selfil_high_value.Text = ""
            Else
                txt_selfil_high_value.Text = Strings.Left(Mid(temp_selfil_line, 75, 30), InStr(Mid(temp_selfil_line, 75, 30) & Chr(0), Chr(0)) - 1)
            End If
            ' This uses the same low/high byte pair as the key: bytes 16 and 1 give 16 + 256 =
            ' 272.
            txt_selfil_nr_of_finds.Text = Asc(Mid(temp_selfil_line, 301, 1)) + Asc(Mid(temp_selfil_line, 302, 1)) * 256
            rb_rw_read_write.Checked = (Asc(Mid(temp_selfil_line, 303, 1)) = 1)
            rb_rw_read_only.Checked = Not rb_rw_read_write.Checked

            For i = 0 To 4
                k = Asc(Mid(temp_selfil_line, 105 + i, 1))
                ' Each card-type byte from 1 to 9 ticks the cb_ct box with that number. Zero and
                ' values above 9 are skipped.
                If k >= 1 And k <= 9 Then CheckBoxes("cb_ct")(k - 1).Checked = True
            Next
            ' A zero first byte means "All". Checked_Numbers writes that zero both for "All" and
            ' for "Select" with nothing ticked.
            rb_sn_all.Checked = (Asc(Mid(temp_selfil_line, 110, 1)) = 0)
            rb_sn_select.Checked = Not rb_sn_all.Checked
            rb_cn_all.Checked = (Asc(Mid(temp_selfil_line, 123, 1)) = 0)
            rb_cn_select.Checked = Not rb_cn_all.Checked
            ' Each byte from 1 to 9 ticks its box, so neither the order of the bytes nor any zeros
            ' among them matter.
            For i = 0 To 12
                k = Asc(Mid(temp_selfil_line, 110 + i, 1))
                If k >= 1 And k <= 9 Then CheckBoxes("cb_sn")(k - 1).Checked = True
                k = Asc(Mid(temp_selfil_line, 123 + i, 1))
                If k >= 1 And k <= 9 Then CheckBoxes("cb_cn")(k - 1).Checked = True
            Next

            ' Search line i starts at 136 + i*33 and holds the card type, item number, condition,
            ' relation and 29 text characters. For i = 2 these are at 202-205 and 206-234.
            For i = 0 To 4
                Dim card_type As ComboBox = Combo("cbo_srch_card_type", i)
                card_type.Items.Clear()
                ' Putting "0" at index 0 makes each card code equal to its list index. The stored
                ' code can then be used as SelectedIndex, and Save writes SelectedIndex back.
                card_type.Items.Add("0")
                For k = 1 To 9
                    card_type.Items.Add(k & " " & Form1.nc_card_name(k - 1))
                Next
                Combo("cbo_srch_condition", i).Items.Clear()
                Combo("cbo_srch_condition", i).Items.AddRange(New Object() {"=", "<>", ">", "<", ">=", "<="})
                If Combo("cbo_srch_line", i).Items.Count = 0 Then Combo("cbo_srch_line", i).Items.AddRange(New Object() {"End", "And", "Or"})
                ' The Leave handlers compare the box text with the part of this padded text before
                ' its first Chr(0).
                Form1.selfil_srch_string(i) = Mid(temp_selfil_line, i * 33 + 140, 29)
                Form1.selfil_srch_relation(i) = Asc(Mid(temp_selfil_line, i * 33 + 139, 1))
                k = Asc(Mid(temp_selfil_line, i * 33 + 136, 1))
                If k > 9 Then k = 0
                ' Setting the index can raise the card-type handler, which marks a change and
                ' fills the item list again.
                card_type.SelectedIndex = k
                Populate_cbo_srch_item_nr(i)
                k = Asc(Mid(temp_selfil_line, i * 33 + 137, 1))
                ' The stored item number is 1-based. A value of 0, or one beyond the card's item
                ' count, leaves the item unselected.
                If k >= 1 And k <= Combo("cbo_srch_item_nr", i).Items.Count Then Combo("cbo_srch_item_nr", i).SelectedIndex = k - 1
                Populate_lb_srch_relation(i + 1)
                Populate_lb_srch_condition(i + 1)
                CType(Controls.Find("txt_srch_string" & (i + 1), True)(0), TextBox).Text = Strings.Left(Form1.selfil_srch_string(i), InStr(Form1.selfil_srch_string(i) & Chr(0), Chr(0)) - 1)
            Next
            ' Filling the controls raises handlers that set this flag, so it is cleared last and
            ' the form opens unchanged.
            something_changed = False
        Catch ex As Exception
            MsgBox("Form2c_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Function Combo(ByVal name As String, ByVal i As Integer) As ComboBox
        ' Control names run from 1 to 5 while i runs from 0 to 4. If no control matches, Find
        ' returns an empty array and (0) throws.
        Return CType(Controls.Find(name & (i + 1), True)(0), ComboBox)
    End Function

    Private Function CheckBoxes(ByVal name As String) As CheckBox()
        Dim boxes(8) As CheckBox
        For n As Integer = 1 To 9
            boxes(n - 1) = CType(Controls.Find(name & n, True)(0), CheckBox)
        Next
        Return boxes
    End Function

    ''' <summary>
    ''' Lists the factor names of the card type chosen on search line i (0-4).
    ''' </summary>
    Private Sub Populate_cbo_srch_item_nr(ByVal i As Integer)
        Dim item_nr As ComboBox = Combo("cbo_srch_item_nr", i)
        ' The index of the card combo is the card code, so code 0 or no selection (-1) leaves the
        ' item list empty.
        Dim card As Integer = Combo("cbo_srch_card_type", i).SelectedIndex
        item_nr.Items.Clear()
        If card < 1 Then Exit Sub
        For loopcntr As Integer = 1 To Form1.nc_max_card_factors(card - 1)
            ' Item n of card c is read from row c-1, column n-1. Item 7 shows as "7 " & its name,
            ' and Save gets 7 back with Val.
            item_nr.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(card - 1, loopcntr - 1))
        Next
    End Sub

    Private Sub cbo_srch_card_type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbo_srch_card_type1.SelectedIndexChanged, cbo_srch_card_type2.SelectedIndexChanged, cbo_srch_card_type3.SelectedIndexChanged, cbo_srch_card_type4.SelectedIndexChanged, cbo_srch_card_type5.SelectedIndexChanged
        something_changed = True
        Populate_cbo_srch_item_nr(Val(Strings.Right(CType(sender, Control).Name, 1)) - 1)
    End Sub

    ''' <summary>
    ''' Builds the 305-byte line from the controls (name and date, 1-42, and the security bytes,
    ''' 304-305, kept), stores it in Form1.selfil_line(sl) and rewrites the selfil file.
    ''' </summary>
    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        Dim i, k As Integer
        Dim line As String
        Try
            ' Blank text passes here and Val later reads it as 0. Any other non-numeric text stops
            ' the save.
            If Not IsNumeric(txt_selfil_nr_of_finds.Text & "") And txt_selfil_nr_of_finds.Text <> "" Then
                MsgBox("Number of finds must be 0-32767")
                Exit Sub
            End If
            line = Mid(temp_selfil_line, 1, 42)
            ' With no selection the key is 0. Key 5 is written as Chr(5) & Chr(0).
            k = cbo_selfil_access_key.SelectedIndex + 1
            line &= Chr(k Mod 256) & Chr(k \ 256)
            ' Each field must fill exactly its width so that later bytes land where Form2c_Load
            ' reads them.
            line &= Form1.rtn.Pad_With_Nulls(txt_selfil_low_value.Text, 30)
            If txt_selfil_high_value.Text = "" Then
                line &= StrDup(30, Chr(255))
            Else
                line &= Form1.rtn.Pad_With_Nulls(txt_selfil_high_value.Text, 30)
            End If
            set_ct()
            For i = 0 To 4
                line &= Chr(Form1.selfil_card_type(i))
            Next
            line &= Checked_Numbers("cb_sn", rb_sn_all.Checked) & Checked_Numbers("cb_cn", rb_cn_all.Checked)
            For i = 0 To 4
                ' Appending "" turns no selection into "", which Val reads as 0. An item "12 Name"
                ' gives 12.
                Dim item_text As String = Combo("cbo_srch_item_nr", i).SelectedItem & ""
                ' The End/And/Or index goes in the low bits, and relation list index 1 adds the OR
                ' bit. For example, "Or" (2) with OR set gives 10.
                Dim relation As Integer = Math.Max(Combo("cbo_srch_line", i).SelectedIndex, 0)
                If CType(Controls.Find("lb_srch_relation" & (i + 1), True)(0), ListBox).SelectedIndex = 1 Then relation = relation Or 8
                ' Each line writes 33 bytes, the stride that Load reads: card type, item number,
                ' condition, relation and 29 text characters. The condition is the list index + 1,
                ' or 0 with nothing selected.
                line &= Chr(Math.Max(Combo("cbo_srch_card_type", i).SelectedIndex, 0)) _
                    & Chr(Val(item_text)) _
                    & Chr(Combo("cbo_srch_condition", i).SelectedIndex + 1) _
                    & Chr(relation) _
                    & Form1.rtn.Pad_With_Nulls(CType(Controls.Find("txt_srch_string" & (i + 1), True)(0), TextBox).Text, 29)
            Next
            ' Val of blank text is 0. A count of 300 is written as Chr(44) & Chr(1).
            k = Val(txt_selfil_nr_of_finds.Text)
            line &= Chr(k Mod 256) & Chr(k \ 256)
            ' Byte 303 is 1 or 0, and bytes 304-305 come unchanged from the working copy,
            ' completing the 305 characters.
            line &= Chr(IIf(rb_rw_read_write.Checked, 1, 0)) & Mid(temp_selfil_line, 304, 2)
            temp_selfil_line = line
            Form1.selfil_line(Form1.sl) = line
            Form1.Unload_Table()
            something_changed = False
            Button_Quit_Click(sender, e)
        Catch ex As Exception
            MsgBox("Button_Save_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Up to 13 ticked numbers packed in ascending order, zero-filled; all zero for "All".
    ''' </summary>
    Private Function Checked_Numbers(ByVal name As String, ByVal all As Boolean) As String
        Dim result As String = ""
        ' With "All" the loop is skipped. With no ticks the result is empty too, so both cases
        ' give 13 zeros.
        If Not all Then
            Dim boxes() As CheckBox = CheckBoxes(name)
            For n As Integer = 1 To 9
                ' Boxes are scanned from 1 to 9, so ticks on 2 and 5 give Chr(2) & Chr(5) followed
                ' by 11 zeros.
                If boxes(n - 1).Checked Then result &= Chr(n)
            Next
        End If
        Return Strings.Left(result & StrDup(13, Chr(0)), 13)
    End Function

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Form1.Visible = True
        Form1.SetDesktopLocation(0, 0)
        Me.Close()
    End Sub

End Class
