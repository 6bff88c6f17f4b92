''' <summary>
''' Lets the user pick an item type from a list and records it in shared fields on Form2orig.
''' Choosing a new entry stores the entry's first character in which_type and ud_item_type, closes
''' the form and sets something_changed. Cancel stores "x" in which_type and closes.
''' </summary>
Public Class FormType


    Private Sub FormType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)
            ' Starts with nothing selected, so the first click always raises a change; the handler
            ' ignores index -1.
            ListBox1.SelectedIndex = -1
        Catch exc As Exception
            MsgBox("FormType_Load rtn failed: " & exc.ToString)
        End Try
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Try
            Form2orig.which_type = "x"
            Me.Close()
        Catch exc As Exception
            MsgBox("Button_Cancel_Click rtn failed: " & exc.ToString)
        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            If ListBox1.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Picking the type already stored leaves the form open and does not set
            ' something_changed.
            If Form2orig.which_type = Mid(ListBox1.SelectedItem.ToString, 1, 1) Then
                Exit Sub
            End If
            Form2orig.which_type = Mid(ListBox1.SelectedItem.ToString, 1, 1)
            Form2orig.ud_item_type = Form2orig.which_type
            Me.Close()
            Form2orig.something_changed = True
        Catch exc As Exception
            MsgBox("ListBox1_SelectedIndexChanged rtn failed: " & exc.ToString)
        End Try
    End Sub


End Class
