<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form12
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form12))
        Me.Button_From_Munis = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_Update = New System.Windows.Forms.Button
        Me.Button_To_Munis = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button_From_Munis
        '
        Me.Button_From_Munis.Location = New System.Drawing.Point(66, 500)
        Me.Button_From_Munis.Name = "Button_From_Munis"
        Me.Button_From_Munis.Size = New System.Drawing.Size(70, 25)
        Me.Button_From_Munis.TabIndex = 0
        Me.Button_From_Munis.Text = "From Munis"
        Me.Button_From_Munis.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(80, 25)
        Me.Button_Quit.TabIndex = 5
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(217, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 24)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Munis Utilities"
        '
        'Button_Update
        '
        Me.Button_Update.Location = New System.Drawing.Point(209, 500)
        Me.Button_Update.Name = "Button_Update"
        Me.Button_Update.Size = New System.Drawing.Size(80, 25)
        Me.Button_Update.TabIndex = 1
        Me.Button_Update.Text = "Update"
        Me.Button_Update.UseVisualStyleBackColor = True
        '
        'Button_To_Munis
        '
        Me.Button_To_Munis.Location = New System.Drawing.Point(352, 500)
        Me.Button_To_Munis.Name = "Button_To_Munis"
        Me.Button_To_Munis.Size = New System.Drawing.Size(80, 25)
        Me.Button_To_Munis.TabIndex = 3
        Me.Button_To_Munis.Text = "To Munis"
        Me.Button_To_Munis.UseVisualStyleBackColor = True
        '
        'Form12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_To_Munis)
        Me.Controls.Add(Me.Button_Update)
        Me.Controls.Add(Me.Button_From_Munis)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form12"
        Me.Text = "Univers 925"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_From_Munis As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Update As System.Windows.Forms.Button
    Friend WithEvents Button_To_Munis As System.Windows.Forms.Button
End Class
