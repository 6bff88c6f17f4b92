<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
    Me.ListBox1 = New System.Windows.Forms.ListBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Button_Modify = New System.Windows.Forms.Button
    Me.Button_Delete = New System.Windows.Forms.Button
    Me.Button_Quit = New System.Windows.Forms.Button
    Me.Button_Print = New System.Windows.Forms.Button
    Me.Button_Add = New System.Windows.Forms.Button
    Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
    Me.txt_add_table_nr = New System.Windows.Forms.TextBox
    Me.txt_add_table_description = New System.Windows.Forms.TextBox
    Me.Label5 = New System.Windows.Forms.Label
    Me.Label6 = New System.Windows.Forms.Label
    Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
    Me.Button_Modify2a = New System.Windows.Forms.Button
    Me.Button_Modify2b = New System.Windows.Forms.Button
    Me.Button_Modify2c = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'ListBox1
    '
    Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ListBox1.FormattingEnabled = True
    Me.ListBox1.ItemHeight = 16
    Me.ListBox1.Location = New System.Drawing.Point(55, 61)
    Me.ListBox1.Name = "ListBox1"
    Me.ListBox1.Size = New System.Drawing.Size(523, 356)
    Me.ListBox1.TabIndex = 0
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(180, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(211, 24)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Selection Filter Editor"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(52, 42)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(49, 16)
    Me.Label2.TabIndex = 3
    Me.Label2.Text = "Table"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(131, 42)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(132, 16)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "Table Description"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(454, 42)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(103, 16)
    Me.Label4.TabIndex = 5
    Me.Label4.Text = "Creation Date"
    '
    'Button_Modify
    '
    Me.Button_Modify.Enabled = False
    Me.Button_Modify.Location = New System.Drawing.Point(1, 280)
    Me.Button_Modify.Name = "Button_Modify"
    Me.Button_Modify.Size = New System.Drawing.Size(36, 25)
    Me.Button_Modify.TabIndex = 1
    Me.Button_Modify.Text = "Mod"
    Me.Button_Modify.UseVisualStyleBackColor = True
    Me.Button_Modify.Visible = False
    '
    'Button_Delete
    '
    Me.Button_Delete.Location = New System.Drawing.Point(297, 500)
    Me.Button_Delete.Name = "Button_Delete"
    Me.Button_Delete.Size = New System.Drawing.Size(50, 25)
    Me.Button_Delete.TabIndex = 5
    Me.Button_Delete.Text = "Delete"
    Me.Button_Delete.UseVisualStyleBackColor = True
    '
    'Button_Quit
    '
    Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
    Me.Button_Quit.Name = "Button_Quit"
    Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
    Me.Button_Quit.TabIndex = 7
    Me.Button_Quit.Text = "Quit"
    Me.Button_Quit.UseVisualStyleBackColor = True
    '
    'Button_Print
    '
    Me.Button_Print.Location = New System.Drawing.Point(395, 500)
    Me.Button_Print.Name = "Button_Print"
    Me.Button_Print.Size = New System.Drawing.Size(50, 25)
    Me.Button_Print.TabIndex = 6
    Me.Button_Print.Text = "Print"
    Me.Button_Print.UseVisualStyleBackColor = True
    '
    'Button_Add
    '
    Me.Button_Add.Location = New System.Drawing.Point(199, 500)
    Me.Button_Add.Name = "Button_Add"
    Me.Button_Add.Size = New System.Drawing.Size(50, 25)
    Me.Button_Add.TabIndex = 4
    Me.Button_Add.Text = "Add"
    Me.Button_Add.UseVisualStyleBackColor = True
    '
    'txt_add_table_nr
    '
    Me.txt_add_table_nr.Location = New System.Drawing.Point(52, 466)
    Me.txt_add_table_nr.MaxLength = 3
    Me.txt_add_table_nr.Name = "txt_add_table_nr"
    Me.txt_add_table_nr.Size = New System.Drawing.Size(53, 20)
    Me.txt_add_table_nr.TabIndex = 1
    '
    'txt_add_table_description
    '
    Me.txt_add_table_description.AcceptsReturn = True
    Me.txt_add_table_description.Location = New System.Drawing.Point(210, 466)
    Me.txt_add_table_description.MaxLength = 40
    Me.txt_add_table_description.Name = "txt_add_table_description"
    Me.txt_add_table_description.Size = New System.Drawing.Size(361, 20)
    Me.txt_add_table_description.TabIndex = 2
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(52, 446)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(102, 13)
    Me.Label5.TabIndex = 8
    Me.Label5.Text = "Enter Table Number"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(210, 446)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(118, 13)
    Me.Label6.TabIndex = 9
    Me.Label6.Text = "Enter Table Description"
    '
    'Button_Modify2a
    '
    Me.Button_Modify2a.Enabled = False
    Me.Button_Modify2a.Location = New System.Drawing.Point(-1, 322)
    Me.Button_Modify2a.Name = "Button_Modify2a"
    Me.Button_Modify2a.Size = New System.Drawing.Size(50, 25)
    Me.Button_Modify2a.TabIndex = 10
    Me.Button_Modify2a.Text = "Mod2a"
    Me.Button_Modify2a.UseVisualStyleBackColor = True
    Me.Button_Modify2a.Visible = False
    '
    'Button_Modify2b
    '
    Me.Button_Modify2b.Enabled = False
    Me.Button_Modify2b.Location = New System.Drawing.Point(1, 353)
    Me.Button_Modify2b.Name = "Button_Modify2b"
    Me.Button_Modify2b.Size = New System.Drawing.Size(53, 25)
    Me.Button_Modify2b.TabIndex = 11
    Me.Button_Modify2b.Text = "Mod2b"
    Me.Button_Modify2b.UseVisualStyleBackColor = True
    Me.Button_Modify2b.Visible = False
    '
    'Button_Modify2c
    '
    Me.Button_Modify2c.Location = New System.Drawing.Point(101, 500)
    Me.Button_Modify2c.Name = "Button_Modify2c"
    Me.Button_Modify2c.Size = New System.Drawing.Size(50, 25)
    Me.Button_Modify2c.TabIndex = 3
    Me.Button_Modify2c.Text = "Modify"
    Me.Button_Modify2c.UseVisualStyleBackColor = True
    '
    'Form1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(624, 538)
    Me.ControlBox = False
    Me.Controls.Add(Me.Button_Modify2c)
    Me.Controls.Add(Me.Button_Modify2b)
    Me.Controls.Add(Me.Button_Modify2a)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.txt_add_table_description)
    Me.Controls.Add(Me.txt_add_table_nr)
    Me.Controls.Add(Me.Button_Add)
    Me.Controls.Add(Me.Button_Print)
    Me.Controls.Add(Me.Button_Quit)
    Me.Controls.Add(Me.Button_Delete)
    Me.Controls.Add(Me.Button_Modify)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.ListBox1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Form1"
    Me.Text = "Univers 095"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Button_Modify As System.Windows.Forms.Button
  Friend WithEvents Button_Delete As System.Windows.Forms.Button
  Friend WithEvents Button_Quit As System.Windows.Forms.Button
  Friend WithEvents Button_Print As System.Windows.Forms.Button
  Friend WithEvents Button_Add As System.Windows.Forms.Button
  Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
  Friend WithEvents txt_add_table_nr As System.Windows.Forms.TextBox
  Friend WithEvents txt_add_table_description As System.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
  Friend WithEvents Button_Modify2a As System.Windows.Forms.Button
  Friend WithEvents Button_Modify2b As System.Windows.Forms.Button
  Friend WithEvents Button_Modify2c As System.Windows.Forms.Button

End Class
