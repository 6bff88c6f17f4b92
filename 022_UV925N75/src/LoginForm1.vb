''' <summary>
''' Asks for the finance system's password when the INI file holds none; OK hands it to
''' Form12.MunisPassword.
''' </summary>
Public Class LoginForm1
    Inherits Form
    ''' <summary>
    ''' Builds the dialog in code; the PasswordTextBox field initializer runs before this body, so
    ''' the box already exists when it is added.
    ''' </summary>
    Public Sub New()
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(110, 60)}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(190, 60)}
        Controls.Add(New Label With {.Text = "Password", .Location = New Point(12, 15), .AutoSize = True})
        Controls.Add(PasswordTextBox)
        Controls.Add(ok)
        Controls.Add(cancel)
        ' Enter and Esc act as OK and Cancel, and each button's DialogResult closes the dialog.
        AcceptButton = ok
        CancelButton = cancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(280, 95)
        Text = "Login"
    End Sub

    Friend WithEvents PasswordTextBox As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(80, 12), .Width = 185}

    Private Sub LoginForm1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only an OK close stores the text; Cancel or the title-bar close leaves MunisPassword
        ' unchanged.
        If DialogResult = DialogResult.OK Then Form12.MunisPassword = PasswordTextBox.Text
    End Sub
End Class
