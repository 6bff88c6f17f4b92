<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbo_card_type1 = New System.Windows.Forms.ComboBox
        Me.cbo_item_nr1 = New System.Windows.Forms.ComboBox
        Me.cbo_card_type2 = New System.Windows.Forms.ComboBox
        Me.cbo_item_nr2 = New System.Windows.Forms.ComboBox
        Me.cbo_card_type3 = New System.Windows.Forms.ComboBox
        Me.cbo_item_nr3 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txt_vertical_break1 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break2 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break3 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break4 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break5 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break6 = New System.Windows.Forms.TextBox
        Me.txt_vertical_break7 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break1 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break2 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break3 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break4 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break5 = New System.Windows.Forms.TextBox
        Me.txt_horizontal_break6 = New System.Windows.Forms.TextBox
        Me.cb_frequency1 = New System.Windows.Forms.CheckBox
        Me.cb_frequency2 = New System.Windows.Forms.CheckBox
        Me.cb_frequency3 = New System.Windows.Forms.CheckBox
        Me.cb_frequency4 = New System.Windows.Forms.CheckBox
        Me.cb_frequency5 = New System.Windows.Forms.CheckBox
        Me.cb_frequency6 = New System.Windows.Forms.CheckBox
        Me.cb_frequency7 = New System.Windows.Forms.CheckBox
        Me.Button_Save = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(560, 20)
        Me.Label2.TabIndex = 0
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Vertical Factor"
        Me.Label3.Location = New System.Drawing.Point(210, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Horizontal Factor"
        Me.Label4.Location = New System.Drawing.Point(408, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Statistics Factor"
        Me.cbo_card_type1.Location = New System.Drawing.Point(12, 62)
        Me.cbo_card_type1.Name = "cbo_card_type1"
        Me.cbo_card_type1.Size = New System.Drawing.Size(180, 21)
        Me.cbo_card_type1.TabIndex = 4
        Me.cbo_card_type1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_item_nr1.Location = New System.Drawing.Point(12, 89)
        Me.cbo_item_nr1.Name = "cbo_item_nr1"
        Me.cbo_item_nr1.Size = New System.Drawing.Size(180, 21)
        Me.cbo_item_nr1.TabIndex = 5
        Me.cbo_item_nr1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_card_type2.Location = New System.Drawing.Point(210, 62)
        Me.cbo_card_type2.Name = "cbo_card_type2"
        Me.cbo_card_type2.Size = New System.Drawing.Size(180, 21)
        Me.cbo_card_type2.TabIndex = 6
        Me.cbo_card_type2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_item_nr2.Location = New System.Drawing.Point(210, 89)
        Me.cbo_item_nr2.Name = "cbo_item_nr2"
        Me.cbo_item_nr2.Size = New System.Drawing.Size(180, 21)
        Me.cbo_item_nr2.TabIndex = 7
        Me.cbo_item_nr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_card_type3.Location = New System.Drawing.Point(408, 62)
        Me.cbo_card_type3.Name = "cbo_card_type3"
        Me.cbo_card_type3.Size = New System.Drawing.Size(180, 21)
        Me.cbo_card_type3.TabIndex = 8
        Me.cbo_card_type3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_item_nr3.Location = New System.Drawing.Point(408, 89)
        Me.cbo_item_nr3.Name = "cbo_item_nr3"
        Me.cbo_item_nr3.Size = New System.Drawing.Size(180, 21)
        Me.cbo_item_nr3.TabIndex = 9
        Me.cbo_item_nr3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label7.Location = New System.Drawing.Point(12, 122)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 20)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Vertical Breaks"
        Me.Label8.Location = New System.Drawing.Point(210, 122)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 20)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Horizontal Breaks"
        Me.txt_vertical_break1.Location = New System.Drawing.Point(12, 144)
        Me.txt_vertical_break1.Name = "txt_vertical_break1"
        Me.txt_vertical_break1.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break1.TabIndex = 12
        Me.txt_vertical_break1.MaxLength = 30
        Me.txt_vertical_break2.Location = New System.Drawing.Point(12, 170)
        Me.txt_vertical_break2.Name = "txt_vertical_break2"
        Me.txt_vertical_break2.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break2.TabIndex = 13
        Me.txt_vertical_break2.MaxLength = 30
        Me.txt_vertical_break3.Location = New System.Drawing.Point(12, 196)
        Me.txt_vertical_break3.Name = "txt_vertical_break3"
        Me.txt_vertical_break3.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break3.TabIndex = 14
        Me.txt_vertical_break3.MaxLength = 30
        Me.txt_vertical_break4.Location = New System.Drawing.Point(12, 222)
        Me.txt_vertical_break4.Name = "txt_vertical_break4"
        Me.txt_vertical_break4.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break4.TabIndex = 15
        Me.txt_vertical_break4.MaxLength = 30
        Me.txt_vertical_break5.Location = New System.Drawing.Point(12, 248)
        Me.txt_vertical_break5.Name = "txt_vertical_break5"
        Me.txt_vertical_break5.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break5.TabIndex = 16
        Me.txt_vertical_break5.MaxLength = 30
        Me.txt_vertical_break6.Location = New System.Drawing.Point(12, 274)
        Me.txt_vertical_break6.Name = "txt_vertical_break6"
        Me.txt_vertical_break6.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break6.TabIndex = 17
        Me.txt_vertical_break6.MaxLength = 30
        Me.txt_vertical_break7.Location = New System.Drawing.Point(12, 300)
        Me.txt_vertical_break7.Name = "txt_vertical_break7"
        Me.txt_vertical_break7.Size = New System.Drawing.Size(180, 20)
        Me.txt_vertical_break7.TabIndex = 18
        Me.txt_vertical_break7.MaxLength = 30
        Me.txt_horizontal_break1.Location = New System.Drawing.Point(210, 144)
        Me.txt_horizontal_break1.Name = "txt_horizontal_break1"
        Me.txt_horizontal_break1.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break1.TabIndex = 19
        Me.txt_horizontal_break1.MaxLength = 30
        Me.txt_horizontal_break2.Location = New System.Drawing.Point(210, 170)
        Me.txt_horizontal_break2.Name = "txt_horizontal_break2"
        Me.txt_horizontal_break2.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break2.TabIndex = 20
        Me.txt_horizontal_break2.MaxLength = 30
        Me.txt_horizontal_break3.Location = New System.Drawing.Point(210, 196)
        Me.txt_horizontal_break3.Name = "txt_horizontal_break3"
        Me.txt_horizontal_break3.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break3.TabIndex = 21
        Me.txt_horizontal_break3.MaxLength = 30
        Me.txt_horizontal_break4.Location = New System.Drawing.Point(210, 222)
        Me.txt_horizontal_break4.Name = "txt_horizontal_break4"
        Me.txt_horizontal_break4.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break4.TabIndex = 22
        Me.txt_horizontal_break4.MaxLength = 30
        Me.txt_horizontal_break5.Location = New System.Drawing.Point(210, 248)
        Me.txt_horizontal_break5.Name = "txt_horizontal_break5"
        Me.txt_horizontal_break5.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break5.TabIndex = 23
        Me.txt_horizontal_break5.MaxLength = 30
        Me.txt_horizontal_break6.Location = New System.Drawing.Point(210, 274)
        Me.txt_horizontal_break6.Name = "txt_horizontal_break6"
        Me.txt_horizontal_break6.Size = New System.Drawing.Size(180, 20)
        Me.txt_horizontal_break6.TabIndex = 24
        Me.txt_horizontal_break6.MaxLength = 30
        Me.cb_frequency1.Location = New System.Drawing.Point(408, 144)
        Me.cb_frequency1.Name = "cb_frequency1"
        Me.cb_frequency1.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency1.TabIndex = 25
        Me.cb_frequency1.Text = "1=Count"
        Me.cb_frequency2.Location = New System.Drawing.Point(408, 170)
        Me.cb_frequency2.Name = "cb_frequency2"
        Me.cb_frequency2.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency2.TabIndex = 26
        Me.cb_frequency2.Text = "2=Percentage"
        Me.cb_frequency3.Location = New System.Drawing.Point(408, 196)
        Me.cb_frequency3.Name = "cb_frequency3"
        Me.cb_frequency3.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency3.TabIndex = 27
        Me.cb_frequency3.Text = "3=Percentage by Row"
        Me.cb_frequency4.Location = New System.Drawing.Point(408, 222)
        Me.cb_frequency4.Name = "cb_frequency4"
        Me.cb_frequency4.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency4.TabIndex = 28
        Me.cb_frequency4.Text = "4=Percentage by Column"
        Me.cb_frequency5.Location = New System.Drawing.Point(408, 248)
        Me.cb_frequency5.Name = "cb_frequency5"
        Me.cb_frequency5.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency5.TabIndex = 29
        Me.cb_frequency5.Text = "5=Total of Third Factor"
        Me.cb_frequency6.Location = New System.Drawing.Point(408, 274)
        Me.cb_frequency6.Name = "cb_frequency6"
        Me.cb_frequency6.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency6.TabIndex = 30
        Me.cb_frequency6.Text = "6=Mean of Third Factor"
        Me.cb_frequency7.Location = New System.Drawing.Point(408, 300)
        Me.cb_frequency7.Name = "cb_frequency7"
        Me.cb_frequency7.Size = New System.Drawing.Size(260, 20)
        Me.cb_frequency7.TabIndex = 31
        Me.cb_frequency7.Text = "7=Percentage Aggregate of Third Factor"
        Me.Button_Save.Location = New System.Drawing.Point(12, 340)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(60, 25)
        Me.Button_Save.TabIndex = 32
        Me.Button_Save.Text = "Save"
        Me.Button_Quit.Location = New System.Drawing.Point(80, 340)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(60, 25)
        Me.Button_Quit.TabIndex = 33
        Me.Button_Quit.Text = "Quit"
        Me.ClientSize = New System.Drawing.Size(680, 380)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbo_card_type1)
        Me.Controls.Add(Me.cbo_item_nr1)
        Me.Controls.Add(Me.cbo_card_type2)
        Me.Controls.Add(Me.cbo_item_nr2)
        Me.Controls.Add(Me.cbo_card_type3)
        Me.Controls.Add(Me.cbo_item_nr3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txt_vertical_break1)
        Me.Controls.Add(Me.txt_vertical_break2)
        Me.Controls.Add(Me.txt_vertical_break3)
        Me.Controls.Add(Me.txt_vertical_break4)
        Me.Controls.Add(Me.txt_vertical_break5)
        Me.Controls.Add(Me.txt_vertical_break6)
        Me.Controls.Add(Me.txt_vertical_break7)
        Me.Controls.Add(Me.txt_horizontal_break1)
        Me.Controls.Add(Me.txt_horizontal_break2)
        Me.Controls.Add(Me.txt_horizontal_break3)
        Me.Controls.Add(Me.txt_horizontal_break4)
        Me.Controls.Add(Me.txt_horizontal_break5)
        Me.Controls.Add(Me.txt_horizontal_break6)
        Me.Controls.Add(Me.cb_frequency1)
        Me.Controls.Add(Me.cb_frequency2)
        Me.Controls.Add(Me.cb_frequency3)
        Me.Controls.Add(Me.cb_frequency4)
        Me.Controls.Add(Me.cb_frequency5)
        Me.Controls.Add(Me.cb_frequency6)
        Me.Controls.Add(Me.cb_frequency7)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Button_Quit)
        Me.Name = "Form2"
        Me.Text = "Univers 401 - Cross Tab Definition"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbo_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_card_type3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_vertical_break1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break6 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break7 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break6 As System.Windows.Forms.TextBox
    Friend WithEvents cb_frequency1 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency7 As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
End Class
