Public Class FormC

    Public ud_data_constant As String

    Private Sub FormC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'controls whether it will popup at the optimal position each time
            Me.SetDesktopLocation(59, 385)

            ud_data_constant = RTrim(Form1.rtn.WipeOut(Form2orig.ud_data))
            txt_constant.Text = ud_data_constant

            rb_change_type_no.Checked = True

            ' A value outside 1..132 for the row or 1..999 for the column throws, which skips the
            ' column line and ends in the MsgBox.
            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col

        Catch ex As Exception
            MsgBox("FormC_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_constant_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_constant.Leave
        Try
            ' Compared against the trimmed copy so that leaving with the loaded text unchanged
            ' does not flag a change.
            If txt_constant.Text = RTrim(ud_data_constant) Then Exit Sub
            ud_data_constant = txt_constant.Text
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("txt_constant_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            'retains the pointing details, so user doesn't have to repoint and repaint
            Dim starting_ud As Integer = Form2orig.ud

            'recalculate though logic defined for Done button
            'save ud_data back into array and output to textbox (cannot click done w/o saving ud_data)
            Form2orig.ud_data = ud_data_constant
            Form2orig.Process_Done_Logic()
            ' Restored because Process_Done_Logic runs before the ListBox index is taken from ud,
            ' and the insert must target the entry the user was pointing at.
            Form2orig.ud = starting_ud

            '************************************************
            '8-2-07 added due to internal error
            'this section is is part of Repeat click logic

            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            'SelectIndexChanged may process activities that reset ud
            Form2orig.Process_Insert_Logic()
            '************************************************

            num_row.Focus()

        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            ' ud_data_constant only changes on txt_constant Leave, which fires as focus moves to
            ' this button, before Click runs.
            Form2orig.ud_data = ud_data_constant
            Form2orig.Process_Done_Logic()

            'close form 
            'closing forms causes hide and show events to fire that cause problems- do not simply remove- fix hide/show logic
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked Then
                FormType.ShowDialog()
                If Form2orig.which_type = "C" Then
                    ' Unchecking raises CheckedChanged again, but the Checked test makes that call
                    ' do nothing. Type C keeps this dialog open and any other type closes it.
                    rb_change_type_yes.Checked = False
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
            If num_row.Value = Form2orig.ud_start_row Then Exit Sub

            ' Both bounds fit in Int16 (row 1..132, col 1..999), so the conversion cannot
            ' overflow.
            Form2orig.ud_start_row = Convert.ToInt16(num_row.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            If num_col.Value = Form2orig.ud_start_col Then Exit Sub

            Form2orig.ud_start_col = Convert.ToInt16(num_col.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
