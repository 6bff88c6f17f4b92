Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the first character of the row 5 card type list. A rejected choice puts the
    ''' selection back to the stored type. An accepted one rewrites row 5 of temp_selfil_line
    ''' through a temporary binary file: the record is written out with the new type byte and 32
    ''' blank characters spliced in at positions 268 to 300, read back into temp_selfil_line, and
    ''' the row 5 values in Form1 are then reloaded from it.
    ''' </summary>
    Private Sub lb_srch_card_type5_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim temp_filename As String

        ' The file name ends in lsn as three digits; lsn 7 gives ".007".
        temp_filename = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim temp_file_nr As String
        Dim selfil_srch_card_type_wijz As Boolean
        Dim selfil_srch_item_nr_wijz As Boolean
        Dim selfil_srch_condition_wijz As Boolean
        Dim selfil_srch_relation_wijz As Boolean
        Dim selfil_srch_string_wijz As Boolean

        ' The card type is the first character of the list item.
        selfil_srch_card_type_wijz = CBool(validate_lb_srch_card_type(CStr(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1))))
        ' A false result from validate_lb_srch_card_type leaves temp_selfil_line and the Form1
        ' arrays untouched.
        If selfil_srch_card_type_wijz = False Then
            ' The stored card type byte of row 5 (array index 4) is used directly as the list
            ' index, so a stored type 3 reselects the fourth list item.
            lb_srch_card_type5.SetSelected(CInt(Form1.selfil_srch_card_type(4)), True)
        Else
            ' Set as soon as the type is accepted, before the record is rewritten.
            something_changed = True
            ' Called with 5, the row number, before any part of the record is rewritten.
            Call Populate_lb_srch_item_nr(5)
            ' Type "0" blanks the row: its type byte becomes 0, and item number, condition,
            ' relation and string are overwritten with the first 32 characters of empty_srch_line.
            If CStr(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1)) = "0" Then
                ' Every handler here builds this same path from Form1.MyPath, temp_file_095 and
                ' lsn, so they all share one scratch file per lsn value.
                temp_file_nr = Form1.MyPath & "\" & temp_filename
                ' The file is deleted first so it holds only the bytes written below.
                If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
                ' File number 2 is used by every handler here, so it must be closed before another
                ' handler opens it.
                FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                ' The parts written must total 305 bytes: 267 + 1 + 32 + 5. That keeps every later
                ' field at its fixed position.
                FilePut(2, Mid(temp_selfil_line, 1, 267))
                Dim srch_card_type As Byte
                srch_card_type = CByte(CStr(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1)))
                ' Written as a raw byte, so position 268 holds the value itself and not the digit
                ' character.
                FilePut(2, srch_card_type)
                ' These 32 characters cover item number, condition and relation (one each) plus
                ' the 29-character string.
                FilePut(2, Mid(empty_srch_line, 1, 32))
                ' Positions 301 to 305 come after row 5's 33-byte block (268 to 300) and are
                ' copied through unchanged.
                FilePut(2, Mid(temp_selfil_line, 301, 5))
                ' Binary positions start at 1; this rewinds so the spliced record is read back.
                Seek(2, 1)
                ' FileGet fills a string up to its current length, so temp_selfil_line must
                ' already be 305 characters long.
                FileGet(2, temp_selfil_line)
                FileClose(2)
                ' Once read back, temp_selfil_line is the only copy of the new record, so the
                ' scratch file is removed.
                System.IO.File.Delete(temp_file_nr)
                Dim lijn As Object
                ' The loop runs once, for lijn = 4, the zero-based index of row 5; lijn is an
                ' Object, so the offsets are computed late-bound.
                For lijn = 4 To 4
                    ' For row 5 the offsets give 4 * 33 + 136 = 268 for card type, then 269 item
                    ' number, 270 condition, 271 relation, and 272 to 300 for the 29-character
                    ' string.
                    Form1.selfil_srch_card_type(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 136, 1)))
                    Form1.selfil_srch_item_nr(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 137, 1)))
                    Form1.selfil_srch_condition(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 138, 1)))
                    Form1.selfil_srch_relation(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 139, 1)))
                    Form1.selfil_srch_string(lijn) = Mid(temp_selfil_line, (lijn * 33) + 140, 29)
                Next lijn
                ' The row 5 inputs are cleared so they match the blanked fields of the record.
                lb_srch_item_nr5.SelectedItem = Nothing
                lb_srch_condition5.SelectedItem = Nothing
                lb_srch_relation5.SelectedItem = Nothing
                txt_srch_string5.Text = Nothing
                lb_srch_line5.SelectedItem = Nothing
            Else
                ' For any other type the card type list is made visible, and the splice below runs
                ' when the stored byte differs from the selected digit.
                lb_srch_card_type5.Visible = True
            End If

            ' Asc of the stored character returns the raw byte, which is compared with the
            ' selected digit. After the "0" branch the byte is already 0, so this block is skipped
            ' for type "0".
            If CDbl(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1)) <> Asc(Mid(temp_selfil_line, 268, 1)) Then
                ' For a non-zero type the record gets the selected type byte at 268 and blank
                ' characters at 269 to 300, as in the "0" branch; choosing "3" over a stored 1
                ' writes byte 3 and clears the old item number, condition, relation and string.
                temp_file_nr = Form1.MyPath & "\" & temp_filename
                If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
                FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FilePut(2, Mid(temp_selfil_line, 1, 267))
                Dim srch_card_type As Byte
                srch_card_type = CByte(CStr(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1)))
                FilePut(2, srch_card_type)
                FilePut(2, Mid(empty_srch_line, 1, 32))
                FilePut(2, Mid(temp_selfil_line, 301, 5))
                Seek(2, 1)
                FileGet(2, temp_selfil_line)
                FileClose(2)
                System.IO.File.Delete(temp_file_nr)

                ' Reloads row 5's values in Form1 from the rewritten record, then clears the row 5
                ' inputs.
                Dim lijn As Object
                For lijn = 4 To 4
                    Form1.selfil_srch_card_type(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 136, 1)))
                    Form1.selfil_srch_item_nr(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 137, 1)))
                    Form1.selfil_srch_condition(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 138, 1)))
                    Form1.selfil_srch_relation(lijn) = CByte(Asc(Mid(temp_selfil_line, (lijn * 33) + 139, 1)))
                    Form1.selfil_srch_string(lijn) = Mid(temp_selfil_line, (lijn * 33) + 140, 29)
                Next lijn
                lb_srch_item_nr5.SelectedItem = Nothing
                lb_srch_condition5.SelectedItem = Nothing
                lb_srch_relation5.SelectedItem = Nothing
                txt_srch_string5.Text = Nothing
                lb_srch_line5.SelectedItem = Nothing

                ' The splice is run again with the same selected type and the same 32 blank
                ' characters, so positions 268 to 300 end with the same bytes as after the first
                ' pass.
                temp_file_nr = Form1.MyPath & "\" & temp_filename
                If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
                FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FilePut(2, Mid(temp_selfil_line, 1, 267))
                ' srch_card_type is the variable declared earlier in this block.
                srch_card_type = CByte(CStr(Mid(lb_srch_card_type5.SelectedItem.ToString, 1, 1)))
                FilePut(2, srch_card_type)
                FilePut(2, Mid(empty_srch_line, 1, 32))
                FilePut(2, Mid(temp_selfil_line, 301, 5))
                Seek(2, 1)
                FileGet(2, temp_selfil_line)
                FileClose(2)
                System.IO.File.Delete(temp_file_nr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enlarges item list 1 and hides the item lists of rows 2 to 5 while it is enlarged;
    ''' small_lb_srch_item_nr1 undoes both.
    ''' </summary>
    Public Sub big_lb_srch_item_nr1()
        ' The card type beside the list is greyed while the list is enlarged.
        lb_srch_card_type1.BackColor = Color.LightGray
        ' Enlarged from one row (18) to 180 pixels.
        lb_srch_item_nr1.Height = 180
        ' Only the Focus call has an effect; the result of Equals is discarded.
        lb_srch_item_nr1.Focus.Equals(True)
        'zet tweede helft hier onzichtbaar
        lb_srch_item_nr2.Visible = False
        lb_srch_item_nr3.Visible = False
        lb_srch_item_nr4.Visible = False
        lb_srch_item_nr5.Visible = False
    End Sub

    ''' <summary>
    ''' Shrinks list 1 back to one 18-pixel row; its location is not reset because
    ''' big_lb_srch_item_nr1 does not move it.
    ''' </summary>
    Public Sub small_lb_srch_item_nr1()
        lb_srch_card_type1.BackColor = Color.White
        lb_srch_item_nr1.Height = 18
        ' An item list is shown again only if its line has a card type other than index 0.
        If lb_srch_card_type2.SelectedIndex <> 0 Then
            lb_srch_item_nr2.Visible = True
        End If
        If lb_srch_card_type3.SelectedIndex <> 0 Then
            lb_srch_item_nr3.Visible = True
        End If
        If lb_srch_card_type4.SelectedIndex <> 0 Then
            lb_srch_item_nr4.Visible = True
        End If
        If lb_srch_card_type5.SelectedIndex <> 0 Then
            lb_srch_item_nr5.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A click shrinks the list first and then moves the pointer to a fixed screen point.
    ''' </summary>
    Private Sub lb_srch_item_nr1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.Click
        Call small_lb_srch_item_nr1()

        Dim gap_x As Object
        ' The pointer moves to screen point (290, 300), whatever its start and wherever the form
        ' sits. For example, from (500, 420): gap_x = -210 and gap_y = 120, so the result is (290,
        ' 300).
        gap_x = 290 - Cursor.Position.X

        Dim gap_y As Object
        ' gap_y has the opposite sign from gap_x, which is why it is subtracted on the next line.
        gap_y = Cursor.Position.Y - 300
        ' gap_x and gap_y are Object, so the sums are late-bound; Cursor.Position is read again
        ' here, so X becomes 290 and Y becomes 300.
        Cursor.Position = New Point(Cursor.Position.X + gap_x, Cursor.Position.Y - gap_y)
    End Sub

    ''' <summary>
    ''' Enter, GotFocus and MouseHover all enlarge the list; only LostFocus and Click shrink it.
    ''' </summary>
    Private Sub lb_srch_item_nr1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.Enter
        Call big_lb_srch_item_nr1()
    End Sub

    ''' <summary>
    ''' Focus inside big_lb_srch_item_nr1 can raise Enter and GotFocus when the list did not yet
    ''' have focus, so the method may run more than once; it only sets fixed values, so each repeat
    ''' leaves the same state.
    ''' </summary>
    Private Sub lb_srch_item_nr1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.GotFocus
        Call big_lb_srch_item_nr1()
    End Sub

    Private Sub lb_srch_item_nr1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.LostFocus
        Call small_lb_srch_item_nr1()
        ' This scrolls the selected item to the top, so the one-row list shows it. The same
        ' happens on MouseLeave.
        lb_srch_item_nr1.TopIndex = lb_srch_item_nr1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Because big_lb_srch_item_nr1 calls Focus, hovering over the list also moves the keyboard
    ''' focus to it.
    ''' </summary>
    Private Sub lb_srch_item_nr1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.MouseHover
        Call big_lb_srch_item_nr1()
    End Sub

    ''' <summary>
    ''' Leaving with the pointer does not shrink the list; it stays enlarged until focus leaves or
    ''' an item is clicked.
    ''' </summary>
    Private Sub lb_srch_item_nr1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.MouseLeave
        lb_srch_item_nr1.TopIndex = lb_srch_item_nr1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Stores the chosen row 1 item number in Form1 and splices the same byte into temp_selfil_line
    ''' at position 137 (0 * 33 + 137), again by writing and rereading the scratch file.
    ''' </summary>
    Private Sub lb_srch_item_nr1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr1.SelectedValueChanged
        Dim temp_filename As String

        ' The flag and white background are set before the empty-selection check, so clearing the
        ' list also marks the form as changed.
        something_changed = True
        lb_srch_item_nr1.BackColor = Color.White
        If lb_srch_item_nr1.SelectedItem = Nothing Then 'doet zich voor bij Form1.selected_item is Nothing in begin
            Exit Sub 'neem dan vorige waarde 
        End If
        ' The item number is the text before the first space of the item. Every item needs a space
        ' and a number from 0 to 255.
        Form1.selfil_srch_item_nr(0) = CByte(CStr(Mid(lb_srch_item_nr1.SelectedItem.ToString, 1, InStr(lb_srch_item_nr1.SelectedItem.ToString, " ") - 1)))
        temp_filename = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")

        Dim temp_file_nr As String = Form1.MyPath & "\" & temp_filename
        If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
        FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        ' 136 + 1 + 168 = 305 bytes. The new byte lands at position 137, and positions 138 to 305
        ' follow unchanged.
        FilePut(2, Mid(temp_selfil_line, 1, 136))
        FilePut(2, Form1.selfil_srch_item_nr(0))
        ' Mid from 138 for 168 characters ends at 305, so temp_selfil_line must already be at
        ' least that long.
        FilePut(2, Mid(temp_selfil_line, 138, 168))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(temp_file_nr)

    End Sub

    ''' <summary>
    ''' Row 2 version of big_lb_srch_item_nr1: the list also moves up, and list 1 is hidden as well.
    ''' </summary>
    Public Sub big_lb_srch_item_nr2()
        lb_srch_card_type2.BackColor = Color.LightGray
        ' While enlarged, rows 2 to 4 move up to y 36 so the 180-pixel list fits.
        lb_srch_item_nr2.Location = New Point(84, 36)
        lb_srch_item_nr2.Height = 180
        lb_srch_item_nr2.Focus.Equals(True)
        lb_srch_item_nr1.Visible = False
        lb_srch_item_nr3.Visible = False
        lb_srch_item_nr4.Visible = False
        lb_srch_item_nr5.Visible = False
    End Sub

    ''' <summary>
    ''' List 1 is shown again without a check; only the lists below row 2 depend on their card type.
    ''' </summary>
    Public Sub small_lb_srch_item_nr2()
        lb_srch_card_type2.BackColor = Color.White
        ' The rows are 36 pixels apart: row 2 at 72, row 3 at 108, row 4 at 144.
        lb_srch_item_nr2.Location = New Point(84, 72)
        lb_srch_item_nr2.Height = 18
        lb_srch_item_nr1.Visible = True
        If lb_srch_card_type3.SelectedIndex <> 0 Then
            lb_srch_item_nr3.Visible = True
        End If
        If lb_srch_card_type4.SelectedIndex <> 0 Then
            lb_srch_item_nr4.Visible = True
        End If
        If lb_srch_card_type5.SelectedIndex <> 0 Then
            lb_srch_item_nr5.Visible = True
        End If
    End Sub

    Private Sub lb_srch_item_nr2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.Click
        Call small_lb_srch_item_nr2()
        Dim gap_x As Object
        gap_x = 290 - Cursor.Position.X
        Dim gap_y As Object
        ' The target y of each row is 36 pixels below the previous one: 300, 336, 372, 408.
        gap_y = Cursor.Position.Y - 336
        ' For example, from (500, 400): gap_x = -210 and gap_y = 64, so the pointer ends at (290,
        ' 336).
        Cursor.Position = New Point(Cursor.Position.X + gap_x, Cursor.Position.Y - gap_y)
    End Sub

    Private Sub lb_srch_item_nr2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.Enter
        Call big_lb_srch_item_nr2()
    End Sub

    Private Sub lb_srch_item_nr2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.GotFocus
        Call big_lb_srch_item_nr2()
    End Sub

    Private Sub lb_srch_item_nr2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.LostFocus
        ' Shrinks the list and scrolls its selection into the single visible row.
        Call small_lb_srch_item_nr2()
        lb_srch_item_nr2.TopIndex = lb_srch_item_nr2.SelectedIndex
    End Sub

    Private Sub lb_srch_item_nr2_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.MouseHover
        Call big_lb_srch_item_nr2()
    End Sub

    Private Sub lb_srch_item_nr2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.MouseLeave
        lb_srch_item_nr2.TopIndex = lb_srch_item_nr2.SelectedIndex
    End Sub

    ''' <summary>
    ''' Row 2 counterpart of the row 1 handler: the item number goes to array index 1 and to
    ''' position 170 (1 * 33 + 137).
    ''' </summary>
    Private Sub lb_srch_item_nr2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr2.SelectedValueChanged
        Dim temp_filename As String
        Dim temp_file_nr As String

        something_changed = True
        lb_srch_item_nr2.BackColor = Color.White
        If lb_srch_item_nr2.SelectedItem = Nothing Then 'doet zich voor bij Form1.selected_item is Nothing in begin
            Exit Sub 'neem dan vorige waarde 
        End If
        Form1.selfil_srch_item_nr(1) = CByte(CStr(Mid(lb_srch_item_nr2.SelectedItem.ToString, 1, InStr(lb_srch_item_nr2.SelectedItem.ToString, " ") - 1)))
        temp_filename = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        temp_file_nr = Form1.MyPath & "\" & temp_filename
        If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
        FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        ' 169 + 1 + 135 = 305 bytes, so positions 171 to 305 stay in place.
        FilePut(2, Mid(temp_selfil_line, 1, 169))
        FilePut(2, Form1.selfil_srch_item_nr(1))
        FilePut(2, Mid(temp_selfil_line, 171, 135))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(temp_file_nr)
    End Sub

    ''' <summary>
    ''' Row 3 version; lists 1, 2, 4 and 5 are hidden while list 3 is enlarged at y 36.
    ''' </summary>
    Public Sub big_lb_srch_item_nr3()
        lb_srch_card_type3.BackColor = Color.LightGray
        lb_srch_item_nr3.Location = New Point(84, 36)
        lb_srch_item_nr3.Height = 180
        lb_srch_item_nr3.Focus.Equals(True)
        lb_srch_item_nr1.Visible = False
        lb_srch_item_nr2.Visible = False
        lb_srch_item_nr4.Visible = False
        lb_srch_item_nr5.Visible = False
    End Sub

    ''' <summary>
    ''' Lists 1 and 2 above are shown again without a check; lists 4 and 5 only when their card type
    ''' index is not 0.
    ''' </summary>
    Public Sub small_lb_srch_item_nr3()
        lb_srch_card_type3.BackColor = Color.White
        ' Row 3's resting place, 36 pixels below row 2.
        lb_srch_item_nr3.Location = New Point(84, 108)
        lb_srch_item_nr3.Height = 18
        lb_srch_item_nr1.Visible = True
        lb_srch_item_nr2.Visible = True
        If lb_srch_card_type4.SelectedIndex <> 0 Then
            lb_srch_item_nr4.Visible = True
        End If
        If lb_srch_card_type5.SelectedIndex <> 0 Then
            lb_srch_item_nr5.Visible = True
        End If
    End Sub

    Private Sub lb_srch_item_nr3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.Click
        Call small_lb_srch_item_nr3()
        Dim gap_x As Object
        gap_x = 290 - Cursor.Position.X
        Dim gap_y As Object
        ' The target is (290, 372); from y 400, gap_y = 28, and the new y is 400 - 28 = 372.
        gap_y = Cursor.Position.Y - 372
        Cursor.Position = New Point(Cursor.Position.X + gap_x, Cursor.Position.Y - gap_y)
    End Sub

    Private Sub lb_srch_item_nr3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.Enter
        Call big_lb_srch_item_nr3()
    End Sub

    Private Sub lb_srch_item_nr3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.GotFocus
        Call big_lb_srch_item_nr3()
    End Sub

    Private Sub lb_srch_item_nr3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.LostFocus
        Call small_lb_srch_item_nr3()
        lb_srch_item_nr3.TopIndex = lb_srch_item_nr3.SelectedIndex
    End Sub

    Private Sub lb_srch_item_nr3_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.MouseHover
        Call big_lb_srch_item_nr3()
    End Sub

    Private Sub lb_srch_item_nr3_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.MouseLeave
        lb_srch_item_nr3.TopIndex = lb_srch_item_nr3.SelectedIndex
    End Sub

    ''' <summary>
    ''' Row 3 version: array index 2, with the byte written at position 203 (2 * 33 + 137).
    ''' </summary>
    Private Sub lb_srch_item_nr3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_item_nr3.SelectedValueChanged
        Dim temp_filename As String
        Dim temp_file_nr As String

        something_changed = True
        lb_srch_item_nr3.BackColor = Color.White
        If lb_srch_item_nr3.SelectedItem = Nothing Then 'doet zich voor bij Form1.selected_item is Nothing in begin
            Exit Sub 'neem dan vorige waarde 
        End If
        Form1.selfil_srch_item_nr(2) = CByte(CStr(Mid(lb_srch_item_nr3.SelectedItem.ToString, 1, InStr(lb_srch_item_nr3.SelectedItem.ToString, " ") - 1)))
        temp_filename = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        temp_file_nr = Form1.MyPath & "\" & temp_filename
        If System.IO.File.Exists(temp_file_nr) Then System.IO.File.Delete(temp_file_nr)
        FileOpen(2, temp_file_nr, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        ' 202 + 1 + 102 = 305 bytes, so the string and all later fields keep their positions.
        FilePut(2, Mid(temp_selfil_line, 1, 202))
        FilePut(2, Form1.selfil_srch_item_nr(2))
        FilePut(2, Mid(temp_selfil_line, 204, 102))
        Seek(2, 1)
        FileGet(2, temp_selfil_line)
        FileClose(2)
        System.IO.File.Delete(temp_file_nr)
    End Sub

    ''' <summary>
    ''' Row 4 version; every other item list, including row 5, is hidden while list 4 is enlarged.
    ''' </summary>
    Public Sub big_lb_srch_item_nr4()
        lb_srch_card_type4.BackColor = Color.LightGray
        lb_srch_item_nr4.Location = New Point(84, 36)
        lb_srch_item_nr4.Height = 180
        lb_srch_item_nr4.Focus.Equals(True)
        lb_srch_item_nr1.Visible = False
        lb_srch_item_nr3.Visible = False
        lb_srch_item_nr2.Visible = False
        lb_srch_item_nr5.Visible = False
    End Sub

    ''' <summary>
    ''' Rows 1 to 3 are shown again without a check; only row 5 depends on its card type index.
    ''' </summary>
    Public Sub small_lb_srch_item_nr4()
        lb_srch_card_type4.BackColor = Color.White
        ' Row 4's resting place, 36 pixels below row 3.
        lb_srch_item_nr4.Location = New Point(84, 144)
        lb_srch_item_nr4.Height = 18
        lb_srch_item_nr1.Visible = True
        lb_srch_item_nr3.Visible = True
        lb_srch_item_nr2.Visible = True
        If lb_srch_card_type5.SelectedIndex <> 0 Then
            lb_srch_item_nr5.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the row 1 to 3 handlers, the row 4 handlers carry no Handles clause, so they run only
    ''' when attached with AddHandler.
    ''' </summary>
    Private Sub lb_srch_item_nr4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call small_lb_srch_item_nr4()

        Dim gap_x As Object
        gap_x = 290 - Cursor.Position.X
        Dim gap_y As Object
        ' The target is (290, 408), the row 4 point in the 36-pixel sequence.
        gap_y = Cursor.Position.Y - 408
        Cursor.Position = New Point(Cursor.Position.X + gap_x, Cursor.Position.Y - gap_y)

    End Sub

    Private Sub lb_srch_item_nr4_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Call big_lb_srch_item_nr4()
    End Sub

    Private Sub lb_srch_item_nr4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Call big_lb_srch_item_nr4()
    End Sub

    Private Sub lb_srch_item_nr4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shrinks list 4 and then scrolls its selection into the single visible row.
        Call small_lb_srch_item_nr4()
        lb_srch_item_nr4.TopIndex = lb_srch_item_nr4.SelectedIndex
    End Sub

    Private Sub lb_srch_item_nr4_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call big_lb_srch_item_nr4()
    End Sub

    ''' <summary>
    ''' As with the other rows, leaving with the pointer only scrolls the list and does not shrink
    ''' it.
    ''' </summary>
    Private Sub lb_srch_item_nr4_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_srch_item_nr4.TopIndex = lb_srch_item_nr4.SelectedIndex
    End Sub
End Class
