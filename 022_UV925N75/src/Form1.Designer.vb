<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button_Select = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 20)
        Me.Label1.Text = "System Utilities"
        Me.ListBox1.Location = New System.Drawing.Point(12, 32)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(260, 82)
        Me.ListBox1.TabIndex = 0
        Me.Button_Select.Location = New System.Drawing.Point(12, 124)
        Me.Button_Select.Name = "Button_Select"
        Me.Button_Select.Size = New System.Drawing.Size(60, 25)
        Me.Button_Select.TabIndex = 1
        Me.Button_Select.Text = "Select"
        Me.Button_Quit.Location = New System.Drawing.Point(212, 124)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(60, 25)
        Me.Button_Quit.TabIndex = 2
        Me.Button_Quit.Text = "Quit"
        Me.ClientSize = New System.Drawing.Size(284, 161)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Button_Select)
        Me.Controls.Add(Me.Button_Quit)
        Me.Name = "Form1"
        Me.Text = "Univers 925"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button_Select As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
End Class
