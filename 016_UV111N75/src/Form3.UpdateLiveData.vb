' Leave handlers for text boxes 27 through 38 each pass an edited value to Update_Live_Data.
' Update_Live_Data checks the value against per-field limits held on Form2 and, if it passes,
' writes it into the Form1 record buffer at that field's position and size. The handlers and
' Update_Live_Data share form-level state: update_live_data_text carries the value in,
' failed_range_check carries the verdict back, and something_changed marks an accepted edit. A
' handler must set update_live_data_text before the call and read failed_range_check straight
' after it. Text equal to the box's hold value skips the whole path, and a failed value can be
' retried (focus kept) or cancelled (hold value restored).
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The box is reset to white first, so a red mark from an earlier failure clears each time
    ''' focus leaves, before the value is judged again.
    ''' </summary>
    Private Sub Panel1_Textbox27_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox27.Leave
        Try
            Panel1_Textbox27.BackColor = Color.White
            ' When the text still equals hold_textbox27, nothing is checked or written and
            ' something_changed is left alone. After a Cancel restores that value, the next Leave
            ' also ends here.
            If Panel1_Textbox27.Text = hold_textbox27 Then Exit Sub
            ' Update_Live_Data takes no text argument and reads only this form-level field, so it
            ' must be filled before the call.
            update_live_data_text = Panel1_Textbox27.Text
            Call Update_Live_Data(27)
            ' Update_Live_Data also sets failed_range_check in its exception handler, so a value
            ' that cannot be converted (for example, too large for its field type) also lands here
            ' with the range message.
            If failed_range_check = True Then
                ' Cleared at once because Update_Live_Data can return early, when the Save button
                ' is hidden or the card type is zero, without touching the flag. A True left over
                ' here would then be read as a failure by the next box.
                failed_range_check = False
                Panel1_Textbox27.BackColor = Color.Red
                ' The value is not written on this path, so the record buffer still holds the old
                ' value whichever button is pressed.
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox27.BackColor = Color.White
                    ' Putting hold_textbox27 back makes the next Leave match at the top and exit
                    ' without a check.
                    Panel1_Textbox27.Text = hold_textbox27
                Else
                    ' The rejected text stays in the box, and leaving again runs the whole check
                    ' once more.
                    Panel1_Textbox27.Focus()
                End If
            Else
                ' Also reached when Update_Live_Data returned without writing (Save hidden, card
                ' type zero, empty buffer), since those paths report no failure.
                something_changed = True
            End If
        Catch ex As Exception
            ' Any exception is shown to the user instead of leaving the Leave event.
            MsgBox("Panel1_Textbox27_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 28, hold_textbox28 and field index 28.
    ''' </summary>
    Private Sub Panel1_Textbox28_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox28.Leave
        Try
            Panel1_Textbox28.BackColor = Color.White
            If Panel1_Textbox28.Text = hold_textbox28 Then Exit Sub
            update_live_data_text = Panel1_Textbox28.Text
            Call Update_Live_Data(28)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox28.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox28.BackColor = Color.White
                    Panel1_Textbox28.Text = hold_textbox28
                Else
                    Panel1_Textbox28.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox28_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 29, hold_textbox29 and field index 29.
    ''' </summary>
    Private Sub Panel1_Textbox29_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox29.Leave
        Try
            Panel1_Textbox29.BackColor = Color.White
            If Panel1_Textbox29.Text = hold_textbox29 Then Exit Sub
            update_live_data_text = Panel1_Textbox29.Text
            Call Update_Live_Data(29)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox29.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox29.BackColor = Color.White
                    Panel1_Textbox29.Text = hold_textbox29
                Else
                    Panel1_Textbox29.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox29_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 30, hold_textbox30 and field index 30.
    ''' </summary>
    Private Sub Panel1_Textbox30_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox30.Leave
        Try
            Panel1_Textbox30.BackColor = Color.White
            If Panel1_Textbox30.Text = hold_textbox30 Then Exit Sub
            update_live_data_text = Panel1_Textbox30.Text
            Call Update_Live_Data(30)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox30.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox30.BackColor = Color.White
                    Panel1_Textbox30.Text = hold_textbox30
                Else
                    Panel1_Textbox30.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox30_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 31, hold_textbox31 and field index 31.
    ''' </summary>
    Private Sub Panel1_Textbox31_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox31.Leave
        Try
            Panel1_Textbox31.BackColor = Color.White
            If Panel1_Textbox31.Text = hold_textbox31 Then Exit Sub
            update_live_data_text = Panel1_Textbox31.Text
            Call Update_Live_Data(31)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox31.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox31.BackColor = Color.White
                    Panel1_Textbox31.Text = hold_textbox31
                Else
                    Panel1_Textbox31.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox31_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 32, hold_textbox32 and field index 32.
    ''' </summary>
    Private Sub Panel1_Textbox32_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox32.Leave
        Try
            Panel1_Textbox32.BackColor = Color.White
            If Panel1_Textbox32.Text = hold_textbox32 Then Exit Sub
            update_live_data_text = Panel1_Textbox32.Text
            Call Update_Live_Data(32)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox32.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox32.BackColor = Color.White
                    Panel1_Textbox32.Text = hold_textbox32
                Else
                    Panel1_Textbox32.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox32_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 33, hold_textbox33 and field index 33.
    ''' </summary>
    Private Sub Panel1_Textbox33_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox33.Leave
        Try
            Panel1_Textbox33.BackColor = Color.White
            If Panel1_Textbox33.Text = hold_textbox33 Then Exit Sub
            update_live_data_text = Panel1_Textbox33.Text
            Call Update_Live_Data(33)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox33.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox33.BackColor = Color.White
                    Panel1_Textbox33.Text = hold_textbox33
                Else
                    Panel1_Textbox33.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox33_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 34, hold_textbox34 and field index 34.
    ''' </summary>
    Private Sub Panel1_Textbox34_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox34.Leave
        Try
            Panel1_Textbox34.BackColor = Color.White
            If Panel1_Textbox34.Text = hold_textbox34 Then Exit Sub
            update_live_data_text = Panel1_Textbox34.Text
            Call Update_Live_Data(34)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox34.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox34.BackColor = Color.White
                    Panel1_Textbox34.Text = hold_textbox34
                Else
                    Panel1_Textbox34.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox34_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 35, hold_textbox35 and field index 35.
    ''' </summary>
    Private Sub Panel1_Textbox35_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox35.Leave
        Try
            Panel1_Textbox35.BackColor = Color.White
            If Panel1_Textbox35.Text = hold_textbox35 Then Exit Sub
            update_live_data_text = Panel1_Textbox35.Text
            Call Update_Live_Data(35)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox35.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox35.BackColor = Color.White
                    Panel1_Textbox35.Text = hold_textbox35
                Else
                    Panel1_Textbox35.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox35_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 36, hold_textbox36 and field index 36.
    ''' </summary>
    Private Sub Panel1_Textbox36_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox36.Leave
        Try
            Panel1_Textbox36.BackColor = Color.White
            If Panel1_Textbox36.Text = hold_textbox36 Then Exit Sub
            update_live_data_text = Panel1_Textbox36.Text
            Call Update_Live_Data(36)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox36.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox36.BackColor = Color.White
                    Panel1_Textbox36.Text = hold_textbox36
                Else
                    Panel1_Textbox36.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox36_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 37, hold_textbox37 and field index 37.
    ''' </summary>
    Private Sub Panel1_Textbox37_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox37.Leave
        Try
            Panel1_Textbox37.BackColor = Color.White
            If Panel1_Textbox37.Text = hold_textbox37 Then Exit Sub
            update_live_data_text = Panel1_Textbox37.Text
            Call Update_Live_Data(37)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox37.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox37.BackColor = Color.White
                    Panel1_Textbox37.Text = hold_textbox37
                Else
                    Panel1_Textbox37.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox37_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as Panel1_Textbox27_Leave, using box 38, hold_textbox38 and field index 38.
    ''' </summary>
    Private Sub Panel1_Textbox38_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1_Textbox38.Leave
        Try
            Panel1_Textbox38.BackColor = Color.White
            If Panel1_Textbox38.Text = hold_textbox38 Then Exit Sub
            update_live_data_text = Panel1_Textbox38.Text
            Call Update_Live_Data(38)
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox38.BackColor = Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox38.BackColor = Color.White
                    Panel1_Textbox38.Text = hold_textbox38
                Else
                    Panel1_Textbox38.Focus()
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox38_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' which_textbox indexes the Form2 ud_* arrays, which give the card, item and limits for that
    ''' box. The result comes back only through failed_range_check and the changed Form1.rtn.DBuf
    ''' entry, not as a return value.
    ''' </summary>
    Public Sub Update_Live_Data(ByVal which_textbox)
        Try
            ' With the Save button hidden, nothing is checked or written and failed_range_check
            ' keeps whatever value it had.
            If Button_Save.Visible = False Then Exit Sub
            ' A card type of zero counts as False and skips the range check and the write for this field.
            If Form2.ud_card_type(which_textbox) Then
                ' which_card and which_item are form-level fields. Card and item numbers are
                ' 1-based: the nf_* tables are indexed with minus one, while DBuf is indexed by
                ' the card number as is.
                which_card = Form2.ud_card_type(which_textbox)
                which_item = Form2.ud_item_nr(which_textbox)
                ' Reset here so that only this call's range test decides the outcome.
                failed_range_check = False
                Dim range_low, range_high As String
                range_low = Form2.ud_range_low(which_textbox)
                range_high = Form2.ud_range_high(which_textbox)
                ' The limits apply only when a low bound is set; the high bound is tested only
                ' after the low bound passes.
                ' A numeric item compares as a number: with range 1-100, 20 passes and 1000 fails.
                Dim numeric As Boolean = Form1.nf_type(which_card - 1, which_item - 1) <> btrnet.Cnst.FT.ALPHA AndAlso IsNumeric(update_live_data_text)
                If Form2.ud_range_low(which_textbox) <> Nothing Then
                    ' When numeric is False the bounds compare as text. For an alpha field with
                    ' range A to M, K passes and Z fails. Non-numeric text typed into a numeric
                    ' field also takes this path and may pass, only to fail at conversion further
                    ' down.
                    If If(numeric, Val(update_live_data_text) >= Val(range_low), update_live_data_text >= range_low) Then
                        If If(numeric, Val(update_live_data_text) <= Val(range_high), update_live_data_text <= range_high) Then

                        Else
                            ' Both failure branches only raise the flag; the write below is
                            ' skipped by the check that follows.
                            failed_range_check = True
                        End If
                    Else
                        failed_range_check = True
                    End If
                End If
            Else
                Exit Sub
            End If
            ' A failed value leaves DBuf untouched, so the card buffer keeps its earlier contents.
            If failed_range_check = True Then Exit Sub
            ' This return and an unlisted type code below both leave failed_range_check False, so
            ' the caller counts the edit as accepted even though nothing was written.
            If Form1.rtn.DBuf(which_card) = Nothing Then Exit Sub 'so that when starting up the GUI doesn't update the records
            ' The type code from Form1.nf_type picks how the text is turned into characters. Codes
            ' other than 1, 2, 3, 4, 5, 7 and 9 match no Case and write nothing.
            Select Case Form1.nf_type(which_card - 1, which_item - 1)
                Case 1 'string
                    ' Trailing spaces are trimmed, then the text and the field size go to
                    ' Pad_With_Nulls. The Mid statement replaces no more characters than the new
                    ' text holds, so a shorter text would leave old characters at the end of the
                    ' field.
                    update_live_data_text = RTrim(update_live_data_text)
                    update_live_data_text = Form1.rtn.Pad_With_Nulls(update_live_data_text, Form1.nf_size(which_card - 1, which_item - 1))
                    ' The Mid statement's start position is 1-based and it never changes the
                    ' buffer's length. Only nf_size characters from nf_pos onward are replaced, so
                    ' the fields around it stay intact.
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = update_live_data_text
                Case 2 'short integer
                    ' CShort accepts only -32768 to 32767. With a range of 1 to 50000, 40000
                    ' passes the range check but overflows here and goes to the Catch.
                    temp_integer_string = Form1.rtn.Convert_Integer_to_String(CShort(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = temp_integer_string
                Case 3 'single
                    ' CSng and CDbl throw on non-numeric text, which also ends in the Catch and is
                    ' reported as a range failure.
                    temp_single_string = Form1.rtn.Convert_Single_to_String(CSng(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = temp_single_string
                Case 4 'double
                    temp_double_string = Form1.rtn.Convert_Double_to_String(CDbl(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = temp_double_string
                Case 5, 7 'BOOLEAN and BYTE
                    ' CByte takes 0 to 255, and Chr then makes the single character written into
                    ' the field; 256 or a negative number overflows to the Catch.
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = Chr(CByte(update_live_data_text))
                Case 9 'true integer(4 bytes)
                    ' CInt limits the value to the 32-bit signed range before it goes to
                    ' Convert_True_Integer_to_String.
                    temp_true_integer_string = Form1.rtn.Convert_True_Integer_to_String(CInt(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)) = temp_true_integer_string
            End Select
        Catch ex As Exception
            MsgBox("Update_Live_Data rtn failed: " & ex.ToString)
            ' Set after the message so that the calling Leave handler also shows the range prompt
            ' and a red box. The conversion failure then blocks the edit the same way an
            ' out-of-range value does.
            failed_range_check = True
        End Try
    End Sub
End Class
