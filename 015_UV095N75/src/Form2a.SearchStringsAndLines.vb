Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    Private Sub lb_srch_relation4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Marked as changed before the index is checked, so even a cleared selection counts as a
        ' change.
        something_changed = True

        Me.lb_srch_relation4.BackColor = Color.White

        If Me.lb_srch_relation4.SelectedIndex = 0 Then
            ' And 7 keeps only the link value (0 start, 1 and, 2 or) and clears the 8 flag. For
            ' example, 10 becomes 2. Index -1 changes nothing here, but the record is still
            ' rewritten.
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And 7
        Else
            If Me.lb_srch_relation4.SelectedIndex > 0 Then
                ' Or 8 keeps the link bits: 2 becomes 10, and a value already holding 8 stays the
                ' same.
                Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or 8
            End If
        End If

        Dim temp_file_name As String
        ' The session number is padded to three digits, so lsn 7 gives the suffix ".007".
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        ' Every handler in this file builds the same per-session path under MyPath. They run one
        ' at a time on the form's thread, so they never use it at once.
        temp_path = Form1.MyPath & "\" & temp_file_name

        ' Deleted first so the file holds only the record written below. File number 2 must not be
        ' open elsewhere, or FileOpen fails.
        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        ' Binary mode creates the file, and strings are written as their characters with no length
        ' prefix, so each piece lands right after the last.
        FileOpen(2, temp_path, OpenMode.Binary)
        ' Positions 1..237, then the relation at 238, then 239..305 (67 positions). The offsets
        ' leave exactly one position for the relation, and the pieces must add up to 305, or every
        ' later field shifts.
        FilePut(2, Mid(temp_selfil_line, 1, 237))
        FilePut(2, Form1.selfil_srch_relation(3))
        FilePut(2, Mid(temp_selfil_line, 239, 67))
        ' Writing leaves the position at the end, so go back to the first byte before reading.
        Seek(2, 1)
        ' Reads as many characters as temp_selfil_line holds, so the record comes back with the
        ' new relation at 238.
        FileGet(2, temp_selfil_line)
        ' The file has to be closed before the Delete below can remove it.
        FileClose(2)

        ' The temp file exists only for the length of this handler.
        System.IO.File.Delete(temp_path)

    End Sub
    Private Sub lb_srch_relation5_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        something_changed = True

        Me.lb_srch_relation5.BackColor = Color.White

        If Me.lb_srch_relation5.SelectedIndex = 0 Then
            ' And 7 drops the flag, so 9 becomes 1.
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And 7
        Else
            ' Or 8 sets the flag, so 1 becomes 9.
            If Me.lb_srch_relation5.SelectedIndex > 0 Then
                Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) Or 8
            End If
        End If

        Dim temp_file_name As String
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        temp_path = Form1.MyPath & "\" & temp_file_name

        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        FileOpen(2, temp_path, OpenMode.Binary)
        ' Relation 5 sits at 271, and the tail 272..305 is 34 positions, giving 305 in all.
        FilePut(2, Mid(temp_selfil_line, 1, 270))
        FilePut(2, Form1.selfil_srch_relation(4))
        FilePut(2, Mid(temp_selfil_line, 272, 34))
        Seek(2, 1)
        ' The rebuilt record replaces temp_selfil_line, which Populate_lb_srch_item_nr and the
        ' other handlers read from, so later edits start from it.
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(temp_path)

    End Sub
    ''' <summary>
    ''' Saves search string 1 when the box is left. The stored value, cut at its first null, is
    ''' compared with the text, and only a change is padded to 29 characters and spliced into the
    ''' record at 140.
    ''' </summary>
    Private Sub txt_srch_string1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string1.Leave
        Dim file_name As String
        Dim the_path As String

        Me.txt_srch_string1.BackColor = Color.White

        Dim old_string As String
        Dim due_to_null As Integer
        ' Stored strings are null-padded, so compare only the part before the first null. InStr
        ' returns 0 when there is no null, and then the whole value is used.
        due_to_null = InStr(Form1.selfil_srch_string(0), ChrW(0))
        If due_to_null Then
            old_string = Strings.Left(Form1.selfil_srch_string(0), due_to_null - 1)
        Else
            old_string = Form1.selfil_srch_string(0)
        End If
        ' An unchanged field returns early, so just leaving the box neither sets something_changed
        ' nor rewrites the record.
        If old_string = Me.txt_srch_string1.Text Then
            Exit Sub
        End If

        something_changed = True
        ' The slot is 29 positions (140..168), and the next piece starts at 169 on the assumption
        ' that the padded value fills exactly that.
        old_string = Form1.rtn.Pad_With_Nulls(Me.txt_srch_string1.Text, 29)
        ' Updating Form1's copy as well means the next Leave compares against the new value.
        Form1.selfil_srch_string(0) = old_string

        ' Built the same way as in the relation handlers, so every editor here reuses one temp
        ' file per session.
        file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        the_path = Form1.MyPath & "\" & file_name

        If System.IO.File.Exists(the_path) Then
            System.IO.File.Delete(the_path)
        End If

        FileOpen(2, the_path, OpenMode.Binary)
        ' 139 + 29 + 137 = 305, so the record keeps its length.
        FilePut(2, Mid(temp_selfil_line, 1, 139))
        ' Only the characters are written, so the length Pad_With_Nulls returns is the number of
        ' positions the string takes.
        FilePut(2, Form1.selfil_srch_string(0))
        FilePut(2, Mid(temp_selfil_line, 169, 137))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        ' Removed so no copy of the record is left behind between edits.
        System.IO.File.Delete(the_path)
    End Sub

    ''' <summary>
    ''' String 2 takes the same steps at 173..201. A stored "SMITH" plus 24 nulls is cut at InStr 6
    ''' to "SMITH", and a box holding "SMITH" returns at once.
    ''' </summary>
    Private Sub txt_srch_string2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string2.Leave
        Dim file_name As String
        Dim the_path As String

        Me.txt_srch_string2.BackColor = Color.White

        Dim old_string As String

        Dim due_to_null As Integer
        due_to_null = InStr(Form1.selfil_srch_string(1), ChrW(0))
        If due_to_null Then
            old_string = Strings.Left(Form1.selfil_srch_string(1), due_to_null - 1)
        Else
            old_string = Form1.selfil_srch_string(1)
        End If
        ' A stored value of all nulls cuts to an empty string, so an empty box also returns here
        ' without writing.
        If old_string = Me.txt_srch_string2.Text Then
            Exit Sub
        End If

        something_changed = True
        ' The padded text replaces both Form1's copy and the slot in the record.
        old_string = Form1.rtn.Pad_With_Nulls(Me.txt_srch_string2.Text, 29)
        Form1.selfil_srch_string(1) = old_string


        file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        the_path = Form1.MyPath & "\" & file_name

        If System.IO.File.Exists(the_path) Then
            System.IO.File.Delete(the_path)
        End If


        ' Same round trip as in the relation handlers: delete, write three pieces, seek to 1, read
        ' back, delete.
        FileOpen(2, the_path, OpenMode.Binary)

        ' Relation 2 is at 172, string 2 covers 173..201, and the tail 202..305 is 104 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 172))
        ' The pieces add up to 172 + 29 + 104 = 305.
        FilePut(2, Form1.selfil_srch_string(1))
        FilePut(2, Mid(temp_selfil_line, 202, 104))

        Seek(2, 1)
        FileGet(2, temp_selfil_line)

        FileClose(2)
        System.IO.File.Delete(the_path)


    End Sub

    ''' <summary>
    ''' Search string 3 takes the same compare, pad and splice steps, and its pieces 205 + 29 + 71
    ''' add up to 305.
    ''' </summary>
    Private Sub txt_srch_string3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string3.Leave
        Dim file_name As String
        Dim the_path As String

        Me.txt_srch_string3.BackColor = Color.White

        Dim old_string As String
        Dim due_to_null As Integer
        due_to_null = InStr(Form1.selfil_srch_string(2), ChrW(0))
        If due_to_null Then
            old_string = Strings.Left(Form1.selfil_srch_string(2), due_to_null - 1)
        Else
            old_string = Form1.selfil_srch_string(2)
        End If

        If old_string = Me.txt_srch_string3.Text Then
            Exit Sub
        End If

        something_changed = True
        old_string = Form1.rtn.Pad_With_Nulls(Me.txt_srch_string3.Text, 29)
        Form1.selfil_srch_string(2) = old_string

        file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        the_path = Form1.MyPath & "\" & file_name

        If System.IO.File.Exists(the_path) Then
            System.IO.File.Delete(the_path)
        End If

        FileOpen(2, the_path, OpenMode.Binary)
        ' Relation 3 is at 205, string 3 covers 206..234, and the tail 235..305 is 71 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 205))
        FilePut(2, Form1.selfil_srch_string(2))
        FilePut(2, Mid(temp_selfil_line, 235, 71))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(the_path)

    End Sub

    ''' <summary>
    ''' Search string 4 takes the same steps, and its pieces 238 + 29 + 38 add up to 305.
    ''' </summary>
    Private Sub txt_srch_string4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_srch_string4.Leave
        Dim file_name As String
        Dim the_path As String

        Me.txt_srch_string4.BackColor = Color.White

        Dim old_string As String
        Dim due_to_null As Integer
        due_to_null = InStr(Form1.selfil_srch_string(3), ChrW(0))
        If due_to_null Then
            old_string = Strings.Left(Form1.selfil_srch_string(3), due_to_null - 1)
        Else
            old_string = Form1.selfil_srch_string(3)
        End If
        If old_string = Me.txt_srch_string4.Text Then
            Exit Sub
        End If

        something_changed = True
        old_string = Form1.rtn.Pad_With_Nulls(Me.txt_srch_string4.Text, 29)
        Form1.selfil_srch_string(3) = old_string

        file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        the_path = Form1.MyPath & "\" & file_name

        If System.IO.File.Exists(the_path) Then
            System.IO.File.Delete(the_path)
        End If

        FileOpen(2, the_path, OpenMode.Binary)
        ' Relation 4 is at 238, string 4 covers 239..267, and the tail 268..305 is 38 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 238))
        FilePut(2, Form1.selfil_srch_string(3))
        FilePut(2, Mid(temp_selfil_line, 268, 38))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(the_path)

    End Sub

    ''' <summary>
    ''' Search string 5 takes the same steps. The tail 301..305 carries the number of finds
    ''' (301-302) and the read/write flag (303) of the layout Form2_Load reads.
    ''' </summary>
    Private Sub txt_srch_string5_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim file_name As String
        Dim the_path As String

        Me.txt_srch_string5.BackColor = Color.White

        Dim old_string As String
        Dim due_to_null As Integer
        due_to_null = InStr(Form1.selfil_srch_string(4), ChrW(0))
        If due_to_null Then
            old_string = Strings.Left(Form1.selfil_srch_string(4), due_to_null - 1)
        Else
            old_string = Form1.selfil_srch_string(4)
        End If
        If old_string = Me.txt_srch_string5.Text Then
            Exit Sub
        End If

        something_changed = True
        old_string = Form1.rtn.Pad_With_Nulls(Me.txt_srch_string5.Text, 29)
        Form1.selfil_srch_string(4) = old_string

        file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        the_path = Form1.MyPath & "\" & file_name

        If System.IO.File.Exists(the_path) Then
            System.IO.File.Delete(the_path)
        End If

        FileOpen(2, the_path, OpenMode.Binary)
        ' Relation 5 is at 271, string 5 covers 272..300, and the tail 301..305 is 5 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 271))
        FilePut(2, Form1.selfil_srch_string(4))
        FilePut(2, Mid(temp_selfil_line, 301, 5))
        ' Seek and FileGet read back all 305 characters, with the finds and flag bytes copied
        ' through unchanged.
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(the_path)

    End Sub

    Private Sub lb_srch_line1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line1.MouseHover
        ' Scrolls the list so the current choice is the top visible item.
        Me.lb_srch_line1.TopIndex = Me.lb_srch_line1.SelectedIndex
    End Sub

    Private Sub lb_srch_line1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line1.SelectedValueChanged
        something_changed = True

        Me.lb_srch_line1.BackColor = Color.White

        ' And 8 keeps only the flag: 10 becomes 8 and 2 becomes 0.
        If Me.lb_srch_line1.SelectedIndex = 0 Then
            ' at the beginning of the search
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And 8
        End If

        ' Index 1 is "and" and any higher index is "or". The new value is 1 or 2, plus 8 when the
        ' old value was above 7, so 10 becomes 9 when "and" is chosen.
        If Me.lb_srch_line1.SelectedIndex > 0 Then
            If Me.lb_srch_line1.SelectedIndex = 1 Then
                'and
                If Form1.selfil_srch_relation(0) > 7 Then
                    ' Values above 7 are taken as carrying the flag, and 9 and 10 are the flagged
                    ' forms of "and" and "or".
                    Form1.selfil_srch_relation(0) = 9
                Else
                    Form1.selfil_srch_relation(0) = 1
                End If
            Else
                ' A flagged value keeps its flag: 8 or 9 becomes 10 when "or" is chosen.
                If Form1.selfil_srch_relation(0) > 7 Then
                    Form1.selfil_srch_relation(0) = 10
                Else
                    Form1.selfil_srch_relation(0) = 2
                End If
            End If
        End If

        Dim temp_file_name As String
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        temp_path = Form1.MyPath & "\" & temp_file_name

        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        FileOpen(2, temp_path, OpenMode.Binary)
        ' Positions 1..138, relation 1 at 139, then 140..305 (166 positions).
        FilePut(2, Mid(temp_selfil_line, 1, 138))
        FilePut(2, Form1.selfil_srch_relation(0))
        FilePut(2, Mid(temp_selfil_line, 140, 166))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(temp_path)

    End Sub
    Private Sub lb_srch_line2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line2.MouseHover
        Me.lb_srch_line2.TopIndex = Me.lb_srch_line2.SelectedIndex
    End Sub

    Private Sub lb_srch_line2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line2.SelectedValueChanged
        something_changed = True

        Me.lb_srch_line2.BackColor = Color.White

        ' Choosing start clears the link but keeps the flag, so 9 becomes 8.
        If Me.lb_srch_line2.SelectedIndex = 0 Then
            ' at the beginning of the search
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And 8
        End If

        If Me.lb_srch_line2.SelectedIndex > 0 Then
            If Me.lb_srch_line2.SelectedIndex = 1 Then
                'and
                If Form1.selfil_srch_relation(1) > 7 Then
                    Form1.selfil_srch_relation(1) = 9
                Else
                    Form1.selfil_srch_relation(1) = 1
                End If
            Else
                If Form1.selfil_srch_relation(1) > 7 Then
                    Form1.selfil_srch_relation(1) = 10
                Else
                    Form1.selfil_srch_relation(1) = 2
                End If
            End If
        End If

        Dim temp_file_name As String
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        temp_path = Form1.MyPath & "\" & temp_file_name

        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        FileOpen(2, temp_path, OpenMode.Binary)
        ' Relation 2 at 172, then 173..305 (133 positions).
        FilePut(2, Mid(temp_selfil_line, 1, 171))
        FilePut(2, Form1.selfil_srch_relation(1))
        FilePut(2, Mid(temp_selfil_line, 173, 133))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(temp_path)

    End Sub
    Private Sub lb_srch_line3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line3.MouseHover
        Me.lb_srch_line3.TopIndex = Me.lb_srch_line3.SelectedIndex
    End Sub

    Private Sub lb_srch_line3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line3.SelectedValueChanged
        something_changed = True

        Me.lb_srch_line3.BackColor = Color.White

        If Me.lb_srch_line3.SelectedIndex = 0 Then
            ' at the beginning of the search
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And 8
        End If

        If Me.lb_srch_line3.SelectedIndex > 0 Then
            If Me.lb_srch_line3.SelectedIndex = 1 Then
                'and
                If Form1.selfil_srch_relation(2) > 7 Then
                    Form1.selfil_srch_relation(2) = 9
                Else
                    Form1.selfil_srch_relation(2) = 1
                End If
            Else
                If Form1.selfil_srch_relation(2) > 7 Then
                    Form1.selfil_srch_relation(2) = 10
                Else
                    Form1.selfil_srch_relation(2) = 2
                End If
            End If
        End If

        Dim temp_file_name As String
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        temp_path = Form1.MyPath & "\" & temp_file_name

        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        FileOpen(2, temp_path, OpenMode.Binary)
        ' Relation 3 at 205, then 206..305 (100 positions).
        FilePut(2, Mid(temp_selfil_line, 1, 204))
        FilePut(2, Form1.selfil_srch_relation(2))
        FilePut(2, Mid(temp_selfil_line, 206, 100))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(temp_path)

    End Sub
    Private Sub lb_srch_line4_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line4.MouseHover
        Me.lb_srch_line4.TopIndex = Me.lb_srch_line4.SelectedIndex
    End Sub

    Private Sub lb_srch_line4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_line4.SelectedValueChanged
        something_changed = True

        Me.lb_srch_line4.BackColor = Color.White

        If Me.lb_srch_line4.SelectedIndex = 0 Then
            ' at the beginning of the search
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And 8
        End If

        If Me.lb_srch_line4.SelectedIndex > 0 Then
            If Me.lb_srch_line4.SelectedIndex = 1 Then
                'and
                If Form1.selfil_srch_relation(3) > 7 Then
                    Form1.selfil_srch_relation(3) = 9
                Else
                    Form1.selfil_srch_relation(3) = 1
                End If
            Else
                If Form1.selfil_srch_relation(3) > 7 Then
                    Form1.selfil_srch_relation(3) = 10
                Else
                    Form1.selfil_srch_relation(3) = 2
                End If
            End If
        End If

        Dim temp_file_name As String
        temp_file_name = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_path As String
        temp_path = Form1.MyPath & "\" & temp_file_name

        If System.IO.File.Exists(temp_path) Then
            System.IO.File.Delete(temp_path)
        End If

        FileOpen(2, temp_path, OpenMode.Binary)
        FilePut(2, Mid(temp_selfil_line, 1, 237))
        FilePut(2, Form1.selfil_srch_relation(3))
        FilePut(2, Mid(temp_selfil_line, 239, 67))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        System.IO.File.Delete(temp_path)

    End Sub
    Private Sub lb_srch_line5_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lb_srch_line5.TopIndex = Me.lb_srch_line5.SelectedIndex
    End Sub

End Class
