<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.txt_starting_pos = New System.Windows.Forms.TextBox
        Me.txt_field_size = New System.Windows.Forms.TextBox
        Me.txt_data_format = New System.Windows.Forms.TextBox
        Me.txt_card_type = New System.Windows.Forms.TextBox
        Me.txt_item_nr = New System.Windows.Forms.TextBox
        Me.txt_low_limit = New System.Windows.Forms.TextBox
        Me.txt_high_limit = New System.Windows.Forms.TextBox
        Me.txt_default_limit = New System.Windows.Forms.TextBox
        Me.Button_Add = New System.Windows.Forms.Button
        Me.Button_Delete = New System.Windows.Forms.Button
        Me.Button_Save = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(200, 9)
        Me.Label1.Text = "Data Import Layout"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Text = "Table"
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(12, 362)
        Me.Label3.Text = "Start Size Fmt Card Item Low            High           Default"
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.ListBox1.Location = New System.Drawing.Point(12, 64)
        Me.ListBox1.Size = New System.Drawing.Size(600, 290)
        Me.txt_starting_pos.Location = New System.Drawing.Point(12, 380)
        Me.txt_starting_pos.Size = New System.Drawing.Size(36, 20)
        Me.txt_field_size.Location = New System.Drawing.Point(52, 380)
        Me.txt_field_size.Size = New System.Drawing.Size(30, 20)
        Me.txt_data_format.Location = New System.Drawing.Point(86, 380)
        Me.txt_data_format.Size = New System.Drawing.Size(30, 20)
        Me.txt_card_type.Location = New System.Drawing.Point(120, 380)
        Me.txt_card_type.Size = New System.Drawing.Size(30, 20)
        Me.txt_item_nr.Location = New System.Drawing.Point(154, 380)
        Me.txt_item_nr.Size = New System.Drawing.Size(36, 20)
        Me.txt_low_limit.Location = New System.Drawing.Point(194, 380)
        Me.txt_low_limit.Size = New System.Drawing.Size(130, 20)
        Me.txt_high_limit.Location = New System.Drawing.Point(328, 380)
        Me.txt_high_limit.Size = New System.Drawing.Size(130, 20)
        Me.txt_default_limit.Location = New System.Drawing.Point(462, 380)
        Me.txt_default_limit.Size = New System.Drawing.Size(130, 20)
        Me.Button_Add.Location = New System.Drawing.Point(12, 420)
        Me.Button_Add.Size = New System.Drawing.Size(90, 25)
        Me.Button_Add.Text = "Add/Change"
        Me.Button_Delete.Location = New System.Drawing.Point(120, 420)
        Me.Button_Delete.Size = New System.Drawing.Size(60, 25)
        Me.Button_Delete.Text = "Delete"
        Me.Button_Save.Location = New System.Drawing.Point(440, 420)
        Me.Button_Save.Size = New System.Drawing.Size(50, 25)
        Me.Button_Save.Text = "Save"
        Me.Button_Quit.Location = New System.Drawing.Point(520, 420)
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.Text = "Quit"
        Me.ClientSize = New System.Drawing.Size(624, 460)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.Label3, Me.ListBox1, Me.txt_starting_pos, Me.txt_field_size, Me.txt_data_format, Me.txt_card_type, Me.txt_item_nr, Me.txt_low_limit, Me.txt_high_limit, Me.txt_default_limit, Me.Button_Add, Me.Button_Delete, Me.Button_Save, Me.Button_Quit})
        Me.Name = "Form2"
        Me.Text = "Univers 811"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents txt_starting_pos As System.Windows.Forms.TextBox
    Friend WithEvents txt_field_size As System.Windows.Forms.TextBox
    Friend WithEvents txt_data_format As System.Windows.Forms.TextBox
    Friend WithEvents txt_card_type As System.Windows.Forms.TextBox
    Friend WithEvents txt_item_nr As System.Windows.Forms.TextBox
    Friend WithEvents txt_low_limit As System.Windows.Forms.TextBox
    Friend WithEvents txt_high_limit As System.Windows.Forms.TextBox
    Friend WithEvents txt_default_limit As System.Windows.Forms.TextBox
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
End Class
