''' <summary>
''' Modal prompt for the F command: the reply goes in txt_response, OK or Cancel closes it.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Dialog1
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_response As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Also the form's AcceptButton, so pressing Enter closes the dialog with DialogResult.OK.
    ''' </summary>
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    ''' <summary>
    ''' Escape triggers this button, returning DialogResult.Cancel.
    ''' </summary>
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.txt_response = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.txt_response.SetBounds(12, 12, 300, 20)
        Me.OK_Button.SetBounds(156, 44, 75, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Cancel_Button.SetBounds(237, 44, 75, 23)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(324, 79)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txt_response, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "Dialog1"
        Me.Text = "Enter a Value"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
