' Moves search and card-type settings between a fixed-layout record string, temp_selfil_line, and
' this form's controls. The two Populate routines read the condition and relation bytes of one of
' five 33-character search blocks into Form1 arrays and set the matching combo and list
' selections. The card-type checkbox handlers keep card type 1 checked and at most five boxes
' checked, and clear an unchecked type from the search combos. When focus leaves the card-type
' group after a change, set_ct packs the checked types into Form1.selfil_card_type and gb_ct_Leave
' writes them back into temp_selfil_line through a scratch file. Form-level flags such as
' something_changed_in_gb_ct and something_changed record that edits happened.
Imports System.IO
Imports UniversRtns.UniversRtnClass

Partial Public Class Form2c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the condition byte of search block which_one (1 to 5). Blocks are 33 characters apart,
    ''' and the byte sits at 1-based position (which_one - 1) * 33 + 138, so block 1 reads position
    ''' 138 and block 3 reads 204. The character code is stored in
    ''' Form1.selfil_srch_condition(which_one - 1). Codes 1 to 6 select combo index 0 to 5. Any
    ''' other code is still stored but leaves the combo unchanged, and a which_one outside 1 to 5
    ''' does nothing.
    ''' </summary>
    Public Sub Populate_lb_srch_condition(ByVal which_one)
        Try
            If which_one = 1 Then
                ' If temp_selfil_line is shorter than the position, Mid$ returns an empty string
                ' and Asc throws, which lands in the Catch below.
                Form1.selfil_srch_condition(0) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 138, 1))
                If Form1.selfil_srch_condition(0) = 1 Then
                    cbo_srch_condition1.SelectedIndex = 0
                End If
                If Form1.selfil_srch_condition(0) = 2 Then
                    cbo_srch_condition1.SelectedIndex = 1
                End If
                If Form1.selfil_srch_condition(0) = 3 Then
                    cbo_srch_condition1.SelectedIndex = 2
                End If
                If Form1.selfil_srch_condition(0) = 4 Then
                    cbo_srch_condition1.SelectedIndex = 3
                End If
                If Form1.selfil_srch_condition(0) = 5 Then
                    cbo_srch_condition1.SelectedIndex = 4
                End If
                If Form1.selfil_srch_condition(0) = 6 Then
                    cbo_srch_condition1.SelectedIndex = 5
                End If
            End If
            If which_one = 2 Then
                Form1.selfil_srch_condition(1) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 138, 1))
                If Form1.selfil_srch_condition(1) = 1 Then
                    cbo_srch_condition2.SelectedIndex = 0
                End If
                If Form1.selfil_srch_condition(1) = 2 Then
                    cbo_srch_condition2.SelectedIndex = 1
                End If
                If Form1.selfil_srch_condition(1) = 3 Then
                    cbo_srch_condition2.SelectedIndex = 2
                End If
                If Form1.selfil_srch_condition(1) = 4 Then
                    cbo_srch_condition2.SelectedIndex = 3
                End If
                If Form1.selfil_srch_condition(1) = 5 Then
                    cbo_srch_condition2.SelectedIndex = 4
                End If
                If Form1.selfil_srch_condition(1) = 6 Then
                    cbo_srch_condition2.SelectedIndex = 5
                End If
            End If

            If which_one = 3 Then
                Form1.selfil_srch_condition(2) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 138, 1))
                If Form1.selfil_srch_condition(2) = 1 Then
                    cbo_srch_condition3.SelectedIndex = 0
                End If
                If Form1.selfil_srch_condition(2) = 2 Then
                    cbo_srch_condition3.SelectedIndex = 1
                End If
                If Form1.selfil_srch_condition(2) = 3 Then
                    cbo_srch_condition3.SelectedIndex = 2
                End If
                If Form1.selfil_srch_condition(2) = 4 Then
                    cbo_srch_condition3.SelectedIndex = 3
                End If
                If Form1.selfil_srch_condition(2) = 5 Then
                    cbo_srch_condition3.SelectedIndex = 4
                End If
                If Form1.selfil_srch_condition(2) = 6 Then
                    cbo_srch_condition3.SelectedIndex = 5
                End If
            End If

            If which_one = 4 Then
                Form1.selfil_srch_condition(3) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 138, 1))
                If Form1.selfil_srch_condition(3) = 1 Then
                    cbo_srch_condition4.SelectedIndex = 0
                End If
                If Form1.selfil_srch_condition(3) = 2 Then
                    cbo_srch_condition4.SelectedIndex = 1
                End If
                If Form1.selfil_srch_condition(3) = 3 Then
                    cbo_srch_condition4.SelectedIndex = 2
                End If
                If Form1.selfil_srch_condition(3) = 4 Then
                    cbo_srch_condition4.SelectedIndex = 3
                End If
                If Form1.selfil_srch_condition(3) = 5 Then
                    cbo_srch_condition4.SelectedIndex = 4
                End If
                If Form1.selfil_srch_condition(3) = 6 Then
                    cbo_srch_condition4.SelectedIndex = 5
                End If
            End If

            If which_one = 5 Then
                Form1.selfil_srch_condition(4) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 138, 1))
                If Form1.selfil_srch_condition(4) = 1 Then
                    cbo_srch_condition5.SelectedIndex = 0
                End If
                If Form1.selfil_srch_condition(4) = 2 Then
                    cbo_srch_condition5.SelectedIndex = 1
                End If
                If Form1.selfil_srch_condition(4) = 3 Then
                    cbo_srch_condition5.SelectedIndex = 2
                End If
                If Form1.selfil_srch_condition(4) = 4 Then
                    cbo_srch_condition5.SelectedIndex = 3
                End If
                If Form1.selfil_srch_condition(4) = 5 Then
                    cbo_srch_condition5.SelectedIndex = 4
                End If
                If Form1.selfil_srch_condition(4) = 6 Then
                    cbo_srch_condition5.SelectedIndex = 5
                End If
            End If
        Catch ex As Exception
            ' The error is only shown, not rethrown, so the caller carries on with whatever was
            ' set before the failure.
            MsgBox("Populate_lb_srch_condition rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the relation byte, which directly follows the condition byte: position (which_one - 1)
    ''' * 33 + 139, so block 2 reads 172. The code is stored in Form1.selfil_srch_relation(which_one
    ''' - 1), and it is split into two independent parts.
    ''' </summary>
    Public Sub Populate_lb_srch_relation(ByVal which_one)
        Dim test_byte As Byte, first_four_bits As Byte
        Try
            If which_one = 1 Then
                Form1.selfil_srch_relation(0) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 139, 1))
                ' Bit value 8 picks the relation list item: 0 selects item 0, 8 selects item 1.
                test_byte = Form1.selfil_srch_relation(0) And 8
                ' The mask 7 keeps the low three bits. Values 0 to 2 pick line combo index 0 to 2,
                ' and values 3 to 7 leave it unchanged. Example: code 10 = 8 + 2 gives line index
                ' 2 and relation item 1.
                first_four_bits = Form1.selfil_srch_relation(0) And 7
                Select Case first_four_bits
                    Case 0
                        Me.cbo_srch_line1.SelectedIndex = 0
                    Case 1
                        Me.cbo_srch_line1.SelectedIndex = 1
                    Case 2
                        Me.cbo_srch_line1.SelectedIndex = 2
                End Select

                Select Case test_byte
                    Case 0
                        Me.lb_srch_relation1.SetSelected(0, True)
                    Case 8
                        Me.lb_srch_relation1.SetSelected(1, True)
                End Select

            End If

            If which_one = 2 Then
                Form1.selfil_srch_relation(1) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 139, 1))
                test_byte = Form1.selfil_srch_relation(1) And 8
                first_four_bits = Form1.selfil_srch_relation(1) And 7
                Select Case first_four_bits
                    Case 0
                        Me.cbo_srch_line2.SelectedIndex = 0
                    Case 1
                        Me.cbo_srch_line2.SelectedIndex = 1
                    Case 2
                        Me.cbo_srch_line2.SelectedIndex = 2
                End Select

                Select Case test_byte
                    Case 0
                        Me.lb_srch_relation2.SetSelected(0, True)
                    Case 8
                        Me.lb_srch_relation2.SetSelected(1, True)
                End Select
            End If

            If which_one = 3 Then
                Form1.selfil_srch_relation(2) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 139, 1))
                test_byte = Form1.selfil_srch_relation(2) And 8
                first_four_bits = Form1.selfil_srch_relation(2) And 7
                Select Case first_four_bits
                    Case 0
                        Me.cbo_srch_line3.SelectedIndex = 0
                    Case 1
                        Me.cbo_srch_line3.SelectedIndex = 1
                    Case 2
                        Me.cbo_srch_line3.SelectedIndex = 2
                End Select

                Select Case test_byte
                    Case 0
                        Me.lb_srch_relation3.SetSelected(0, True)
                    Case 8
                        Me.lb_srch_relation3.SetSelected(1, True)
                End Select
            End If

            If which_one = 4 Then
                Form1.selfil_srch_relation(3) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 139, 1))
                test_byte = Form1.selfil_srch_relation(3) And 8
                first_four_bits = Form1.selfil_srch_relation(3) And 7
                Select Case first_four_bits
                    Case 0
                        Me.cbo_srch_line4.SelectedIndex = 0
                    Case 1
                        Me.cbo_srch_line4.SelectedIndex = 1
                    Case 2
                        Me.cbo_srch_line4.SelectedIndex = 2
                End Select

                Select Case test_byte
                    Case 0
                        Me.lb_srch_relation4.SetSelected(0, True)
                    Case 8
                        Me.lb_srch_relation4.SetSelected(1, True)
                End Select
            End If

            If which_one = 5 Then
                Form1.selfil_srch_relation(4) = Asc(Mid$(temp_selfil_line, (which_one - 1) * 33 + 139, 1))
                test_byte = Form1.selfil_srch_relation(4) And 8
                first_four_bits = Form1.selfil_srch_relation(4) And 7
                Select Case first_four_bits
                    Case 0
                        Me.cbo_srch_line5.SelectedIndex = 0
                    Case 1
                        Me.cbo_srch_line5.SelectedIndex = 1
                    Case 2
                        Me.cbo_srch_line5.SelectedIndex = 2
                End Select

                Select Case test_byte
                    Case 0
                        Me.lb_srch_relation5.SetSelected(0, True)
                    Case 8
                        Me.lb_srch_relation5.SetSelected(1, True)
                End Select
            End If

        Catch ex As Exception
            ' As with the condition routine, a failure is reported and swallowed.
            MsgBox("Populate_lb_srch_relation rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_sn_all_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_sn_all.CheckedChanged
        ' CheckedChanged fires both when the button is checked and when it is unchecked, so any
        ' toggle marks the group as changed.
        something_changed_in_gb_sn = True
        If rb_sn_all.Checked Then
        End If
    End Sub

    Private Sub rb_cn_all_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_cn_all.CheckedChanged
        ' Set on every toggle, checked or unchecked.
        something_changed_in_gb_cn = True
    End Sub

    ''' <summary>
    ''' Clears all five slots to 0, then walks cb_ct1 to cb_ct9 in order and writes the number of
    ''' each checked box into the next free slot. Checked types therefore end up packed at the front
    ''' in ascending order, with unused slots left at 0. Example: with 1, 4 and 7 checked the slots
    ''' become 1, 4, 7, 0, 0. The handlers below keep at most five boxes checked, so bb stays within
    ''' the five slots.
    ''' </summary>
    Public Sub set_ct()
        Dim bb As Integer = 0
        Form1.selfil_card_type(0) = 0
        Form1.selfil_card_type(1) = 0
        Form1.selfil_card_type(2) = 0
        Form1.selfil_card_type(3) = 0
        Form1.selfil_card_type(4) = 0

        If cb_ct1.Checked Then
            Form1.selfil_card_type(bb) = 1
            bb += 1
        End If
        If cb_ct2.Checked Then
            Form1.selfil_card_type(bb) = 2
            bb += 1
        End If
        If cb_ct3.Checked Then
            Form1.selfil_card_type(bb) = 3
            bb += 1
        End If
        If cb_ct4.Checked Then
            Form1.selfil_card_type(bb) = 4
            bb += 1
        End If
        If cb_ct5.Checked Then
            Form1.selfil_card_type(bb) = 5
            bb += 1
        End If
        If cb_ct6.Checked Then
            Form1.selfil_card_type(bb) = 6
            bb += 1
        End If
        If cb_ct7.Checked Then
            Form1.selfil_card_type(bb) = 7
            bb += 1
        End If
        If cb_ct8.Checked Then
            Form1.selfil_card_type(bb) = 8
            bb += 1
        End If
        If cb_ct9.Checked Then
            Form1.selfil_card_type(bb) = 9
            bb += 1
        End If

    End Sub

    Private Sub cb_ct1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct1.CheckedChanged
        If cb_ct1.Checked = False Then
            ' Setting Checked back to True raises this event again, but Checked is then True, so
            ' it does not repeat.
            MsgBox("Card type 1 must always be checked")
            cb_ct1.Checked = True
        End If
    End Sub

    Private Sub gb_ct_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_ct.Enter
        ' Reset on entry, so Leave rewrites the record only when a box changed during this visit
        ' to the group.
        something_changed_in_gb_ct = False
    End Sub

    ''' <summary>
    ''' When the group changed, rebuilds temp_selfil_line with the new card types by writing it to a
    ''' scratch binary file and reading it back.
    ''' </summary>
    Private Sub gb_ct_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gb_ct.Leave
        Dim temp_file As String
        Dim sinfile As String
        If something_changed_in_gb_ct = False Then Exit Sub
        something_changed = True
        Call Me.set_ct()
        'rewrite the card type into the sel det file
        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        sinfile = Form1.MyPath & "\" & temp_file
        ' Deleting first means the binary write starts from an empty file, so no bytes from an
        ' older file remain after the new content.
        If File.Exists(sinfile) Then File.Delete(sinfile)
        ' File number 2 is fixed, so no other file may be open under that number when this runs.
        FileOpen(2, sinfile, OpenMode.Binary)
        'put first 104 bytes back into sel det file
        FilePut(2, Mid$(temp_selfil_line, 1, 104))
        'put card types back into seldet file
        FilePut(2, Form1.selfil_card_type(0))
        FilePut(2, Form1.selfil_card_type(1))
        FilePut(2, Form1.selfil_card_type(2))
        FilePut(2, Form1.selfil_card_type(3))
        FilePut(2, Form1.selfil_card_type(4))
        'put remaining bytes back into sel det file
        FilePut(2, Mid$(temp_selfil_line, 110, 196))
        ' Writing leaves the position at the end of the file. Seeking back to byte 1 is needed so
        ' FileGet reads the spliced record from its start.
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        ' The scratch file is removed, so temp_selfil_line is the only place the updated record is
        ' kept.
        File.Delete(sinfile)
    End Sub

    ''' <summary>
    ''' Checks the selected item in each of the five search card-type combos. If its first character
    ''' equals which_card, the combo is reset to index 1 and given focus. Example: with which_card
    ''' 4, a combo showing an item that begins with "4" is moved to index 1. Card types are 1 to 9,
    ''' so one character is enough to identify the type. The string-to-number comparison relies on
    ''' late-bound conversion.
    ''' </summary>
    Public Sub uncheck_srch_card_type(ByVal which_card)
        If Mid$(cbo_srch_card_type1.SelectedItem, 1, 1) = which_card Then
            cbo_srch_card_type1.SelectedIndex = 1
            cbo_srch_card_type1.Focus().Equals(True)
        End If
        If Mid$(cbo_srch_card_type2.SelectedItem, 1, 1) = which_card Then
            cbo_srch_card_type2.SelectedIndex = 1
            cbo_srch_card_type2.Focus().Equals(True)
        End If
        If Mid$(cbo_srch_card_type3.SelectedItem, 1, 1) = which_card Then
            cbo_srch_card_type3.SelectedIndex = 1
            cbo_srch_card_type3.Focus().Equals(True)
        End If
        If Mid$(cbo_srch_card_type4.SelectedItem, 1, 1) = which_card Then
            cbo_srch_card_type4.SelectedIndex = 1
            cbo_srch_card_type4.Focus().Equals(True)
        End If
        If Mid$(cbo_srch_card_type5.SelectedItem, 1, 1) = which_card Then
            cbo_srch_card_type5.SelectedIndex = 1
            cbo_srch_card_type5.Focus().Equals(True)
        End If
    End Sub

    ''' <summary>
    ''' This handler runs after Checked has already changed, so how_many_chk counts this box.
    ''' Checking a sixth box gives 6, and the box is set back to False, which raises this handler
    ''' again. In that nested call the count is 5, so the flag is set and type 2 is cleared from the
    ''' search combos. Back in the outer call Checked is False, so the clearing runs a second time.
    ''' A normal uncheck sets the flag and clears type 2 from the search combos.
    ''' </summary>
    Private Sub cb_ct2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct2.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct2.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct2.Checked = False Then
            Call uncheck_srch_card_type(2)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 3.
    ''' </summary>
    Private Sub cb_ct3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct3.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct3.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct3.Checked = False Then
            Call uncheck_srch_card_type(3)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 4.
    ''' </summary>
    Private Sub cb_ct4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct4.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct4.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct4.Checked = False Then
            Call uncheck_srch_card_type(4)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 5.
    ''' </summary>
    Private Sub cb_ct5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct5.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct5.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct5.Checked = False Then
            Call uncheck_srch_card_type(5)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 6.
    ''' </summary>
    Private Sub cb_ct6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct6.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct6.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct6.Checked = False Then
            Call uncheck_srch_card_type(6)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 7.
    ''' </summary>
    Private Sub cb_ct7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct7.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct7.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct7.Checked = False Then
            Call uncheck_srch_card_type(7)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 8.
    ''' </summary>
    Private Sub cb_ct8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct8.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            ' Here the box is reset before the message, so the nested event and its search-combo
            ' clearing finish before the message appears.
            cb_ct8.Checked = False
            MsgBox("You can't have more than 5 boxes checked")
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct8.Checked = False Then
            Call uncheck_srch_card_type(8)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as cb_ct2, applied to card type 9.
    ''' </summary>
    Private Sub cb_ct9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_ct9.CheckedChanged
        'adds to how_many_chk, Enter event first, then checkchanged event
        Dim how_man = how_many_chk()
        If how_man > 5 Then
            MsgBox("You can't have more than 5 boxes checked")
            cb_ct9.Checked = False
        Else
            something_changed_in_gb_ct = True
        End If
        If cb_ct9.Checked = False Then
            Call uncheck_srch_card_type(9)
        End If
    End Sub
    ''' <summary>
    ''' Counts the checked card-type boxes. It starts at 1 for cb_ct1, which its handler keeps
    ''' checked, then adds one for each checked box from 2 to 9, giving a result from 1 to 9. With
    ''' no As clause the result is an Object, so the handlers' comparison against 5 is late bound.
    ''' </summary>
    Public Function how_many_chk()
        how_many_chk = 1
        If cb_ct2.Checked Then
            how_many_chk += 1
        End If
        If cb_ct3.Checked Then
            how_many_chk += 1
        End If
        If cb_ct4.Checked Then
            how_many_chk += 1
        End If
        If cb_ct5.Checked Then
            how_many_chk += 1
        End If
        If cb_ct6.Checked Then
            how_many_chk += 1
        End If
        If cb_ct7.Checked Then
            how_many_chk += 1
        End If
        If cb_ct8.Checked Then
            how_many_chk += 1
        End If
        If cb_ct9.Checked Then
            how_many_chk += 1
        End If
    End Function

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
