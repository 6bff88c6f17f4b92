''' <summary>
''' Edits the start row and column that Form2orig holds, and drives Form2orig's done and insert
''' steps. Load copies Form2orig's start values into the two spinners, and each spinner writes back
''' on Leave. Done finishes and closes; Repeat finishes and then starts another insert; choosing Yes
''' to change type opens FormType modally.
''' </summary>
Public Class FormE

    Private Sub FormE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Fixed screen position in pixels, applied each time the form loads.
            Me.SetDesktopLocation(59, 385)

            rb_change_type_no.Checked = True

            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col

        Catch ex As Exception
            MsgBox("FormE_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            'process Form_Orig button done click
            Dim nn As Integer
            ' ud is saved before Process_Done_Logic and restored after it, so the selection below
            ' uses the value held before that call.
            nn = Form2orig.ud
            Form2orig.Process_Done_Logic()
            Form2orig.ud = nn

            ' ud counts from 1 and SelectedIndex from 0, so ud = 3 selects list index 2.
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1 'this simulates selecting the next one after the current existing word, namely the one just entered

            Form2orig.Process_Insert_Logic()
            ' Focus goes back to the row spinner, ready for the next entry.
            num_row.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            Form2orig.Process_Done_Logic()
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked Then
                FormType.ShowDialog()
                ' Type "E" keeps this dialog open and clears Yes, so picking Yes again raises
                ' CheckedChanged; any other type closes it.
                If Form2orig.which_type = "E" Then
                    rb_change_type_yes.Checked = False
                Else
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub num_row_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            ' Unchanged values exit early and leave something_changed as it was.
            If num_row.Value = Form2orig.ud_start_row Then Exit Sub
            ' Convert.ToInt16 throws OverflowException above 32767, which lands in the Catch
            ' below.
            Form2orig.ud_start_row = Convert.ToInt16(num_row.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            ' Same rule as the row spinner: only a real change sets something_changed.
            If num_col.Value = Form2orig.ud_start_col Then Exit Sub
            Form2orig.ud_start_col = Convert.ToInt16(num_col.Value)
            Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
