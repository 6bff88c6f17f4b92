''' <summary>
''' Scrolls the list on Form2 to a number typed by the user, then closes. Enter in the number box
''' and the Done button both run the same handler, which picks an index, scrolls to it and then
''' clears the highlight.
''' </summary>
Public Class Form5
    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            If num_goto.Value <> 0 Then
                ' Numbers above univers_data_max_tables are clamped to index
                ' univers_data_max_tables - 1.
                If num_goto.Value > UV925N75.Form2.univers_data_max_tables Then
                    UV925N75.Form2.ListBox1.SelectedIndex = UV925N75.Form2.univers_data_max_tables - 1
                Else
                    UV925N75.Form2.ListBox1.SelectedIndex = num_goto.Value - 1
                End If
            Else
                ' A value of 0 goes to the first entry.
                UV925N75.Form2.ListBox1.SelectedIndex = 0
            End If
            UV925N75.Form2.ListBox1.SelectedItem = CType(num_goto.Value - 1, Integer)
            ' For example, entering 3 makes row index 2 the first visible row.
            UV925N75.Form2.ListBox1.TopIndex = CType(num_goto.Value - 1, Integer)
            ' Clearing the selection leaves only the scroll position as the result, with no entry
            ' highlighted.
            UV925N75.Form2.ListBox1.ClearSelected()
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub num_goto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles num_goto.KeyPress
        'Two methods of selection have been implemented, 
        'so by hitting enter, the button_done_click rtn will handle it
        Try
            If e.KeyChar = Chr(Keys.Enter) Then
                ' Marking the key handled stops Enter from also reaching the box's default
                ' processing.
                e.Handled = True
                Button_Done.PerformClick()
            End If
        Catch ex As Exception
            MsgBox("Must be between 1 and 5000, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            ' Resetting to 0 means a later Done goes to the first entry.
            num_goto.Value = 0
            num_goto.Focus()
        End Try
    End Sub
End Class
