''' <summary>
''' Edits a Print Zero Values Mode step held by Form2orig: on load it reads the step's
''' three-character mode and its start row and column, and leaving a field or picking a mode writes
''' any differing value back and sets something_changed. Done and Repeat both call
''' chk_for_unchecked_srch_fields first, which reports through Form2orig.flash_error. They then
''' rebuild ud_data and run Process_Done_Logic. Repeat also restores the saved ud index, reselects
''' it in ListBox1 and runs Process_Insert_Logic. Choosing to change type opens FormType and closes
''' this form unless "Z" is chosen again.
''' </summary>
Public Class FormZ

    Public ud_data_zero As String

    Private Sub FormZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetDesktopLocation(59, 385)

            ' The prefix "Print Zero Values Mode " built by the buttons is 23 characters, so
            ' characters 24 to 26 are the mode code.
            ud_data_zero = Mid(Form2orig.ud_data, 24, 3)

            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col

            ' The yes handler acts only when its button becomes checked, so starting on no opens
            ' no dialog.
            rb_change_type_no.Checked = True

        Catch ex As Exception
            MsgBox("FormZ_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub cbo_zero_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_zero.SelectedValueChanged
        Try
            cbo_zero.BackColor = Color.White
            ' The code is the item text before its first space, e.g. "ABC text" gives "ABC"; only
            ' a code different from the trimmed stored one marks a change.
            If Mid(cbo_zero.SelectedItem.ToString, 1, InStr(cbo_zero.SelectedItem.ToString, " ") - 1) = Trim(ud_data_zero) Then
            Else
                ud_data_zero = Mid(cbo_zero.SelectedItem.ToString, 1, InStr(cbo_zero.SelectedItem.ToString, " ") - 1)
                Form2orig.something_changed = True
            End If

        Catch ex As Exception
            MsgBox("cbo_zero_SelectedValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub


    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            ' The index is restored after Process_Done_Logic, so the reselection and the insert
            ' use the entry that was current when the button was pressed.
            Dim sav_ud As Integer = Form2orig.ud

            Call chk_for_unchecked_srch_fields()
            If Form2orig.flash_error = True Then Exit Sub

            ' The text is 23 + 3 = 26 characters, matching the Mid(…, 24, 3) read on load.
            Dim FormZ_Ud As String = "Print Zero Values Mode " & Mid(cbo_zero.SelectedItem, 1, 3)
            Form2orig.ud_data = FormZ_Ud

            Call Form2orig.Process_Done_Logic()

            Form2orig.ud = sav_ud
            ' ud counts from 1 and SelectedIndex from 0, so ud 3 selects index 2.
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1

            Call Form2orig.Process_Insert_Logic()
            num_row.Focus()

        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            Call chk_for_unchecked_srch_fields()
            If Form2orig.flash_error = True Then Exit Sub

            Dim FormZ_Ud As String = "Print Zero Values Mode " & Mid(cbo_zero.SelectedItem, 1, 3)
            Form2orig.ud_data = FormZ_Ud

            Call Form2orig.Process_Done_Logic()
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub chk_for_unchecked_srch_fields()
        '*** Check for undefined Fields on form. Flag any **
        Dim err_count As Integer = 0

        Try
            ' The flag is reset on each call, so an earlier failure does not block a later valid
            ' attempt.
            Form2orig.flash_error = False
            If cbo_zero.SelectedItem = Nothing Then
                ' The red background stays until a selection, when cbo_zero_SelectedValueChanged
                ' sets it back to white.
                cbo_zero.BackColor = System.Drawing.Color.Red
                Form2orig.flash_error = True
                ' Only one field is checked, so err_count is 0 or 1 and selects the control to
                ' focus.
                If err_count = 0 Then err_count = 1
            End If

            If Form2orig.flash_error = True Then
                MsgBox("Must select a zero mode" & Chr(13) & "option before proceeding", MsgBoxStyle.Exclamation)
                Select Case err_count
                    Case 1 : cbo_zero.Focus()
                End Select
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked = True Then
                ' ShowDialog blocks until FormType closes, so which_type holds the new choice when
                ' it is read.
                FormType.ShowDialog()
                If Form2orig.which_type = "Z" Then
                    rb_change_type_yes.Checked = False
                    Exit Sub
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            If num_row.Value = Form2orig.ud_start_row Then
                Exit Sub
            Else
                ' Value is Decimal; Convert.ToInt16 throws above 32767, which the Catch reports.
                Form2orig.ud_start_row = Convert.ToInt16(num_row.Value)
                Form2orig.something_changed = True
            End If

        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            If num_col.Value = Form2orig.ud_start_col Then
                Exit Sub
            Else
                Form2orig.ud_start_col = Convert.ToInt16(num_col.Value)
                Form2orig.something_changed = True
            End If

        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
