' Event handlers for the search-line controls keep the shared Form1 search arrays and the
' fixed-layout record string temp_selfil_line in step. Each handler resets the control's colour
' and marks something_changed (text boxes do so only when the text differs). It then derives the
' new condition code, relation flag or null-padded search text and stores it in the matching Form1
' array slot. Finally it splices the value into temp_selfil_line through a scratch binary file on
' file number 2, named from Form1.rtn.temp_file_095 and Form1.lsn, which it writes, reads back
' from position 1 and deletes. Positions follow a 33-position stride per search line: for line n
' the condition sits at 138 + 33(n-1), the relation right after it, and the 29-position text right
' after that, inside a 305-position record.
Partial Public Class Form2c
    Inherits System.Windows.Forms.Form

    Private Sub cbo_srch_condition3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_condition3.SelectedValueChanged
        something_changed = True
        cbo_srch_condition3.BackColor = Color.White
        ' something_changed and the colour reset happen before this check, so clearing the
        ' selection still marks the form changed but leaves the stored condition, relation and
        ' record untouched.
        If cbo_srch_condition3.SelectedItem = Nothing Then Exit Sub

        Form1.selfil_srch_condition(2) = cbo_srch_condition3.SelectedIndex.ToString + 1

        ' &H8 is the OR marker in the relation value. And &H7 clears it along with any higher
        ' bits, and Or &H8 sets it while keeping the low three bits. Example: a relation of 5
        ' stays 5 under codes 1 and 3 and becomes 13 under code 2; a stored 13 goes back to 5.
        If Form1.selfil_srch_condition(2) = 1 Then       '1 = Equal to - Change to AND
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        ElseIf Form1.selfil_srch_condition(2) = 2 Then    '2 = Not equal to - Change to OR
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or &H8
        Else    '3 = Any non-null value - Change to AND
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        End If

        ' The scratch name gets a three-digit extension from Form1.lsn, so an lsn of 7 yields
        ' ".007". Any existing file is deleted first because Binary mode opens an existing file
        ' without truncating it, and old bytes could otherwise sit beyond the new ones.
        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        ' The prefix is positions 1 to 203. Condition and relation fill 204 and 205, and 206 to
        ' 305 follow, keeping the 305-position record whole. File number 2 is hard-coded, so it
        ' must not be open elsewhere when this runs, since FileOpen fails on a number already in
        ' use.
        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 203))
        FilePut(2, Form1.selfil_srch_condition(2))
        FilePut(2, Form1.selfil_srch_relation(2))
        FilePut(2, Mid(temp_selfil_line, 206, 100))

        ' Rewinding and reading back replaces temp_selfil_line with the spliced record. The file
        ' serves only as a buffer and is removed straight after, so nothing from this step stays
        ' on disk.
        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub cbo_srch_condition4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_condition4.SelectedValueChanged
        something_changed = True
        cbo_srch_condition4.BackColor = Color.White
        If cbo_srch_condition4.SelectedItem = Nothing Then Exit Sub

        Form1.selfil_srch_condition(3) = cbo_srch_condition4.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(3) = 1 Then       '1 = Equal to - Change to AND
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And &H7
        ElseIf Form1.selfil_srch_condition(3) = 2 Then    '2 = Not equal to - Change to OR
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or &H8
        Else    '3 = Any non-null value - Change to AND
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And &H7
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' The prefix ends at 236, and the suffix runs from 239 to 305, which is 67 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 236))
        FilePut(2, Form1.selfil_srch_condition(3))
        FilePut(2, Form1.selfil_srch_relation(3))
        FilePut(2, Mid(temp_selfil_line, 239, 67))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub cbo_srch_condition5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_srch_condition5.SelectedValueChanged
        something_changed = True
        cbo_srch_condition5.BackColor = Color.White
        If cbo_srch_condition5.SelectedItem = Nothing Then Exit Sub

        Form1.selfil_srch_condition(4) = cbo_srch_condition5.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(4) = 1 Then       '1 = Equal to - Change to AND
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And &H7
        ElseIf Form1.selfil_srch_condition(4) = 2 Then    '2 = Not equal to - Change to OR
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) Or &H8
        Else    '3 = Any non-null value - Change to AND
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And &H7
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' The suffix from 272 to 305 is 34 positions, which closes the record.
        FilePut(2, Mid(temp_selfil_line, 1, 269))
        FilePut(2, Form1.selfil_srch_condition(4))
        FilePut(2, Form1.selfil_srch_relation(4))
        FilePut(2, Mid(temp_selfil_line, 272, 34))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub lb_srch_relation1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation1.SelectedValueChanged
        something_changed = True
        lb_srch_relation1.BackColor = Color.White

        If lb_srch_relation1.SelectedIndex = 0 Then                 'AND
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And &H7
        ElseIf lb_srch_relation1.SelectedIndex > 0 Then             'OR
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) Or &H8
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' Only position 139 is replaced. The line's condition at 138 and everything from 140 on
        ' are copied through as they were.
        FilePut(2, Mid(temp_selfil_line, 1, 138))
        FilePut(2, Form1.selfil_srch_relation(0))
        FilePut(2, Mid(temp_selfil_line, 140, 166))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub lb_srch_relation2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation2.SelectedValueChanged
        something_changed = True
        lb_srch_relation2.BackColor = Color.White

        If lb_srch_relation2.SelectedIndex = 0 Then 'AND
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And &H7
        ElseIf lb_srch_relation2.SelectedIndex > 0 Then    'OR
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) Or &H8
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' The prefix runs from 1 to 171 and the suffix from 173 to 305, leaving only position 172
        ' open for the new value.
        FilePut(2, Mid(temp_selfil_line, 1, 171))
        FilePut(2, Form1.selfil_srch_relation(1))
        FilePut(2, Mid(temp_selfil_line, 173, 133))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub lb_srch_relation3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation3.SelectedValueChanged
        something_changed = True
        lb_srch_relation3.BackColor = Color.White

        If lb_srch_relation3.SelectedIndex = 0 Then             'AND
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        ElseIf lb_srch_relation3.SelectedIndex > 0 Then         'OR
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or &H8
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 204))
        FilePut(2, Form1.selfil_srch_relation(2))
        FilePut(2, Mid(temp_selfil_line, 206, 100))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub lb_srch_relation4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation4.SelectedValueChanged
        something_changed = True
        lb_srch_relation4.BackColor = Color.White

        If lb_srch_relation4.SelectedIndex = 0 Then             'AND
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And &H7
        ElseIf lb_srch_relation4.SelectedIndex > 0 Then         'OR
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or &H8
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 237))
        FilePut(2, Form1.selfil_srch_relation(3))
        FilePut(2, Mid(temp_selfil_line, 239, 67))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub lb_srch_relation5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation5.SelectedValueChanged
        something_changed = True
        lb_srch_relation5.BackColor = Color.White

        If lb_srch_relation5.SelectedIndex = 0 Then             'AND
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And &H7
        ElseIf lb_srch_relation5.SelectedIndex > 0 Then         'OR
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) Or &H8
        End If

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 270))
        FilePut(2, Form1.selfil_srch_relation(4))
        FilePut(2, Mid(temp_selfil_line, 272, 34))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    ''' <summary>
    ''' Runs when focus leaves the first search text box. If the text matches what is stored, only
    ''' the colour is reset, and something_changed, the array and the record are left alone.
    ''' </summary>
    Private Sub txt_srch_string1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string1.Leave
        txt_srch_string1.BackColor = Color.White

        Dim temp_file_string As String
        ' Stored values are null-padded, so they are cut before the first Chr(0) for comparison:
        ' "ABC" followed by nulls compares as "ABC". InStr returns 0 when there is no null, and
        ' the stored string is then used whole.
        If InStr(Form1.selfil_srch_string(0), Chr(0)) <> 0 Then
            temp_file_string = Strings.Left(Form1.selfil_srch_string(0), InStr(Form1.selfil_srch_string(0), Chr(0)) - 1)
        Else
            temp_file_string = Form1.selfil_srch_string(0)
        End If

        If txt_srch_string1.Text = temp_file_string Then Exit Sub

        something_changed = True
        ' The new text is padded with nulls to 29 to fill the slot at positions 140 to 168. On the
        ' next Leave the comparison strips that padding again.
        temp_file_string = Form1.rtn.Pad_With_Nulls(txt_srch_string1.Text, 29)
        Form1.selfil_srch_string(0) = temp_file_string

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' The prefix ends at 139, so the line's condition and relation are kept, and positions 169
        ' to 305 (137 of them) follow the text.
        FilePut(2, Mid(temp_selfil_line, 1, 139))
        FilePut(2, Form1.selfil_srch_string(0), , False)
        FilePut(2, Mid(temp_selfil_line, 169, 137))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub txt_srch_string2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string2.Leave
        txt_srch_string2.BackColor = Color.White

        Dim temp_file_string As String
        If InStr(Form1.selfil_srch_string(1), Chr(0)) <> 0 Then
            temp_file_string = Strings.Left(Form1.selfil_srch_string(1), InStr(Form1.selfil_srch_string(1), Chr(0)) - 1)
        Else
            temp_file_string = Form1.selfil_srch_string(1)
        End If

        If txt_srch_string2.Text = temp_file_string Then Exit Sub

        something_changed = True
        temp_file_string = Form1.rtn.Pad_With_Nulls(txt_srch_string2.Text, 29)
        Form1.selfil_srch_string(1) = temp_file_string

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        ' The suffix starts at 202, right after the text slot, and runs 104 positions to 305.
        FilePut(2, Mid(temp_selfil_line, 1, 172))
        FilePut(2, Form1.selfil_srch_string(1), , False)
        FilePut(2, Mid(temp_selfil_line, 202, 104))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub txt_srch_string3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string3.Leave
        txt_srch_string3.BackColor = Color.White

        Dim temp_file_string As String
        If InStr(Form1.selfil_srch_string(2), Chr(0)) <> 0 Then
            temp_file_string = Strings.Left(Form1.selfil_srch_string(2), InStr(Form1.selfil_srch_string(2), Chr(0)) - 1)
        Else
            temp_file_string = Form1.selfil_srch_string(2)
        End If

        If txt_srch_string3.Text = temp_file_string Then Exit Sub

        something_changed = True
        temp_file_string = Form1.rtn.Pad_With_Nulls(txt_srch_string3.Text, 29)
        Form1.selfil_srch_string(2) = temp_file_string

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 205))
        FilePut(2, Form1.selfil_srch_string(2), , False)
        FilePut(2, Mid(temp_selfil_line, 235, 71))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

    Private Sub txt_srch_string4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string4.Leave
        txt_srch_string4.BackColor = Color.White

        Dim temp_file_string As String
        If InStr(Form1.selfil_srch_string(3), Chr(0)) <> 0 Then
            temp_file_string = Strings.Left(Form1.selfil_srch_string(3), InStr(Form1.selfil_srch_string(3), Chr(0)) - 1)
        Else
            temp_file_string = Form1.selfil_srch_string(3)
        End If

        If txt_srch_string4.Text = temp_file_string Then Exit Sub

        something_changed = True
        temp_file_string = Form1.rtn.Pad_With_Nulls(txt_srch_string4.Text, 29)
        Form1.selfil_srch_string(3) = temp_file_string

        Dim temp_file_name As String = Form1.rtn.temp_file_095 + "." + Format(Form1.lsn, "000")
        Dim temp_file_and_path As String = Form1.MyPath + "\" + temp_file_name
        If System.IO.File.Exists(temp_file_and_path) Then System.IO.File.Delete(temp_file_and_path)

        FileOpen(2, temp_file_and_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 238))
        FilePut(2, Form1.selfil_srch_string(3), , False)
        FilePut(2, Mid(temp_selfil_line, 268, 38))

        Seek(2, 1)
        FileGet(2, temp_selfil_line, -1)

        FileClose(2) : System.IO.File.Delete(temp_file_and_path)

    End Sub

End Class
