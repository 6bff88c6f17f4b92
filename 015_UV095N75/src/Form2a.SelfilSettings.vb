Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    ' Handlers of the older list-box editor (reached only through Form1's hidden Mod2a button).
    ' Each change is spliced into temp_selfil_line at the field's place in the 305-byte line.

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Form1.Visible = True
        Form1.SetDesktopLocation(0, 0)
        Me.Close()
    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        ' Comparing a String with Nothing treats Nothing as an empty string, so both an empty line
        ' and an unset line skip the copy. Unsaved edits are then simply dropped.
        If something_changed And temp_selfil_line <> Nothing Then
            Form1.selfil_line(Form1.sl) = temp_selfil_line
            Form1.Unload_Table()
            something_changed = False
        End If
        ' Save always ends by quitting, whether or not anything was stored.
        Button_Quit_Click(sender, e)
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
    End Sub

    Private Sub cb_ct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cb_ct1.CheckedChanged, cb_ct2.CheckedChanged, cb_ct3.CheckedChanged, cb_ct4.CheckedChanged, cb_ct5.CheckedChanged, cb_ct6.CheckedChanged, cb_ct7.CheckedChanged, cb_ct8.CheckedChanged, cb_ct9.CheckedChanged
        Dim box As CheckBox = CType(sender, CheckBox)
        ' Card type 1 is forced back on. Setting Checked raises this handler again with Checked
        ' True, so the message shows only once.
        If box Is cb_ct1 And Not box.Checked Then
            MsgBox("Card type 1 must always be checked")
            box.Checked = True
            Exit Sub
        End If
        ' The count is taken after the new tick, so a length of 6 means one box too many.
        ' Unchecking it re-enters this handler, which then only sets the flag.
        If box.Checked And Checked_Values(cb_ct1, cb_ct2, cb_ct3, cb_ct4, cb_ct5, cb_ct6, cb_ct7, cb_ct8, cb_ct9).Length > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            box.Checked = False
            Exit Sub
        End If
        ' The line is not touched here. gb_ct_Leave writes it once focus leaves the group.
        something_changed_in_gb_ct = True
    End Sub

    Private Sub cb_sn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cb_sn1.CheckedChanged, cb_sn2.CheckedChanged, cb_sn3.CheckedChanged, cb_sn4.CheckedChanged, cb_sn5.CheckedChanged, cb_sn6.CheckedChanged, cb_sn7.CheckedChanged, cb_sn8.CheckedChanged, cb_sn9.CheckedChanged, rb_sn_all.CheckedChanged, rb_sn_select.CheckedChanged
        ' Both the number boxes and the all/select radio buttons feed this flag, because either
        ' one changes the value that gb_sn_Leave writes.
        something_changed_in_gb_sn = True
    End Sub

    Private Sub cb_cn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cb_cn1.CheckedChanged, cb_cn2.CheckedChanged, cb_cn3.CheckedChanged, cb_cn4.CheckedChanged, cb_cn5.CheckedChanged, cb_cn6.CheckedChanged, cb_cn7.CheckedChanged, cb_cn8.CheckedChanged, cb_cn9.CheckedChanged, rb_cn_all.CheckedChanged, rb_cn_select.CheckedChanged
        something_changed_in_gb_cn = True
    End Sub

    ''' <summary>The ticked numbers 1-9 in ascending order, one character each.</summary>
    Private Function Checked_Values(ByVal ParamArray boxes() As CheckBox) As String
        Checked_Values = ""
        For n As Integer = 0 To boxes.Length - 1
            ' Index n gives character code n + 1, so the string holds codes 1 to 9 rather than
            ' digit characters. For example, ticking the first and third boxes gives Chr(1) &
            ' Chr(3).
            If boxes(n).Checked Then Checked_Values &= Chr(n + 1)
        Next
    End Function

    ''' <summary>
    ''' Entering any of the three groups clears all three flags. Each Leave then writes only changes
    ''' made during this visit.
    ''' </summary>
    Private Sub gb_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_ct.Enter, gb_sn.Enter, gb_cn.Enter
        something_changed_in_gb_ct = False
        something_changed_in_gb_sn = False
        something_changed_in_gb_cn = False
    End Sub

    Private Sub gb_ct_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_ct.Leave
        If Not something_changed_in_gb_ct Then Exit Sub
        something_changed = True
        ' The 5-byte field at 105 gets the ticked types padded with Chr(0). For example, types 1,
        ' 3 and 7 become codes 1, 3, 7, 0, 0. Because of the five-tick cap, Left never cuts
        ' anything off.
        Mid(temp_selfil_line, 105, 5) = Strings.Left(Checked_Values(cb_ct1, cb_ct2, cb_ct3, cb_ct4, cb_ct5, cb_ct6, cb_ct7, cb_ct8, cb_ct9) & StrDup(5, Chr(0)), 5)
    End Sub

    Private Sub gb_sn_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_sn.Leave
        If Not something_changed_in_gb_sn Then Exit Sub
        something_changed = True
        ' When "all" is chosen the 13-byte field at 110 becomes all Chr(0). Otherwise it holds the
        ' ticked codes followed by null padding.
        Mid(temp_selfil_line, 110, 13) = Strings.Left(IIf(rb_sn_all.Checked, "", Checked_Values(cb_sn1, cb_sn2, cb_sn3, cb_sn4, cb_sn5, cb_sn6, cb_sn7, cb_sn8, cb_sn9)) & StrDup(13, Chr(0)), 13)
    End Sub

    Private Sub gb_cn_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_cn.Leave
        If Not something_changed_in_gb_cn Then Exit Sub
        something_changed = True
        ' The same layout as the sn field, in the 13 bytes starting at 123.
        Mid(temp_selfil_line, 123, 13) = Strings.Left(IIf(rb_cn_all.Checked, "", Checked_Values(cb_cn1, cb_cn2, cb_cn3, cb_cn4, cb_cn5, cb_cn6, cb_cn7, cb_cn8, cb_cn9)) & StrDup(13, Chr(0)), 13)
    End Sub

    Private Sub lb_selfil_access_key_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_selfil_access_key.SelectedIndexChanged
        ' Or evaluates both sides, which is harmless here. A cleared selection (-1) or a missing
        ' line writes nothing.
        If lb_selfil_access_key.SelectedIndex < 0 Or temp_selfil_line = Nothing Then Exit Sub
        something_changed = True
        ' The stored code is one more than the list index, followed by a zero byte. For example,
        ' index 0 is written as Chr(1) & Chr(0).
        Mid(temp_selfil_line, 43, 2) = Chr(lb_selfil_access_key.SelectedIndex + 1) & Chr(0)
    End Sub

    Private Sub lb_selfil_access_key_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_selfil_access_key.Leave, lb_selfil_access_key.LostFocus
        lb_selfil_access_key.BackColor = Color.White
    End Sub

    Private Sub list_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles lb_selfil_access_key.MouseHover, lb_srch_card_type1.MouseHover, lb_srch_card_type2.MouseHover, lb_srch_card_type3.MouseHover
        ' Scrolls the list so the selected item is shown at the top.
        Dim list As ListBox = CType(sender, ListBox)
        If list.SelectedIndex >= 0 Then list.TopIndex = list.SelectedIndex
    End Sub

    Private Sub lb_srch_card_type1_2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles lb_srch_card_type1.SelectedValueChanged, lb_srch_card_type2.SelectedValueChanged
        Dim list As ListBox = CType(sender, ListBox)
        Dim n As Integer = IIf(list Is lb_srch_card_type1, 1, 2)
        If list.SelectedItem Is Nothing Or temp_selfil_line = Nothing Then Exit Sub
        If Not validate_lb_srch_card_type(Mid(list.SelectedItem.ToString, 1, 1)) Then
            ' A rejected choice restores the index last read into Form1.selfil_srch_card_type and
            ' leaves the line unchanged.
            list.SetSelected(Form1.selfil_srch_card_type(n - 1), True)
            Exit Sub
        End If
        something_changed = True
        ' The leading digit of the item text is stored as a character code. For example, "3 …" is
        ' written as Chr(3).
        Mid(temp_selfil_line, (n - 1) * 33 + 136, 1) = Chr(Val(Mid(list.SelectedItem.ToString, 1, 1)))
        ' The same line number is passed on after the byte is stored.
        Populate_lb_srch_item_nr(n)
    End Sub

    Private Sub rb_rw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles rb_rw_read_only.CheckedChanged, rb_rw_read_write.CheckedChanged, rb_rw_read_only.Leave, rb_rw_read_write.Leave
        If temp_selfil_line = Nothing Then Exit Sub
        ' Because of this comparison, re-raising the event (also on Leave) without a real change
        ' does not set something_changed.
        If Mid(temp_selfil_line, 303, 1) <> Chr(IIf(rb_rw_read_write.Checked, 1, 0)) Then
            something_changed = True
            Mid(temp_selfil_line, 303, 1) = Chr(IIf(rb_rw_read_write.Checked, 1, 0))
        End If
    End Sub

    Private Sub txt_selfil_low_value_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_selfil_low_value.Leave
        If temp_selfil_line = Nothing Then Exit Sub
        something_changed = True
        Mid(temp_selfil_line, 45, 30) = Form1.rtn.Pad_With_Nulls(txt_selfil_low_value.Text, 30)
    End Sub

    Private Sub txt_selfil_high_value_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_selfil_high_value.Leave
        If temp_selfil_line = Nothing Then Exit Sub
        something_changed = True
        ' A blank high value is stored as 30 bytes of Chr(255) rather than nulls.
        Mid(temp_selfil_line, 75, 30) = IIf(txt_selfil_high_value.Text = "", StrDup(30, Chr(255)), Form1.rtn.Pad_With_Nulls(txt_selfil_high_value.Text, 30))
    End Sub

    Private Sub txt_selfil_nr_of_finds_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_selfil_nr_of_finds.Leave
        If temp_selfil_line = Nothing Then Exit Sub
        ' OrElse stops non-numeric text before Val runs. The message leaves the stored value as it
        ' was.
        If Not IsNumeric(txt_selfil_nr_of_finds.Text) OrElse Val(txt_selfil_nr_of_finds.Text) < 0 Or Val(txt_selfil_nr_of_finds.Text) > 32767 Then
            MsgBox("Number of finds must be 0-32767")
            Exit Sub
        End If
        something_changed = True
        ' The count is stored low byte first. For example, 300 is written as Chr(44) & Chr(1).
        Mid(temp_selfil_line, 301, 2) = Chr(CInt(txt_selfil_nr_of_finds.Text) Mod 256) & Chr(CInt(txt_selfil_nr_of_finds.Text) \ 256)
    End Sub

End Class
