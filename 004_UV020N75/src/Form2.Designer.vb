<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button_Modify = New System.Windows.Forms.Button
        Me.Button_Save = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.GB_Edit = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt_name = New System.Windows.Forms.TextBox
        Me.txt_type = New System.Windows.Forms.TextBox
        Me.txt_size = New System.Windows.Forms.TextBox
        Me.txt_position = New System.Windows.Forms.TextBox
        Me.txt_segment = New System.Windows.Forms.TextBox
        Me.txt_levels = New System.Windows.Forms.TextBox
        Me.txt_format = New System.Windows.Forms.TextBox
        Me.Button_Done = New System.Windows.Forms.Button
        Me.GB_Edit.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(180, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Factor Editor"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "   #  NAME                  TYPE SIZE  POS  SEG LEVELS FORMAT"
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(22, 56)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(580, 340)
        Me.ListBox1.TabIndex = 0
        '
        'GB_Edit
        '
        Me.GB_Edit.Controls.Add(Me.Label3)
        Me.GB_Edit.Controls.Add(Me.txt_name)
        Me.GB_Edit.Controls.Add(Me.txt_type)
        Me.GB_Edit.Controls.Add(Me.txt_size)
        Me.GB_Edit.Controls.Add(Me.txt_position)
        Me.GB_Edit.Controls.Add(Me.txt_segment)
        Me.GB_Edit.Controls.Add(Me.txt_levels)
        Me.GB_Edit.Controls.Add(Me.txt_format)
        Me.GB_Edit.Controls.Add(Me.Button_Done)
        Me.GB_Edit.Location = New System.Drawing.Point(22, 410)
        Me.GB_Edit.Name = "GB_Edit"
        Me.GB_Edit.Size = New System.Drawing.Size(580, 70)
        Me.GB_Edit.TabIndex = 1
        Me.GB_Edit.TabStop = False
        Me.GB_Edit.Text = "Factor"
        Me.GB_Edit.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Name                            Type   Size   Pos    Seg    Levels Format"
        '
        'txt_name ... txt_format
        '
        Me.txt_name.Location = New System.Drawing.Point(6, 36)
        Me.txt_name.MaxLength = 20
        Me.txt_name.Name = "txt_name"
        Me.txt_name.Size = New System.Drawing.Size(200, 20)
        Me.txt_name.TabIndex = 0
        Me.txt_type.Location = New System.Drawing.Point(216, 36)
        Me.txt_type.Name = "txt_type"
        Me.txt_type.Size = New System.Drawing.Size(40, 20)
        Me.txt_type.TabIndex = 1
        Me.txt_size.Location = New System.Drawing.Point(262, 36)
        Me.txt_size.Name = "txt_size"
        Me.txt_size.Size = New System.Drawing.Size(40, 20)
        Me.txt_size.TabIndex = 2
        Me.txt_position.Location = New System.Drawing.Point(308, 36)
        Me.txt_position.Name = "txt_position"
        Me.txt_position.Size = New System.Drawing.Size(40, 20)
        Me.txt_position.TabIndex = 3
        Me.txt_segment.Location = New System.Drawing.Point(354, 36)
        Me.txt_segment.Name = "txt_segment"
        Me.txt_segment.Size = New System.Drawing.Size(40, 20)
        Me.txt_segment.TabIndex = 4
        Me.txt_levels.Location = New System.Drawing.Point(400, 36)
        Me.txt_levels.Name = "txt_levels"
        Me.txt_levels.Size = New System.Drawing.Size(40, 20)
        Me.txt_levels.TabIndex = 5
        Me.txt_format.Location = New System.Drawing.Point(446, 36)
        Me.txt_format.Name = "txt_format"
        Me.txt_format.Size = New System.Drawing.Size(40, 20)
        Me.txt_format.TabIndex = 6
        '
        'Button_Done
        '
        Me.Button_Done.Location = New System.Drawing.Point(520, 34)
        Me.Button_Done.Name = "Button_Done"
        Me.Button_Done.Size = New System.Drawing.Size(50, 25)
        Me.Button_Done.TabIndex = 7
        Me.Button_Done.Text = "Done"
        Me.Button_Done.UseVisualStyleBackColor = True
        '
        'Button_Modify
        '
        Me.Button_Modify.Location = New System.Drawing.Point(83, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 2
        Me.Button_Modify.Text = "Modify"
        Me.Button_Modify.UseVisualStyleBackColor = True
        '
        'Button_Save
        '
        Me.Button_Save.Location = New System.Drawing.Point(289, 500)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(50, 25)
        Me.Button_Save.TabIndex = 3
        Me.Button_Save.Text = "Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 4
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.GB_Edit)
        Me.Controls.Add(Me.Button_Modify)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form2"
        Me.Text = "Univers 020"
        Me.GB_Edit.ResumeLayout(False)
        Me.GB_Edit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents GB_Edit As System.Windows.Forms.GroupBox
    Friend WithEvents txt_name As System.Windows.Forms.TextBox
    Friend WithEvents txt_type As System.Windows.Forms.TextBox
    Friend WithEvents txt_size As System.Windows.Forms.TextBox
    Friend WithEvents txt_position As System.Windows.Forms.TextBox
    Friend WithEvents txt_segment As System.Windows.Forms.TextBox
    Friend WithEvents txt_levels As System.Windows.Forms.TextBox
    Friend WithEvents txt_format As System.Windows.Forms.TextBox
    Friend WithEvents Button_Done As System.Windows.Forms.Button
End Class
