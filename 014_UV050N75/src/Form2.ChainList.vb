' A right click clears the chain list's selection, and picking an item copies its first three
' characters into the text box and hides the list.
Imports UniversRtns.INIfile
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_chain_to_table_entry As System.Windows.Forms.TextBox
    Friend WithEvents lb_chain As System.Windows.Forms.ListBox

    Private Sub lb_chain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lb_chain.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' If an item was selected, clearing it fires SelectedIndexChanged with index -1, which
            ' hides the list without copying.
            lb_chain.SelectedItem = Nothing
        End If
    End Sub

    Private Sub lb_chain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb_chain.SelectedIndexChanged
        If lb_chain.SelectedIndex >= 0 Then
            ' Mid is 1-based, so "ABC123" yields "ABC"; shorter items are copied whole.
            txt_chain_to_table_entry.Text = Mid(lb_chain.SelectedItem.ToString, 1, 3)
        End If
        lb_chain.Visible = False
    End Sub

End Class
