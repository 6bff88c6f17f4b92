' Twenty Leave handlers, one each for Panel1_Textbox7 through Panel1_Textbox26, follow the same
' pattern to push an edited value out when the user leaves the box. Each handler compares the box
' text with its own hold_textboxN snapshot and does nothing more if the text is unchanged.
' Otherwise it puts the text in the shared update_live_data_text field and calls Update_Live_Data
' with the box's number (7 to 26). After that call it reads the shared failed_range_check flag to
' decide between two outcomes. On success it sets something_changed. On failure it marks the box
' red and lets the user either edit again or go back to the held value.
Imports System.Drawing.Printing
Imports System.Data.SqlTypes
Partial Public Class Form3
     Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Code "

    ''' <summary>
    ''' Leave handler for box 7, and the model for the other nineteen. Update_Live_Data takes only
    ''' an integer, so the text travels through the form-level update_live_data_text field, which
    ''' must be set before the call. The outcome comes back through failed_range_check rather than a
    ''' return value. Any change to that contract must be made the same way in all twenty handlers,
    ''' because each one hard-codes its own box, hold field and index.
    ''' </summary>
    Private Sub Panel1_Textbox7_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox7.Leave
        'want to update database on leave
        Try
            ' The colour is reset to white before anything else. A box left red by an earlier
            ' failed check therefore loses the red as soon as focus leaves it again, even when the
            ' handler then exits early.
            Panel1_Textbox7.BackColor = System.Drawing.Color.White

            ' If hold_textbox7 is "5" and the text is still "5", the handler stops here.
            ' Update_Live_Data is not called and something_changed stays as it was. Only text that
            ' differs from the snapshot reaches the update.
            If Panel1_Textbox7.Text = hold_textbox7 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox7.Text
            ' The index passed here is 7, which must match the box being read. Each copy of this
            ' handler passes its own box number, from 7 to 26.
            Call Update_Live_Data(7)

            ' failed_range_check is read straight after Update_Live_Data returns, and this code
            ' treats it as the result of that call.
            If failed_range_check = True Then
                ' The flag is cleared before the message box is shown. A leftover True would
                ' otherwise make the next handler to run report a range failure for its own box.
                failed_range_check = False
                Panel1_Textbox7.BackColor = System.Drawing.Color.Red
                ' MsgBoxStyle.OkCancel gives two choices. Cancel abandons the edit and OK keeps
                ' the typed text for correction.
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox7.BackColor = System.Drawing.Color.White
                    ' After Cancel the text is put back to hold_textbox7. The next Leave then
                    ' equals the snapshot and exits at the unchanged check, so no update call is
                    ' repeated for the restored value. something_changed is not set on this path.
                    Panel1_Textbox7.Text = hold_textbox7
                    Exit Sub
                Else
                    ' After OK, focus goes back to the box with the rejected text still in it.
                    ' That text still differs from hold_textbox7, so the next Leave sends it
                    ' through Update_Live_Data(7) again. This repeats until the check passes or
                    ' the user picks Cancel.
                    Panel1_Textbox7.Focus()
                    Exit Sub
                End If
            Else
                ' something_changed is set only on this path: the text differed from the snapshot
                ' and the range flag was not raised afterwards.
                something_changed = True
            End If
        Catch ex As Exception
            ' Any exception in the handler, including one thrown inside Update_Live_Data, is
            ' caught here. The handler name and the full exception text are shown, and the Leave
            ' then finishes normally.
            MsgBox("Panel1_Textbox7_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 8, the same sequence with hold_textbox8 as the snapshot and 8 as the
    ''' index given to Update_Live_Data.
    ''' </summary>
    Private Sub Panel1_Textbox8_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox8.Leave
        'want to update database on leave
        Try
            Panel1_Textbox8.BackColor = System.Drawing.Color.White

            ' With unchanged text the update is skipped, but the white reset above has already
            ' happened.
            If Panel1_Textbox8.Text = hold_textbox8 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox8.Text
            Call Update_Live_Data(8)

            ' This reads the same shared flag as every other handler, and it is cleared on the
            ' next line before the prompt.
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox8.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox8.BackColor = System.Drawing.Color.White
                    Panel1_Textbox8.Text = hold_textbox8
                    Exit Sub
                Else
                    Panel1_Textbox8.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox8_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 9. It compares with hold_textbox9 and passes index 9, so typing "12"
    ''' sets update_live_data_text to "12" and calls Update_Live_Data(9).
    ''' </summary>
    Private Sub Panel1_Textbox9_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox9.Leave
        'want to update database on leave
        Try
            Panel1_Textbox9.BackColor = System.Drawing.Color.White

            If Panel1_Textbox9.Text = hold_textbox9 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox9.Text
            Call Update_Live_Data(9)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox9.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox9.BackColor = System.Drawing.Color.White
                    ' Cancel puts back hold_textbox9. The red set just above is undone first, so
                    ' the box shows white with its held text.
                    Panel1_Textbox9.Text = hold_textbox9
                    Exit Sub
                Else
                    Panel1_Textbox9.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox9_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 10, with hold_textbox10 as the snapshot and index 10.
    ''' </summary>
    Private Sub Panel1_Textbox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox10.Leave
        'want to update database on leave
        Try
            Panel1_Textbox10.BackColor = System.Drawing.Color.White

            If Panel1_Textbox10.Text = hold_textbox10 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox10.Text
            Call Update_Live_Data(10)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox10.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox10.BackColor = System.Drawing.Color.White
                    Panel1_Textbox10.Text = hold_textbox10
                    Exit Sub
                Else
                    ' OK leaves the rejected text in place and returns focus, so the next Leave
                    ' retries the update for index 10.
                    Panel1_Textbox10.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox10_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 11, with hold_textbox11 as the snapshot and index 11.
    ''' </summary>
    Private Sub Panel1_Textbox11_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox11.Leave
        'want to update database on leave
        Try
            Panel1_Textbox11.BackColor = System.Drawing.Color.White

            If Panel1_Textbox11.Text = hold_textbox11 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox11.Text
            Call Update_Live_Data(11)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox11.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox11.BackColor = System.Drawing.Color.White
                    Panel1_Textbox11.Text = hold_textbox11
                    Exit Sub
                Else
                    Panel1_Textbox11.Focus()
                    Exit Sub
                End If
            Else
                ' Success marks the form as changed. The unchanged and failed paths leave
                ' something_changed alone.
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox11_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 12, with hold_textbox12 as the snapshot and index 12.
    ''' </summary>
    Private Sub Panel1_Textbox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox12.Leave
        'want to update database on leave
        Try
            Panel1_Textbox12.BackColor = System.Drawing.Color.White

            If Panel1_Textbox12.Text = hold_textbox12 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox12.Text
            Call Update_Live_Data(12)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox12.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox12.BackColor = System.Drawing.Color.White
                    Panel1_Textbox12.Text = hold_textbox12
                    Exit Sub
                Else
                    Panel1_Textbox12.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            ' The message names this handler, so a failure report identifies box 12.
            MsgBox("Panel1_Textbox12_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 13, with hold_textbox13 as the snapshot and index 13.
    ''' </summary>
    Private Sub Panel1_Textbox13_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox13.Leave
        'want to update database on leave
        Try
            Panel1_Textbox13.BackColor = System.Drawing.Color.White

            If Panel1_Textbox13.Text = hold_textbox13 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox13.Text
            Call Update_Live_Data(13)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox13.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox13.BackColor = System.Drawing.Color.White
                    Panel1_Textbox13.Text = hold_textbox13
                    Exit Sub
                Else
                    Panel1_Textbox13.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox13_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 14, with hold_textbox14 as the snapshot and index 14.
    ''' </summary>
    Private Sub Panel1_Textbox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox14.Leave
        'want to update database on leave
        Try
            Panel1_Textbox14.BackColor = System.Drawing.Color.White

            If Panel1_Textbox14.Text = hold_textbox14 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox14.Text
            Call Update_Live_Data(14)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox14.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox14.BackColor = System.Drawing.Color.White
                    ' Cancel restores hold_textbox14 without another update call. The restored
                    ' text matches the snapshot, so the next Leave exits early.
                    Panel1_Textbox14.Text = hold_textbox14
                    Exit Sub
                Else
                    Panel1_Textbox14.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox14_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 15, with hold_textbox15 as the snapshot and index 15.
    ''' </summary>
    Private Sub Panel1_Textbox15_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox15.Leave
        'want to update database on leave
        Try
            Panel1_Textbox15.BackColor = System.Drawing.Color.White

            If Panel1_Textbox15.Text = hold_textbox15 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox15.Text
            Call Update_Live_Data(15)

            If failed_range_check = True Then
                ' The flag is reset before the prompt, so a failure here cannot carry over into
                ' the next handler's check.
                failed_range_check = False
                Panel1_Textbox15.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox15.BackColor = System.Drawing.Color.White
                    Panel1_Textbox15.Text = hold_textbox15
                    Exit Sub
                Else
                    Panel1_Textbox15.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox15_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 16, with hold_textbox16 as the snapshot and index 16.
    ''' </summary>
    Private Sub Panel1_Textbox16_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox16.Leave
        'want to update database on leave
        Try
            Panel1_Textbox16.BackColor = System.Drawing.Color.White

            If Panel1_Textbox16.Text = hold_textbox16 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox16.Text
            Call Update_Live_Data(16)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox16.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox16.BackColor = System.Drawing.Color.White
                    Panel1_Textbox16.Text = hold_textbox16
                    Exit Sub
                Else
                    ' OK returns focus with the rejected text still present, and the red stays
                    ' until the next Leave resets it.
                    Panel1_Textbox16.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox16_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 17, with hold_textbox17 as the snapshot and index 17.
    ''' </summary>
    Private Sub Panel1_Textbox17_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox17.Leave
        'want to update database on leave
        Try
            Panel1_Textbox17.BackColor = System.Drawing.Color.White

            If Panel1_Textbox17.Text = hold_textbox17 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox17.Text
            ' The index 17 must match this box. Passing another box's number would route this text
            ' to that box's update.
            Call Update_Live_Data(17)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox17.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox17.BackColor = System.Drawing.Color.White
                    Panel1_Textbox17.Text = hold_textbox17
                    Exit Sub
                Else
                    Panel1_Textbox17.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox17_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 18, with hold_textbox18 as the snapshot and index 18.
    ''' </summary>
    Private Sub Panel1_Textbox18_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox18.Leave
        'want to update database on leave
        Try
            Panel1_Textbox18.BackColor = System.Drawing.Color.White

            If Panel1_Textbox18.Text = hold_textbox18 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox18.Text
            Call Update_Live_Data(18)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox18.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox18.BackColor = System.Drawing.Color.White
                    Panel1_Textbox18.Text = hold_textbox18
                    Exit Sub
                Else
                    Panel1_Textbox18.Focus()
                    Exit Sub
                End If
            Else
                ' Reached only when the text differed from hold_textbox18 and no range failure was
                ' flagged.
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox18_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 19, with hold_textbox19 as the snapshot and index 19.
    ''' </summary>
    Private Sub Panel1_Textbox19_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox19.Leave
        'want to update database on leave
        Try
            Panel1_Textbox19.BackColor = System.Drawing.Color.White

            ' Equal text ends the handler here, so no live update or change flag happens for box
            ' 19.
            If Panel1_Textbox19.Text = hold_textbox19 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox19.Text
            Call Update_Live_Data(19)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox19.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox19.BackColor = System.Drawing.Color.White
                    Panel1_Textbox19.Text = hold_textbox19
                    Exit Sub
                Else
                    Panel1_Textbox19.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox19_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 20, with hold_textbox20 as the snapshot and index 20.
    ''' </summary>
    Private Sub Panel1_Textbox20_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox20.Leave
        'want to update database on leave
        Try
            Panel1_Textbox20.BackColor = System.Drawing.Color.White

            If Panel1_Textbox20.Text = hold_textbox20 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox20.Text
            Call Update_Live_Data(20)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox20.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox20.BackColor = System.Drawing.Color.White
                    ' Cancel brings back the held value for box 20, and the white colour is set
                    ' just before.
                    Panel1_Textbox20.Text = hold_textbox20
                    Exit Sub
                Else
                    Panel1_Textbox20.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox20_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 21, with hold_textbox21 as the snapshot and index 21.
    ''' </summary>
    Private Sub Panel1_Textbox21_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox21.Leave
        'want to update database on leave
        Try
            Panel1_Textbox21.BackColor = System.Drawing.Color.White

            If Panel1_Textbox21.Text = hold_textbox21 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox21.Text
            Call Update_Live_Data(21)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox21.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox21.BackColor = System.Drawing.Color.White
                    Panel1_Textbox21.Text = hold_textbox21
                    Exit Sub
                Else
                    Panel1_Textbox21.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            ' The exception is reported with the box 21 handler name, and the Leave then
            ' completes.
            MsgBox("Panel1_Textbox21_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 22, with hold_textbox22 as the snapshot and index 22.
    ''' </summary>
    Private Sub Panel1_Textbox22_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox22.Leave
        'want to update database on leave
        Try
            Panel1_Textbox22.BackColor = System.Drawing.Color.White

            If Panel1_Textbox22.Text = hold_textbox22 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox22.Text
            Call Update_Live_Data(22)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox22.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox22.BackColor = System.Drawing.Color.White
                    Panel1_Textbox22.Text = hold_textbox22
                    Exit Sub
                Else
                    ' OK keeps the edit and returns focus, so leaving again re-sends the same text
                    ' to Update_Live_Data(22).
                    Panel1_Textbox22.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox22_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 23, with hold_textbox23 as the snapshot and index 23.
    ''' </summary>
    Private Sub Panel1_Textbox23_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox23.Leave
        'want to update database on leave
        Try
            Panel1_Textbox23.BackColor = System.Drawing.Color.White

            If Panel1_Textbox23.Text = hold_textbox23 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox23.Text
            Call Update_Live_Data(23)

            ' A True flag means the value is rejected for box 23. The flag is cleared first, then
            ' the box is marked and the user is prompted.
            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox23.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox23.BackColor = System.Drawing.Color.White
                    Panel1_Textbox23.Text = hold_textbox23
                    Exit Sub
                Else
                    Panel1_Textbox23.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox23_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 24, with hold_textbox24 as the snapshot and index 24.
    ''' </summary>
    Private Sub Panel1_Textbox24_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox24.Leave
        'want to update database on leave
        Try
            Panel1_Textbox24.BackColor = System.Drawing.Color.White

            If Panel1_Textbox24.Text = hold_textbox24 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox24.Text
            Call Update_Live_Data(24)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox24.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox24.BackColor = System.Drawing.Color.White
                    Panel1_Textbox24.Text = hold_textbox24
                    Exit Sub
                Else
                    Panel1_Textbox24.Focus()
                    Exit Sub
                End If
            Else
                ' Success for box 24 marks the form as changed.
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox24_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 25, with hold_textbox25 as the snapshot and index 25.
    ''' </summary>
    Private Sub Panel1_Textbox25_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox25.Leave
        'want to update database on leave
        Try
            Panel1_Textbox25.BackColor = System.Drawing.Color.White

            If Panel1_Textbox25.Text = hold_textbox25 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox25.Text
            Call Update_Live_Data(25)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox25.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox25.BackColor = System.Drawing.Color.White
                    ' Restoring hold_textbox25 makes the next Leave exit at the unchanged check.
                    Panel1_Textbox25.Text = hold_textbox25
                    Exit Sub
                Else
                    Panel1_Textbox25.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            MsgBox("Panel1_Textbox25_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Leave handler for box 26, the last in the series, with hold_textbox26 as the snapshot and
    ''' index 26.
    ''' </summary>
    Private Sub Panel1_Textbox26_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1_Textbox26.Leave
        'want to update database on leave
        Try
            Panel1_Textbox26.BackColor = System.Drawing.Color.White

            If Panel1_Textbox26.Text = hold_textbox26 Then Exit Sub
            'label_textbox_combination

            update_live_data_text = Panel1_Textbox26.Text
            ' Index 26 is the highest number passed to Update_Live_Data in this set.
            Call Update_Live_Data(26)

            If failed_range_check = True Then
                failed_range_check = False
                Panel1_Textbox26.BackColor = System.Drawing.Color.Red
                range_response = MsgBox("Data entered is outside of Range Check.  Please correct.", MsgBoxStyle.OkCancel)
                If range_response = MsgBoxResult.Cancel Then
                    Panel1_Textbox26.BackColor = System.Drawing.Color.White
                    Panel1_Textbox26.Text = hold_textbox26
                    Exit Sub
                Else
                    ' OK returns focus to box 26 with the rejected text, which is retried on the
                    ' next Leave.
                    Panel1_Textbox26.Focus()
                    Exit Sub
                End If
            Else
                something_changed = True
            End If
        Catch ex As Exception
            ' The message names this handler so a failure points to box 26.
            MsgBox("Panel1_Textbox26_Leave rtn failed: " & ex.ToString())
        End Try

    End Sub
#End Region

End Class
