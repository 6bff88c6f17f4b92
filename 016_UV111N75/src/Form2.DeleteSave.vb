' Handles the editing buttons and drag starts of Form2. It deletes one numbered field from Panel1,
' saves the edited layout, shows an info dialog, and starts drags from the first search combo box
' and from the numbered text boxes. The shared num_qd_current_field value links these pieces: each
' text box's MouseDown stores its own number there, and Button_Delete_Click later reads it to pick
' which text box and label to remove and which slot of ud_card_type and ud_item_nr to clear. In
' this file, something_changed is set by a delete and cleared only when a save passes its security
' and flash_error checks and Unload_Table returns without throwing. Every handler catches any
' exception and shows it in a message box instead of letting it escape.
Option Strict Off
Option Explicit On

Partial Public Class Form2
	''' <summary>
	''' Removes the text box and label pair whose number is the current field, then zeroes that slot
	''' in both layout arrays and marks the form as changed. Example: after Panel1_Textbox7 is
	''' pressed the value is 7, so Panel1_Textbox7 and Panel1_Label7 leave Panel1 and index 7 of
	''' each array becomes 0. The controls are only detached from Panel1, not disposed, so the same
	''' objects still exist on the form.
	''' </summary>
	Private Sub Button_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete.Click
		Try

            ' The value picks one of 38 fixed pairs. A value with no matching Case removes
            ' nothing, yet the array slots below are still cleared for it. A value outside the
            ' arrays' bounds throws, and the catch reports it before something_changed is set.
            Select Case num_qd_current_field.Value
                ' Deleting the same number twice finds the pair already gone from Panel1, so the
                ' second press only rewrites the zeros and sets the changed flag again.
                Case 1
                    Panel1.Controls.Remove(Panel1_Textbox1)
                    Panel1.Controls.Remove(Panel1_Label1)
                Case 2
                    Panel1.Controls.Remove(Panel1_Textbox2)
                    Panel1.Controls.Remove(Panel1_Label2)
                Case 3
                    Panel1.Controls.Remove(Panel1_Textbox3)
                    Panel1.Controls.Remove(Panel1_Label3)
                Case 4
                    Panel1.Controls.Remove(Panel1_Textbox4)
                    Panel1.Controls.Remove(Panel1_Label4)
                Case 5
                    Panel1.Controls.Remove(Panel1_Textbox5)
                    Panel1.Controls.Remove(Panel1_Label5)
                Case 6
                    Panel1.Controls.Remove(Panel1_Textbox6)
                    Panel1.Controls.Remove(Panel1_Label6)
                Case 7
                    Panel1.Controls.Remove(Panel1_Textbox7)
                    Panel1.Controls.Remove(Panel1_Label7)
                Case 8
                    Panel1.Controls.Remove(Panel1_Textbox8)
                    Panel1.Controls.Remove(Panel1_Label8)
                Case 9
                    Panel1.Controls.Remove(Panel1_Textbox9)
                    Panel1.Controls.Remove(Panel1_Label9)
                Case 10
                    Panel1.Controls.Remove(Panel1_Textbox10)
                    Panel1.Controls.Remove(Panel1_Label10)
                Case 11
                    Panel1.Controls.Remove(Panel1_Textbox11)
                    Panel1.Controls.Remove(Panel1_Label11)
                Case 12
                    Panel1.Controls.Remove(Panel1_Textbox12)
                    Panel1.Controls.Remove(Panel1_Label12)
                Case 13
                    Panel1.Controls.Remove(Panel1_Textbox13)
                    Panel1.Controls.Remove(Panel1_Label13)
                Case 14
                    Panel1.Controls.Remove(Panel1_Textbox14)
                    Panel1.Controls.Remove(Panel1_Label14)
                Case 15
                    Panel1.Controls.Remove(Panel1_Textbox15)
                    Panel1.Controls.Remove(Panel1_Label15)
                Case 16
                    Panel1.Controls.Remove(Panel1_Textbox16)
                    Panel1.Controls.Remove(Panel1_Label16)
                Case 17
                    Panel1.Controls.Remove(Panel1_Textbox17)
                    Panel1.Controls.Remove(Panel1_Label17)
                Case 18
                    Panel1.Controls.Remove(Panel1_Textbox18)
                    Panel1.Controls.Remove(Panel1_Label18)
                Case 19
                    Panel1.Controls.Remove(Panel1_Textbox19)
                    Panel1.Controls.Remove(Panel1_Label19)
                Case 20
                    Panel1.Controls.Remove(Panel1_Textbox20)
                    Panel1.Controls.Remove(Panel1_Label20)
                Case 21
                    Panel1.Controls.Remove(Panel1_Textbox21)
                    Panel1.Controls.Remove(Panel1_Label21)
                Case 22
                    Panel1.Controls.Remove(Panel1_Textbox22)
                    Panel1.Controls.Remove(Panel1_Label22)
                Case 23
                    Panel1.Controls.Remove(Panel1_Textbox23)
                    Panel1.Controls.Remove(Panel1_Label23)
                Case 24
                    Panel1.Controls.Remove(Panel1_Textbox24)
                    Panel1.Controls.Remove(Panel1_Label24)
                Case 25
                    Panel1.Controls.Remove(Panel1_Textbox25)
                    Panel1.Controls.Remove(Panel1_Label25)
                Case 26
                    Panel1.Controls.Remove(Panel1_Textbox26)
                    Panel1.Controls.Remove(Panel1_Label26)
                Case 27
                    Panel1.Controls.Remove(Panel1_Textbox27)
                    Panel1.Controls.Remove(Panel1_Label27)
                Case 28
                    Panel1.Controls.Remove(Panel1_Textbox28)
                    Panel1.Controls.Remove(Panel1_Label28)
                Case 29
                    Panel1.Controls.Remove(Panel1_Textbox29)
                    Panel1.Controls.Remove(Panel1_Label29)
                Case 30
                    Panel1.Controls.Remove(Panel1_Textbox30)
                    Panel1.Controls.Remove(Panel1_Label30)
                Case 31
                    Panel1.Controls.Remove(Panel1_Textbox31)
                    Panel1.Controls.Remove(Panel1_Label31)
                Case 32
                    Panel1.Controls.Remove(Panel1_Textbox32)
                    Panel1.Controls.Remove(Panel1_Label32)
                Case 33
                    Panel1.Controls.Remove(Panel1_Textbox33)
                    Panel1.Controls.Remove(Panel1_Label33)
                Case 34
                    Panel1.Controls.Remove(Panel1_Textbox34)
                    Panel1.Controls.Remove(Panel1_Label34)
                Case 35
                    Panel1.Controls.Remove(Panel1_Textbox35)
                    Panel1.Controls.Remove(Panel1_Label35)
                Case 36
                    Panel1.Controls.Remove(Panel1_Textbox36)
                    Panel1.Controls.Remove(Panel1_Label36)
                Case 37
                    Panel1.Controls.Remove(Panel1_Textbox37)
                    Panel1.Controls.Remove(Panel1_Label37)
                Case 38
                    Panel1.Controls.Remove(Panel1_Textbox38)
                    Panel1.Controls.Remove(Panel1_Label38)
            End Select
            ' The field leaves the saved layout too.
            ud_card_type(num_qd_current_field.Value) = 0
            ud_item_nr(num_qd_current_field.Value) = 0
            ' Flags unsaved edits; in this file only a completed run of Button_Save_Click clears
            ' it again.
            something_changed = True

        Catch ex As Exception
            ' The message carries the full exception text, and the handler then returns with
            ' whatever steps above had already run left in place.
            MsgBox("Button_Delete_Click rtn failed: " & ex.ToString)
        End Try
	End Sub

	''' <summary>
	''' Runs the security check, then the flash_error check, then Unload_Table. Only after all three
	''' pass does it tell the user the data is saved and clear something_changed. An exception from
	''' Unload_Table lands in the catch, so the success message is skipped and the form still counts
	''' as changed.
	''' </summary>
	Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
		Dim answer As Integer = 1
		Try
            ' The rights check runs only when security is switched on; with it off, every user
            ' reaches the save.
            If Form1.rtn.security_is_on = True Then
                ' Only the remainder after Mod 16 of each number is compared. Example: a user_rw
                ' of 35 gives 3 and a required value of 20 gives 4, so 3 < 4 and the save is
                ' refused; a user_rw of 36 gives 4 and passes, because an equal value is enough.
                If Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(24, 2) Mod 16 Then
                    MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If

			' A set flash_error stops the save with no message, so Unload_Table is not called and
			' something_changed keeps its value.
			If flash_error = True Then Exit Sub

			' The save itself is left to Unload_Table; the confirmation and flag reset below run
			' only if it returns without throwing.
			Unload_Table()

			MsgBox(Form1.display_program_name & " Data Saved")
			something_changed = False

		Catch ex As Exception
			MsgBox("Button_Save_Click rtn failed: " & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' ShowDialog is modal, so this handler waits until Dialog1 closes before the form is
	''' repainted.
	''' </summary>
	Private Sub Button_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Info.Click

		Try

			Dialog1.ShowDialog()
			' Refresh repaints the area the dialog covered at once, instead of waiting for the
			' next paint message.
			Me.Refresh()

		Catch ex As Exception
			MsgBox("Button_Info_Click rtn failed: " & ex.ToString)
		End Try
	End Sub
	''' <summary>
	''' Starts a drag from the first search combo box with its current text, after recording the
	''' selected item in hold_item_nr. A press with no selected item shows a warning, rebuilds the
	''' list through Populate_CBO_Srch_Item_Nr(1) and starts no drag.
	''' </summary>
	Private Sub cbo_srch_item_nr1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cbo_srch_item_nr1.MouseDown
		Try

            ' With Option Strict Off this comparison is late-bound. A press with no selected item
            ' takes this path, and the list is rebuilt before the user tries again.
            If cbo_srch_item_nr1.SelectedItem = Nothing Then
                MsgBox("You have changed information in the ComboBox." & vbCr & "Try Again.")
                Populate_CBO_Srch_Item_Nr(1)
                Exit Sub
            End If

            ' hold_item_nr is set before the drop-down test, so it is updated even when the press
            ' falls inside the open list.
            hold_item_nr = CType(cbo_srch_item_nr1.SelectedItem, String)

            ' While the list is open the press belongs to choosing an item, so no drag starts and
            ' list clicks do not turn into drags.
            If cbo_srch_item_nr1.DroppedDown = True Then Exit Sub
            ' The dragged data is the Text, which can differ from the SelectedItem stored in
            ' hold_item_nr. DoDragDrop does not return until the drop ends or is cancelled.
            cbo_srch_item_nr1.DoDragDrop(cbo_srch_item_nr1.Text, DragDropEffects.Copy Or DragDropEffects.Move)

		Catch ex As Exception
			MsgBox("cbo_srch_item_nr1_MouseDown rtn failed: " & ex.ToString)
		End Try
	End Sub
    ''' <summary>
    ''' Pressing a text box makes it the current field and starts a drag of its text.
    ''' Button_Delete_Click later uses the same number, so the last pressed box is the one Delete
    ''' removes. The nineteen handlers that follow repeat this, each with its own number.
    ''' </summary>
    Private Sub Panel1_Textbox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox1.MouseDown
        Try
            ' The number is stored before DoDragDrop because that call blocks until the drag ends,
            ' so anything that runs during the drag already sees the new current field.
            num_qd_current_field.Value = 1
            ' Copy Or Move lets the drop target accept either effect; the box's text is the whole
            ' payload.
            Panel1_Textbox1.DoDragDrop(Panel1_Textbox1.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            ' If starting the drag fails, the current field has already been updated, so a later
            ' Delete still targets this box.
            MsgBox("Panel1_Textbox1_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox2.MouseDown
        Try
            num_qd_current_field.Value = 2
            Panel1_Textbox2.DoDragDrop(Panel1_Textbox2.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox2_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox3.MouseDown
        Try
            num_qd_current_field.Value = 3
            Panel1_Textbox3.DoDragDrop(Panel1_Textbox3.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox3_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox4.MouseDown
        Try
            num_qd_current_field.Value = 4
            Panel1_Textbox4.DoDragDrop(Panel1_Textbox4.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox4_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox5.MouseDown
        Try
            num_qd_current_field.Value = 5
            Panel1_Textbox5.DoDragDrop(Panel1_Textbox5.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox5_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox6_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox6.MouseDown
        Try
            num_qd_current_field.Value = 6
            Panel1_Textbox6.DoDragDrop(Panel1_Textbox6.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox6_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox7_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox7.MouseDown
        Try
            num_qd_current_field.Value = 7
            Panel1_Textbox7.DoDragDrop(Panel1_Textbox7.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox7_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox8_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox8.MouseDown
        Try
            num_qd_current_field.Value = 8
            Panel1_Textbox8.DoDragDrop(Panel1_Textbox8.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox8_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox9.MouseDown
        Try
            num_qd_current_field.Value = 9
            Panel1_Textbox9.DoDragDrop(Panel1_Textbox9.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox9_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The value written here must match the Case in Button_Delete_Click that removes
    ''' Panel1_Textbox10 and Panel1_Label10. If the two drift apart, Delete removes the wrong pair.
    ''' </summary>
    Private Sub Panel1_Textbox10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox10.MouseDown
        Try
            num_qd_current_field.Value = 10
            Panel1_Textbox10.DoDragDrop(Panel1_Textbox10.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox10_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox11.MouseDown
        Try
            num_qd_current_field.Value = 11
            Panel1_Textbox11.DoDragDrop(Panel1_Textbox11.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox11_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox12_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox12.MouseDown
        Try
            num_qd_current_field.Value = 12
            Panel1_Textbox12.DoDragDrop(Panel1_Textbox12.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox12_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox13_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox13.MouseDown
        Try
            num_qd_current_field.Value = 13
            Panel1_Textbox13.DoDragDrop(Panel1_Textbox13.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox13_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox14_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox14.MouseDown
        Try
            num_qd_current_field.Value = 14
            Panel1_Textbox14.DoDragDrop(Panel1_Textbox14.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox14_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox15_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox15.MouseDown
        Try
            num_qd_current_field.Value = 15
            Panel1_Textbox15.DoDragDrop(Panel1_Textbox15.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox15_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox16_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox16.MouseDown
        Try
            num_qd_current_field.Value = 16
            Panel1_Textbox16.DoDragDrop(Panel1_Textbox16.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox16_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox17_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox17.MouseDown
        Try
            num_qd_current_field.Value = 17
            Panel1_Textbox17.DoDragDrop(Panel1_Textbox17.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox17_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox18_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox18.MouseDown
        Try
            num_qd_current_field.Value = 18
            Panel1_Textbox18.DoDragDrop(Panel1_Textbox18.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox18_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox19_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox19.MouseDown
        Try
            num_qd_current_field.Value = 19
            Panel1_Textbox19.DoDragDrop(Panel1_Textbox19.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox19_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Field 20 is the highest number any MouseDown handler here sets, while Button_Delete_Click
    ''' has cases up to 38.
    ''' </summary>
    Private Sub Panel1_Textbox20_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox20.MouseDown
        Try
            num_qd_current_field.Value = 20
            Panel1_Textbox20.DoDragDrop(Panel1_Textbox20.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox20_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
