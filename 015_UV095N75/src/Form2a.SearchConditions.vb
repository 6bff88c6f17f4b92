' Keeps the search conditions chosen in this form's list boxes in step with Form1's per-row arrays
' and with the record string temp_selfil_line. Each selection handler sets something_changed,
' resets the list box background to white and stores the chosen value in a Form1 array by row
' index 0 to 4. It then splices that value into temp_selfil_line at the row's position. It does
' this by writing the prefix, the value and the suffix to a scratch binary file, reading the file
' back over the string, and deleting it. In the record, rows sit 33 characters apart: conditions
' at 138, 171, 204, 237 and 270, each followed by its relation, and item numbers at 236 and 269.
' The fifth item-number list box grows over the other item lists on entry, focus or hover, and
' shrinks back on click or focus loss.
Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores row 4's item number (array index 3) and writes it into character 236 of
    ''' temp_selfil_line.
    ''' </summary>
    Private Sub lb_srch_item_nr4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag and the white background are set before the empty-selection check, so clearing
        ' the selection still marks the form as changed.
        something_changed = True
        lb_srch_item_nr4.BackColor = Color.White
        If lb_srch_item_nr4.SelectedItem = Nothing Then Exit Sub
        ' Only the text before the first space of the item is kept, so an item shown as "12 abc"
        ' stores "12".
        Form1.selfil_srch_item_nr(3) = Mid(lb_srch_item_nr4.SelectedItem.ToString, 1, InStr(lb_srch_item_nr4.SelectedItem.ToString, " ") - 1)
        ' The scratch file name ends in Form1.lsn padded to three digits, so lsn = 7 gives a
        ' ".007" extension.
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        ' Any existing file is removed first, so no bytes from an earlier run remain after the
        ' data written below.
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        ' All of these handlers use file number 2, so it must be closed again before the next
        ' handler runs.
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' Characters 1-235 are copied unchanged, the new value goes in at 236, and characters
        ' 237-305 follow.
        FilePut(2, Mid(temp_selfil_line, 1, 235))
        FilePut(2, Form1.selfil_srch_item_nr(3))
        FilePut(2, Mid(temp_selfil_line, 237, 69))
        ' The read starts again at the first byte of the file.
        Seek(2, 1)
        ' In Binary mode FileGet fills a string with as many characters as it already holds, so
        ' temp_selfil_line keeps its length and now contains the spliced data.
        FileGet(2, temp_selfil_line)
        FileClose(2)
        ' The scratch file is only a splicing buffer and is removed once the string has been read
        ' back.
        System.IO.File.Delete(path)
    End Sub
    ''' <summary>
    ''' Expands the fifth item-number list from one row to a 180-pixel list at y = 36, which covers
    ''' the other four item lists, so those lists are hidden.
    ''' </summary>
    Sub big_lb_srch_item_nr5()
        ' The greyed card-type box is set back to white by small_lb_srch_item_nr5.
        lb_srch_card_type5.BackColor = Color.LightGray
        lb_srch_item_nr5.Location = New System.Drawing.Point(84, 36)
        lb_srch_item_nr5.Height = 180
        lb_srch_item_nr5.Focus.Equals(True)
        lb_srch_item_nr1.Visible = False
        lb_srch_item_nr3.Visible = False
        lb_srch_item_nr4.Visible = False
        lb_srch_item_nr2.Visible = False
    End Sub
    ''' <summary>
    ''' Reverses big_lb_srch_item_nr5: the list returns to y = 180 with an 18-pixel height, and the
    ''' other item lists and the white card-type background come back.
    ''' </summary>
    Sub small_lb_srch_item_nr5()
        lb_srch_card_type5.BackColor = Color.White
        lb_srch_item_nr5.Location = New System.Drawing.Point(84, 180)
        lb_srch_item_nr5.Height = 18
        lb_srch_item_nr1.Visible = True
        lb_srch_item_nr3.Visible = True
        lb_srch_item_nr4.Visible = True
        lb_srch_item_nr2.Visible = True
    End Sub
    ''' <summary>
    ''' Collapses the list after a click and moves the mouse pointer to a fixed screen point.
    ''' </summary>
    Private Sub lb_srch_item_nr5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        small_lb_srch_item_nr5()
        Dim x, y As Object
        ' x and y are the offsets from the pointer to screen point (290, 444).
        x = 290 - System.Windows.Forms.Cursor.Position.X
        y = System.Windows.Forms.Cursor.Position.Y - 444
        Dim newX As Integer
        ' newX is X + (290 - X) = 290, and the new Y is Y - (Y - 444) = 444, so from a pointer at
        ' (500, 300) the pointer always lands on (290, 444).
        newX = System.Windows.Forms.Cursor.Position.X + x
        System.Windows.Forms.Cursor.Position = New Point(newX, System.Windows.Forms.Cursor.Position.Y - y)
    End Sub
    Private Sub lb_srch_item_nr5_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub
    Private Sub lb_srch_item_nr5_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub
    ''' <summary>
    ''' After shrinking to one row, the selected entry is scrolled to the top so it is the visible
    ''' row.
    ''' </summary>
    Private Sub lb_srch_item_nr5_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        small_lb_srch_item_nr5()
        lb_srch_item_nr5.TopIndex = lb_srch_item_nr5.SelectedIndex
    End Sub
    Private Sub lb_srch_item_nr5_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub
    ''' <summary>
    ''' The list keeps its size on mouse leave; only the selected entry is scrolled back into view.
    ''' </summary>
    Private Sub lb_srch_item_nr5_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_srch_item_nr5.TopIndex = lb_srch_item_nr5.SelectedIndex
    End Sub
    ''' <summary>
    ''' Same splice as row 4, for row 5 (array index 4): the item number goes into character 269 of
    ''' temp_selfil_line, between characters 1-268 and 270-305.
    ''' </summary>
    Private Sub lb_srch_item_nr5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        something_changed = True
        lb_srch_item_nr5.BackColor = Color.White
        If lb_srch_item_nr5.SelectedItem = Nothing Then Exit Sub
        Form1.selfil_srch_item_nr(4) = Mid(lb_srch_item_nr5.SelectedItem.ToString, 1, InStr(lb_srch_item_nr5.SelectedItem.ToString, " ") - 1)
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 268))
        FilePut(2, Form1.selfil_srch_item_nr(4))
        FilePut(2, Mid(temp_selfil_line, 270, 36))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    ''' <summary>
    ''' Scrolls the list so the selected entry is the top row while the mouse rests on it.
    ''' </summary>
    Private Sub lb_srch_condition1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition1.MouseHover
        lb_srch_condition1.TopIndex = lb_srch_condition1.SelectedIndex
    End Sub
    ''' <summary>
    ''' Stores row 1's condition and keeps bit &amp;H8 of that row's relation in step with it.
    ''' </summary>
    Private Sub lb_srch_condition1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition1.SelectedValueChanged
        something_changed = True
        lb_srch_condition1.BackColor = Color.White
        If lb_srch_condition1.SelectedItem = Nothing Then Exit Sub
        ' SelectedIndex as a string plus 1 is evaluated numerically, so the first entry (index 0)
        ' gives condition 1.
        Form1.selfil_srch_condition(0) = lb_srch_condition1.SelectedIndex.ToString + 1
        ' Only condition 2 sets bit &H8; any other condition keeps just the low three bits. For
        ' example, relation 5 with condition 2 becomes 13, and relation 13 with condition 3
        ' becomes 5.
        If Form1.selfil_srch_condition(0) = 1 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And &H7
        ElseIf Form1.selfil_srch_condition(0) = 2 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) Or &H8
        Else
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And &H7
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' The condition is written at character 138 and the relation at 139, between characters
        ' 1-137 and 140-305.
        FilePut(2, Mid(temp_selfil_line, 1, 137))
        FilePut(2, Form1.selfil_srch_condition(0))
        FilePut(2, Form1.selfil_srch_relation(0))
        FilePut(2, Mid(temp_selfil_line, 140, 166))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    Private Sub lb_srch_condition2_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition2.MouseHover
        lb_srch_condition2.TopIndex = lb_srch_condition2.SelectedIndex
    End Sub
    ''' <summary>
    ''' Row 2 version of the condition handler: condition at character 171, relation at 172, with
    ''' array index 1.
    ''' </summary>
    Private Sub lb_srch_condition2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition2.SelectedValueChanged
        something_changed = True
        lb_srch_condition2.BackColor = Color.White
        If lb_srch_condition2.SelectedItem = Nothing Then Exit Sub
        Form1.selfil_srch_condition(1) = lb_srch_condition2.SelectedIndex.ToString + 1
        If Form1.selfil_srch_condition(1) = 1 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And &H7
        ElseIf Form1.selfil_srch_condition(1) = 2 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) Or &H8
        Else
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And &H7
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 170))
        FilePut(2, Form1.selfil_srch_condition(1))
        FilePut(2, Form1.selfil_srch_relation(1))
        FilePut(2, Mid(temp_selfil_line, 173, 133))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    Private Sub lb_srch_condition3_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition3.MouseHover
        lb_srch_condition3.TopIndex = lb_srch_condition3.SelectedIndex
    End Sub
    ''' <summary>
    ''' Row 3 version of the condition handler: condition at character 204, relation at 205, with
    ''' array index 2.
    ''' </summary>
    Private Sub lb_srch_condition3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_condition3.SelectedValueChanged
        something_changed = True
        lb_srch_condition3.BackColor = Color.White
        If lb_srch_condition3.SelectedItem = Nothing Then Exit Sub
        Form1.selfil_srch_condition(2) = lb_srch_condition3.SelectedIndex.ToString + 1
        If Form1.selfil_srch_condition(2) = 1 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        ElseIf Form1.selfil_srch_condition(2) = 2 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or &H8
        Else
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 203))
        FilePut(2, Form1.selfil_srch_condition(2))
        FilePut(2, Form1.selfil_srch_relation(2))
        FilePut(2, Mid(temp_selfil_line, 206, 100))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    Private Sub lb_srch_condition4_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_srch_condition4.TopIndex = lb_srch_condition4.SelectedIndex
    End Sub
    ''' <summary>
    ''' Row 4 version of the condition handler: condition at character 237, relation at 238, with
    ''' array index 3.
    ''' </summary>
    Private Sub lb_srch_condition4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        something_changed = True
        lb_srch_condition4.BackColor = Color.White
        If lb_srch_condition4.SelectedItem = Nothing Then Exit Sub
        Form1.selfil_srch_condition(3) = lb_srch_condition4.SelectedIndex.ToString + 1
        If Form1.selfil_srch_condition(3) = 1 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And &H7
        ElseIf Form1.selfil_srch_condition(3) = 2 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or &H8
        Else
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And &H7
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 236))
        FilePut(2, Form1.selfil_srch_condition(3))
        FilePut(2, Form1.selfil_srch_relation(3))
        FilePut(2, Mid(temp_selfil_line, 239, 67))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    Private Sub lb_srch_condition5_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_srch_condition5.TopIndex = lb_srch_condition5.SelectedIndex
    End Sub
    ''' <summary>
    ''' Row 5 version of the condition handler: condition at character 270, relation at 271, with
    ''' array index 4.
    ''' </summary>
    Private Sub lb_srch_condition5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        something_changed = True
        lb_srch_condition5.BackColor = Color.White
        If lb_srch_condition5.SelectedItem = Nothing Then Exit Sub
        Form1.selfil_srch_condition(4) = lb_srch_condition5.SelectedIndex.ToString + 1
        If Form1.selfil_srch_condition(4) = 1 Then
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And &H7
        ElseIf Form1.selfil_srch_condition(4) = 2 Then
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) Or &H8
        Else
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And &H7
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 269))
        FilePut(2, Form1.selfil_srch_condition(4))
        FilePut(2, Form1.selfil_srch_relation(4))
        FilePut(2, Mid(temp_selfil_line, 272, 34))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    ''' <summary>
    ''' Sets or clears bit &amp;H8 of row 1's relation from the relation list, then rewrites only
    ''' that relation character.
    ''' </summary>
    Private Sub lb_srch_relation1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation1.SelectedValueChanged
        something_changed = True
        lb_srch_relation1.BackColor = Color.White
        ' Index 0 clears the flag and any later entry sets it. With no selection (index -1) the
        ' relation is unchanged, but the record is still rewritten and the form is still marked as
        ' changed.
        If lb_srch_relation1.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And &H7
        ElseIf lb_srch_relation1.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) Or &H8
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' Only character 139 is replaced, so the condition at 138 keeps its current value.
        FilePut(2, Mid(temp_selfil_line, 1, 138))
        FilePut(2, Form1.selfil_srch_relation(0))
        FilePut(2, Mid(temp_selfil_line, 140, 166))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    ''' <summary>
    ''' Row 2 version of the relation handler: it changes index 1 and writes character 172 of the
    ''' record.
    ''' </summary>
    Private Sub lb_srch_relation2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation2.SelectedValueChanged
        something_changed = True
        lb_srch_relation2.BackColor = Color.White
        If lb_srch_relation2.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And &H7
        ElseIf lb_srch_relation2.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) Or &H8
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 171))
        FilePut(2, Form1.selfil_srch_relation(1))
        FilePut(2, Mid(temp_selfil_line, 173, 133))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
    ''' <summary>
    ''' Row 3 version of the relation handler: it changes index 2 and writes character 205 of the
    ''' record.
    ''' </summary>
    Private Sub lb_srch_relation3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_relation3.SelectedValueChanged
        something_changed = True
        lb_srch_relation3.BackColor = Color.White
        If lb_srch_relation3.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And &H7
        ElseIf lb_srch_relation3.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or &H8
        End If
        Dim filename As String = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim path As String = Form1.MyPath & "\" & filename
        If System.IO.File.Exists(path) = True Then
            System.IO.File.Delete(path)
        End If
        FileOpen(2, path, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FilePut(2, Mid(temp_selfil_line, 1, 204))
        FilePut(2, Form1.selfil_srch_relation(2))
        FilePut(2, Mid(temp_selfil_line, 206, 100))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(path)
    End Sub
End Class
