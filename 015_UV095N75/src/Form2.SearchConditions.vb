' Event handlers for the search-condition lists: item-number lists 4 and 5, condition lists 1 to 5
' and relation lists 1 to 4. Each selection handler sets something_changed, stores the chosen
' value in Form1's shared selfil_srch arrays and splices it into temp_selfil_line at a fixed
' position. The splice writes the record to a temporary binary file in three or four pieces, reads
' it back and deletes the file. Condition and relation handlers share the 8 bit of the same
' selfil_srch_relation entry. List 5 grows and shrinks through big_lb_srch_item_nr5 and
' small_lb_srch_item_nr5, called from its focus, hover and click events.
#Region "Imports statements"
Imports System.IO
#End Region

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

#Region "Private variables"
#End Region
#Region "Public variables"
#End Region
#Region "Listbox methods"
    ''' <summary>
    ''' Stores the item number chosen in list 4 in Form1.selfil_srch_item_nr(3) and writes it into
    ''' record position 236 of temp_selfil_line.
    ''' </summary>
    Private Sub lb_srch_item_nr4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        ' The change flag and white background are set even when the selection is empty, before
        ' the early exit below.
        something_changed = True

        lb_srch_item_nr4.BackColor = Color.White

        ' With no selection, neither the shared array nor the record is touched.
        If lb_srch_item_nr4.SelectedItem = Nothing Then
            Exit Sub
        End If

        ' Takes the text before the first space, so an entry "12 ABC" gives "12"; the list text is
        ' expected to start with the number followed by a space.
        Form1.selfil_srch_item_nr(3) = Mid(lb_srch_item_nr4.SelectedItem.ToString, 1, InStr(lb_srch_item_nr4.SelectedItem.ToString, " ") - 1)

        ' The temporary name is temp_file_095 plus lsn padded to three digits, so lsn 7 gives the
        ' extension ".007".
        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        ' Deleting any leftover file first means the binary file holds only the bytes written
        ' below.
        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        ' File number 2 must be free here, because FileOpen fails if that number is already open.
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' The three pieces cover 235 + 1 + 69 = 305 positions, so a 305-character record keeps its
        ' length with position 236 replaced.
        FilePut(2, Mid(temp_selfil_line, 1, 235))   'Ab Byte 1 bis Byte 235
        FilePut(2, Form1.selfil_srch_item_nr(3))    'Byte 236 ist die Karten-Artikelnummer
        FilePut(2, Mid(temp_selfil_line, 237, 69))  'Ab Byte 237 bis Ende 
        ' Binary-mode positions are 1-based, so this rewinds to the start of the spliced record.
        Seek(2, 1)
        ' FileGet fills the string with as many characters as temp_selfil_line currently has, so
        ' the record length is unchanged as long as the written value took exactly one position.
        FileGet(2, temp_selfil_line)
        FileClose(2)

        ' The file exists only for the splice and is removed once the record is back in memory.
        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Enlarges list 5 to 180 pixels high at y 36 and marks its card-type list gray;
    ''' small_lb_srch_item_nr5 undoes every one of these changes.
    ''' </summary>
    Public Sub big_lb_srch_item_nr5()

        lb_srch_card_type5.BackColor = Color.LightGray

        lb_srch_item_nr5.Location = New System.Drawing.Point(84, 36)
        lb_srch_item_nr5.Height = 180

        ' Gives the list keyboard focus so that a later LostFocus shrinks it again; the Boolean
        ' comparison on the result has no effect.
        lb_srch_item_nr5.Focus().Equals(True)

        ' Lists 1 to 4 are hidden while the enlarged list fills the area, and are shown again by
        ' small_lb_srch_item_nr5.
        lb_srch_item_nr1.Visible = False
        lb_srch_item_nr3.Visible = False
        lb_srch_item_nr4.Visible = False
        lb_srch_item_nr2.Visible = False
    End Sub

    ''' <summary>
    ''' Restores list 5 to its 36-pixel strip at y 180 and shows lists 1 to 4 again.
    ''' </summary>
    Public Sub small_lb_srch_item_nr5()
        lb_srch_card_type5.BackColor = Color.White

        lb_srch_item_nr5.Location = New System.Drawing.Point(84, 180)
        lb_srch_item_nr5.Height = 36

        lb_srch_item_nr1.Visible = True
        lb_srch_item_nr3.Visible = True
        lb_srch_item_nr4.Visible = True
        lb_srch_item_nr2.Visible = True
    End Sub

    ''' <summary>
    ''' After a click the list collapses and the mouse pointer is moved to a fixed screen point.
    ''' </summary>
    Private Sub lb_srch_item_nr5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim distx As Object
        Dim disty As Object

        small_lb_srch_item_nr5()

        ' The offsets cancel the current position: X + (290 − X) = 290 and Y − (Y − 444) = 444, so
        ' the pointer always lands at screen point (290, 444).
        distx = 290 - Cursor.Position.X
        disty = Cursor.Position.Y - 444

        Cursor.Position = New System.Drawing.Point(Cursor.Position.X + distx, Cursor.Position.Y - disty)

    End Sub

    ''' <summary>
    ''' Enter, GotFocus and MouseHover all enlarge the list; repeated calls only set the same values
    ''' again.
    ''' </summary>
    Private Sub lb_srch_item_nr5_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub

    Private Sub lb_srch_item_nr5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub

    Private Sub lb_srch_item_nr5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        small_lb_srch_item_nr5()
    End Sub

    Private Sub lb_srch_item_nr5_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        big_lb_srch_item_nr5()
    End Sub

    ''' <summary>
    ''' Leaving with the mouse does not collapse the list; only a click or losing focus does.
    ''' </summary>
    Private Sub lb_srch_item_nr5_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Same splice as for list 4, but the item number from list 5 goes to
    ''' Form1.selfil_srch_item_nr(4) and record position 269.
    ''' </summary>
    Private Sub lb_srch_item_nr5_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_item_nr5.BackColor = Color.White

        If lb_srch_item_nr5.SelectedItem = Nothing Then
            Exit Sub
        End If

        ' Same rule as list 4: the text before the first space is the number.
        Form1.selfil_srch_item_nr(4) = Mid(lb_srch_item_nr5.SelectedItem.ToString, 1, InStr(lb_srch_item_nr5.SelectedItem.ToString, " ") - 1)

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' The pieces are 268 + 1 + 36 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 268))   'Ab Byte 1 bis Byte 268
        FilePut(2, Form1.selfil_srch_item_nr(4))    'Byte 269 ist die Karten-Artikelnummer
        FilePut(2, Mid(temp_selfil_line, 270, 36))  'Ab Byte 270 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Stores condition 1 at record position 138 and the updated relation 1 value at position 139.
    ''' </summary>
    Private Sub lb_srch_condition1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_condition1.BackColor = Color.White

        If lb_srch_condition1.SelectedItem = Nothing Then
            Exit Sub
        End If

        ' SelectedIndex.ToString + 1 is evaluated as a number, so index 0 gives condition 1 and
        ' index 2 gives condition 3.
        Form1.selfil_srch_condition(0) = lb_srch_condition1.SelectedIndex.ToString + 1

        ' Only condition 2 sets the 8 bit of the relation value; every other condition clears it
        ' with And 7, which keeps only the low three bits. For example, 13 And 7 gives 5, and 5 Or
        ' 8 gives 13.
        If Form1.selfil_srch_condition(0) = 1 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And 7
        ElseIf Form1.selfil_srch_condition(0) = 2 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) Or 8
        Else
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And 7
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Condition and relation are written side by side: 137 + 1 + 1 + 166 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 137))   'Ab Byte 1 bis Byte 137
        FilePut(2, Form1.selfil_srch_condition(0))  'Byte 138 ist die Condition 1
        FilePut(2, Form1.selfil_srch_relation(0))   'Byte 139 ist die Relation 1 + Condition 2
        FilePut(2, Mid(temp_selfil_line, 140, 166)) 'Ab Byte 140 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as condition 1, for slot 1 of the arrays and record positions 171 and 172.
    ''' </summary>
    Private Sub lb_srch_condition2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_condition2.BackColor = Color.White

        If lb_srch_condition2.SelectedItem = Nothing Then
            Exit Sub
        End If

        ' Index plus one, as for condition 1.
        Form1.selfil_srch_condition(1) = lb_srch_condition2.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(1) = 1 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And 7
        ElseIf Form1.selfil_srch_condition(1) = 2 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) Or 8
        Else
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And 7
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 170 + 1 + 1 + 133 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 170))   'Ab Byte 1 bis Byte 170
        FilePut(2, Form1.selfil_srch_condition(1))  'Byte 171 ist die Condition 2
        FilePut(2, Form1.selfil_srch_relation(1))   'Byte 172 ist die Relation 2 + Condition 3
        FilePut(2, Mid(temp_selfil_line, 173, 133)) 'Ab Byte 173 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as condition 1, for slot 2 and record positions 204 and 205.
    ''' </summary>
    Private Sub lb_srch_condition3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_condition3.BackColor = Color.White

        If lb_srch_condition3.SelectedItem = Nothing Then
            Exit Sub
        End If

        Form1.selfil_srch_condition(2) = lb_srch_condition3.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(2) = 1 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And 7
        ElseIf Form1.selfil_srch_condition(2) = 2 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or 8
        Else
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And 7
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 203 + 1 + 1 + 100 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 203))   'Ab Byte 1 bis Byte 203
        FilePut(2, Form1.selfil_srch_condition(2))  'Byte 204 ist die Condition 3
        FilePut(2, Form1.selfil_srch_relation(2))   'Byte 205 ist die Relation 3 + Condition 4
        FilePut(2, Mid(temp_selfil_line, 206, 100)) 'Ab Byte 206 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as condition 1, for slot 3 and record positions 237 and 238.
    ''' </summary>
    Private Sub lb_srch_condition4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_condition4.BackColor = Color.White

        If lb_srch_condition4.SelectedItem = Nothing Then
            Exit Sub
        End If

        Form1.selfil_srch_condition(3) = lb_srch_condition4.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(3) = 1 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And 7
        ElseIf Form1.selfil_srch_condition(3) = 2 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or 8
        Else
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And 7
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 236 + 1 + 1 + 67 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 236))   'Ab Byte 1 bis Byte 236
        FilePut(2, Form1.selfil_srch_condition(3))  'Byte 237 ist die Condition 4
        FilePut(2, Form1.selfil_srch_relation(3))   'Byte 238 ist die Relation 4 + Condition 5
        FilePut(2, Mid(temp_selfil_line, 239, 67))  'Ab Byte 239 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as condition 1, for slot 4 and record positions 270 and 271.
    ''' </summary>
    Private Sub lb_srch_condition5_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_condition5.BackColor = Color.White

        If lb_srch_condition5.SelectedItem = Nothing Then
            Exit Sub
        End If

        Form1.selfil_srch_condition(4) = lb_srch_condition5.SelectedIndex.ToString + 1

        If Form1.selfil_srch_condition(4) = 1 Then
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And 7
        ElseIf Form1.selfil_srch_condition(4) = 2 Then
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) Or 8
        Else
            Form1.selfil_srch_relation(4) = Form1.selfil_srch_relation(4) And 7
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 269 + 1 + 1 + 34 = 305 positions; position 271 holds relation 5.
        FilePut(2, Mid(temp_selfil_line, 1, 269))   'Ab Byte 1 bis Byte 269
        FilePut(2, Form1.selfil_srch_condition(4))  'Byte 270 ist die Condition 5
        FilePut(2, Form1.selfil_srch_relation(4))   'Byte 271 ist die Relation 5
        FilePut(2, Mid(temp_selfil_line, 272, 34))  'Ab Byte 272 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Updates only the 8 bit of relation 1 and rewrites record position 139, keeping the condition
    ''' byte at 138.
    ''' </summary>
    Private Sub lb_srch_relation1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_relation1.BackColor = Color.White

        ' Index 0 clears the 8 bit and any higher index sets it. With no selection, SelectedIndex
        ' is −1, so the value stays as it is, but the record is still rewritten.
        If lb_srch_relation1.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) And 7
        ElseIf lb_srch_relation1.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(0) = Form1.selfil_srch_relation(0) Or 8
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 138 + 1 + 166 = 305 positions, the same layout the condition 1 handler
        ' writes.
        FilePut(2, Mid(temp_selfil_line, 1, 138))   'Ab Byte 1 bis Byte 138
        FilePut(2, Form1.selfil_srch_relation(0))   'Byte 139 ist die Relation 1 + Condition 2
        FilePut(2, Mid(temp_selfil_line, 140, 166)) 'Ab Byte 140 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as relation 1, for slot 1 and record position 172.
    ''' </summary>
    Private Sub lb_srch_relation2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_relation2.BackColor = Color.White

        If lb_srch_relation2.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) And 7
        ElseIf lb_srch_relation2.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(1) = Form1.selfil_srch_relation(1) Or 8
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 171 + 1 + 133 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 171))   'Ab Byte 1 bis Byte 171
        FilePut(2, Form1.selfil_srch_relation(1))   'Byte 172 ist die Relation 2 + Condition 3
        FilePut(2, Mid(temp_selfil_line, 173, 133)) 'Ab Byte 173 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as relation 1, for slot 2 and record position 205.
    ''' </summary>
    Private Sub lb_srch_relation3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_relation3.BackColor = Color.White

        If lb_srch_relation3.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) And 7
        ElseIf lb_srch_relation3.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(2) = Form1.selfil_srch_relation(2) Or 8
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 204 + 1 + 100 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 204))   'Ab Byte 1 bis Byte 204
        FilePut(2, Form1.selfil_srch_relation(2))   'Byte 205 ist die Relation 3 + Condition 4
        FilePut(2, Mid(temp_selfil_line, 206, 100)) 'Ab Byte 206 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

    ''' <summary>
    ''' Same as relation 1, for slot 3 and record position 238.
    ''' </summary>
    Private Sub lb_srch_relation4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim temp_file As String, MyFile1 As String

        something_changed = True

        lb_srch_relation4.BackColor = Color.White

        If lb_srch_relation4.SelectedIndex = 0 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) And 7
        ElseIf lb_srch_relation4.SelectedIndex > 0 Then
            Form1.selfil_srch_relation(3) = Form1.selfil_srch_relation(3) Or 8
        End If

        temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        MyFile1 = Form1.MyPath & "\" & temp_file

        If (File.Exists(MyFile1) = True) Then
            File.Delete(MyFile1)
        End If
        FileOpen(2, MyFile1, OpenMode.Binary)
        ' Pieces are 237 + 1 + 67 = 305 positions.
        FilePut(2, Mid(temp_selfil_line, 1, 237))   'Ab Byte 1 bis Byte 237
        FilePut(2, Form1.selfil_srch_relation(3))   'Byte 238 ist die Relation 4 + Condition 5
        FilePut(2, Mid(temp_selfil_line, 239, 67))  'Ab Byte 239 bis Ende 
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)

        File.Delete(MyFile1)
    End Sub

#End Region

End Class
