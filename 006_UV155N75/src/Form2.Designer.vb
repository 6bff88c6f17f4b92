Partial Class Form2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button_Save = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.cb_srch_card_type1 = New System.Windows.Forms.ComboBox
        Me.cb_srch_item_nr1 = New System.Windows.Forms.ComboBox
        Me.cb_srch_item_nr2 = New System.Windows.Forms.ComboBox
        Me.cb_srch_card_type2 = New System.Windows.Forms.ComboBox
        Me.cb_srch_item_nr3 = New System.Windows.Forms.ComboBox
        Me.cb_srch_card_type3 = New System.Windows.Forms.ComboBox
        Me.cb_srch_item_nr4 = New System.Windows.Forms.ComboBox
        Me.cb_srch_card_type4 = New System.Windows.Forms.ComboBox
        Me.cb_srch_item_nr5 = New System.Windows.Forms.ComboBox
        Me.cb_srch_card_type5 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txt_factor_name1 = New System.Windows.Forms.TextBox
        Me.txt_factor_name2 = New System.Windows.Forms.TextBox
        Me.txt_factor_name3 = New System.Windows.Forms.TextBox
        Me.txt_factor_name4 = New System.Windows.Forms.TextBox
        Me.txt_factor_name5 = New System.Windows.Forms.TextBox
        Me.txt_factor_type5 = New System.Windows.Forms.TextBox
        Me.txt_factor_type4 = New System.Windows.Forms.TextBox
        Me.txt_factor_type3 = New System.Windows.Forms.TextBox
        Me.txt_factor_type2 = New System.Windows.Forms.TextBox
        Me.txt_factor_type1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txt_factor_format5 = New System.Windows.Forms.TextBox
        Me.txt_factor_format4 = New System.Windows.Forms.TextBox
        Me.txt_factor_format3 = New System.Windows.Forms.TextBox
        Me.txt_factor_format2 = New System.Windows.Forms.TextBox
        Me.txt_factor_format1 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.num_format_places1 = New System.Windows.Forms.NumericUpDown
        Me.num_format_places2 = New System.Windows.Forms.NumericUpDown
        Me.num_format_places3 = New System.Windows.Forms.NumericUpDown
        Me.num_format_places4 = New System.Windows.Forms.NumericUpDown
        Me.num_format_places5 = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.gb_selfil_selection = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.gb_ct = New System.Windows.Forms.GroupBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.labelxx = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.cb_ct9 = New System.Windows.Forms.CheckBox
        Me.cb_ct8 = New System.Windows.Forms.CheckBox
        Me.cb_ct7 = New System.Windows.Forms.CheckBox
        Me.cb_ct6 = New System.Windows.Forms.CheckBox
        Me.cb_ct5 = New System.Windows.Forms.CheckBox
        Me.cb_ct4 = New System.Windows.Forms.CheckBox
        Me.cb_ct3 = New System.Windows.Forms.CheckBox
        Me.cb_ct2 = New System.Windows.Forms.CheckBox
        Me.cb_ct1 = New System.Windows.Forms.CheckBox
        Me.gb_cn = New System.Windows.Forms.GroupBox
        Me.cb_cn9 = New System.Windows.Forms.CheckBox
        Me.cb_cn8 = New System.Windows.Forms.CheckBox
        Me.cb_cn7 = New System.Windows.Forms.CheckBox
        Me.cb_cn6 = New System.Windows.Forms.CheckBox
        Me.cb_cn5 = New System.Windows.Forms.CheckBox
        Me.cb_cn4 = New System.Windows.Forms.CheckBox
        Me.cb_cn3 = New System.Windows.Forms.CheckBox
        Me.cb_cn2 = New System.Windows.Forms.CheckBox
        Me.cb_cn1 = New System.Windows.Forms.CheckBox
        Me.rb_cn_select = New System.Windows.Forms.RadioButton
        Me.rb_cn_all = New System.Windows.Forms.RadioButton
        Me.txt_selfil_access_key = New System.Windows.Forms.TextBox
        Me.txt_selfil_nr_of_finds = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txt_selfil_high_value = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txt_selfil_low_value = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.num_static_set = New System.Windows.Forms.NumericUpDown
        Me.Label22 = New System.Windows.Forms.Label
        Me.lbl_generate_error = New System.Windows.Forms.Label
        CType(Me.num_format_places1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_selfil_selection.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gb_ct.SuspendLayout()
        Me.gb_cn.SuspendLayout()
        CType(Me.num_static_set, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(109, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Table"
        '
        'Button_Save
        '
        Me.Button_Save.Location = New System.Drawing.Point(390, 500)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(50, 25)
        Me.Button_Save.TabIndex = 10
        Me.Button_Save.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.Button_Save, "Save all Changes made to this Table")
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 11
        Me.Button_Quit.Text = "Quit"
        Me.ToolTip1.SetToolTip(Me.Button_Quit, "Return to Previous Menu")
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(104, 78)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(67, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Item Name"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(29, 78)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(33, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Card"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(224, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(179, 24)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Static Index Editor" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cb_srch_card_type1
        '
        Me.cb_srch_card_type1.FormattingEnabled = True
        Me.cb_srch_card_type1.Location = New System.Drawing.Point(32, 94)
        Me.cb_srch_card_type1.Name = "cb_srch_card_type1"
        Me.cb_srch_card_type1.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type1.TabIndex = 29
        '
        'cb_srch_item_nr1
        '
        Me.cb_srch_item_nr1.FormattingEnabled = True
        Me.cb_srch_item_nr1.Location = New System.Drawing.Point(107, 94)
        Me.cb_srch_item_nr1.Name = "cb_srch_item_nr1"
        Me.cb_srch_item_nr1.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr1.TabIndex = 30
        '
        'cb_srch_item_nr2
        '
        Me.cb_srch_item_nr2.FormattingEnabled = True
        Me.cb_srch_item_nr2.Location = New System.Drawing.Point(107, 121)
        Me.cb_srch_item_nr2.Name = "cb_srch_item_nr2"
        Me.cb_srch_item_nr2.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr2.TabIndex = 32
        '
        'cb_srch_card_type2
        '
        Me.cb_srch_card_type2.FormattingEnabled = True
        Me.cb_srch_card_type2.Location = New System.Drawing.Point(32, 121)
        Me.cb_srch_card_type2.Name = "cb_srch_card_type2"
        Me.cb_srch_card_type2.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type2.TabIndex = 31
        '
        'cb_srch_item_nr3
        '
        Me.cb_srch_item_nr3.FormattingEnabled = True
        Me.cb_srch_item_nr3.Location = New System.Drawing.Point(107, 148)
        Me.cb_srch_item_nr3.Name = "cb_srch_item_nr3"
        Me.cb_srch_item_nr3.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr3.TabIndex = 34
        '
        'cb_srch_card_type3
        '
        Me.cb_srch_card_type3.FormattingEnabled = True
        Me.cb_srch_card_type3.Location = New System.Drawing.Point(32, 148)
        Me.cb_srch_card_type3.Name = "cb_srch_card_type3"
        Me.cb_srch_card_type3.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type3.TabIndex = 33
        '
        'cb_srch_item_nr4
        '
        Me.cb_srch_item_nr4.FormattingEnabled = True
        Me.cb_srch_item_nr4.Location = New System.Drawing.Point(107, 175)
        Me.cb_srch_item_nr4.Name = "cb_srch_item_nr4"
        Me.cb_srch_item_nr4.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr4.TabIndex = 36
        '
        'cb_srch_card_type4
        '
        Me.cb_srch_card_type4.FormattingEnabled = True
        Me.cb_srch_card_type4.Location = New System.Drawing.Point(32, 175)
        Me.cb_srch_card_type4.Name = "cb_srch_card_type4"
        Me.cb_srch_card_type4.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type4.TabIndex = 35
        '
        'cb_srch_item_nr5
        '
        Me.cb_srch_item_nr5.FormattingEnabled = True
        Me.cb_srch_item_nr5.Location = New System.Drawing.Point(107, 202)
        Me.cb_srch_item_nr5.Name = "cb_srch_item_nr5"
        Me.cb_srch_item_nr5.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr5.TabIndex = 38
        '
        'cb_srch_card_type5
        '
        Me.cb_srch_card_type5.FormattingEnabled = True
        Me.cb_srch_card_type5.Location = New System.Drawing.Point(32, 202)
        Me.cb_srch_card_type5.Name = "cb_srch_card_type5"
        Me.cb_srch_card_type5.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type5.TabIndex = 37
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 151)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "3"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 178)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(13, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "4"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 205)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 13)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "5"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(260, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Factor Name"
        '
        'txt_factor_name1
        '
        Me.txt_factor_name1.Location = New System.Drawing.Point(263, 94)
        Me.txt_factor_name1.Name = "txt_factor_name1"
        Me.txt_factor_name1.ReadOnly = True
        Me.txt_factor_name1.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name1.TabIndex = 45
        '
        'txt_factor_name2
        '
        Me.txt_factor_name2.Location = New System.Drawing.Point(263, 122)
        Me.txt_factor_name2.Name = "txt_factor_name2"
        Me.txt_factor_name2.ReadOnly = True
        Me.txt_factor_name2.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name2.TabIndex = 46
        '
        'txt_factor_name3
        '
        Me.txt_factor_name3.Location = New System.Drawing.Point(263, 149)
        Me.txt_factor_name3.Name = "txt_factor_name3"
        Me.txt_factor_name3.ReadOnly = True
        Me.txt_factor_name3.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name3.TabIndex = 47
        '
        'txt_factor_name4
        '
        Me.txt_factor_name4.Location = New System.Drawing.Point(263, 176)
        Me.txt_factor_name4.Name = "txt_factor_name4"
        Me.txt_factor_name4.ReadOnly = True
        Me.txt_factor_name4.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name4.TabIndex = 48
        '
        'txt_factor_name5
        '
        Me.txt_factor_name5.AcceptsReturn = True
        Me.txt_factor_name5.Location = New System.Drawing.Point(263, 203)
        Me.txt_factor_name5.Name = "txt_factor_name5"
        Me.txt_factor_name5.ReadOnly = True
        Me.txt_factor_name5.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name5.TabIndex = 49
        '
        'txt_factor_type5
        '
        Me.txt_factor_type5.AcceptsReturn = True
        Me.txt_factor_type5.Location = New System.Drawing.Point(419, 203)
        Me.txt_factor_type5.Name = "txt_factor_type5"
        Me.txt_factor_type5.ReadOnly = True
        Me.txt_factor_type5.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type5.TabIndex = 54
        '
        'txt_factor_type4
        '
        Me.txt_factor_type4.Location = New System.Drawing.Point(419, 176)
        Me.txt_factor_type4.Name = "txt_factor_type4"
        Me.txt_factor_type4.ReadOnly = True
        Me.txt_factor_type4.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type4.TabIndex = 53
        '
        'txt_factor_type3
        '
        Me.txt_factor_type3.Location = New System.Drawing.Point(419, 149)
        Me.txt_factor_type3.Name = "txt_factor_type3"
        Me.txt_factor_type3.ReadOnly = True
        Me.txt_factor_type3.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type3.TabIndex = 52
        '
        'txt_factor_type2
        '
        Me.txt_factor_type2.Location = New System.Drawing.Point(419, 122)
        Me.txt_factor_type2.Name = "txt_factor_type2"
        Me.txt_factor_type2.ReadOnly = True
        Me.txt_factor_type2.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type2.TabIndex = 51
        '
        'txt_factor_type1
        '
        Me.txt_factor_type1.Location = New System.Drawing.Point(419, 94)
        Me.txt_factor_type1.Name = "txt_factor_type1"
        Me.txt_factor_type1.ReadOnly = True
        Me.txt_factor_type1.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type1.TabIndex = 50
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(415, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 55
        Me.Label8.Text = "Type"
        '
        'txt_factor_format5
        '
        Me.txt_factor_format5.AcceptsReturn = True
        Me.txt_factor_format5.Location = New System.Drawing.Point(455, 203)
        Me.txt_factor_format5.Name = "txt_factor_format5"
        Me.txt_factor_format5.ReadOnly = True
        Me.txt_factor_format5.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format5.TabIndex = 60
        '
        'txt_factor_format4
        '
        Me.txt_factor_format4.Location = New System.Drawing.Point(455, 176)
        Me.txt_factor_format4.Name = "txt_factor_format4"
        Me.txt_factor_format4.ReadOnly = True
        Me.txt_factor_format4.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format4.TabIndex = 59
        '
        'txt_factor_format3
        '
        Me.txt_factor_format3.Location = New System.Drawing.Point(455, 149)
        Me.txt_factor_format3.Name = "txt_factor_format3"
        Me.txt_factor_format3.ReadOnly = True
        Me.txt_factor_format3.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format3.TabIndex = 58
        '
        'txt_factor_format2
        '
        Me.txt_factor_format2.Location = New System.Drawing.Point(455, 122)
        Me.txt_factor_format2.Name = "txt_factor_format2"
        Me.txt_factor_format2.ReadOnly = True
        Me.txt_factor_format2.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format2.TabIndex = 57
        '
        'txt_factor_format1
        '
        Me.txt_factor_format1.Location = New System.Drawing.Point(455, 94)
        Me.txt_factor_format1.Name = "txt_factor_format1"
        Me.txt_factor_format1.ReadOnly = True
        Me.txt_factor_format1.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format1.TabIndex = 56
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(453, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Format"
        '
        'num_format_places1
        '
        Me.num_format_places1.Location = New System.Drawing.Point(561, 94)
        Me.num_format_places1.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places1.Name = "num_format_places1"
        Me.num_format_places1.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places1.TabIndex = 62
        Me.num_format_places1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places2
        '
        Me.num_format_places2.Location = New System.Drawing.Point(561, 121)
        Me.num_format_places2.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places2.Name = "num_format_places2"
        Me.num_format_places2.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places2.TabIndex = 63
        Me.num_format_places2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places3
        '
        Me.num_format_places3.Location = New System.Drawing.Point(561, 148)
        Me.num_format_places3.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places3.Name = "num_format_places3"
        Me.num_format_places3.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places3.TabIndex = 64
        Me.num_format_places3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places4
        '
        Me.num_format_places4.Location = New System.Drawing.Point(561, 175)
        Me.num_format_places4.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places4.Name = "num_format_places4"
        Me.num_format_places4.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places4.TabIndex = 65
        Me.num_format_places4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places5
        '
        Me.num_format_places5.Location = New System.Drawing.Point(561, 202)
        Me.num_format_places5.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places5.Name = "num_format_places5"
        Me.num_format_places5.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places5.TabIndex = 66
        Me.num_format_places5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(558, 78)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 13)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "Length"
        '
        'gb_selfil_selection
        '
        Me.gb_selfil_selection.Controls.Add(Me.GroupBox2)
        Me.gb_selfil_selection.Controls.Add(Me.gb_ct)
        Me.gb_selfil_selection.Controls.Add(Me.gb_cn)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_access_key)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_nr_of_finds)
        Me.gb_selfil_selection.Controls.Add(Me.Label18)
        Me.gb_selfil_selection.Controls.Add(Me.Label19)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_high_value)
        Me.gb_selfil_selection.Controls.Add(Me.Label20)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_low_value)
        Me.gb_selfil_selection.Controls.Add(Me.Label21)
        Me.gb_selfil_selection.Location = New System.Drawing.Point(32, 274)
        Me.gb_selfil_selection.Name = "gb_selfil_selection"
        Me.gb_selfil_selection.Size = New System.Drawing.Size(565, 197)
        Me.gb_selfil_selection.TabIndex = 69
        Me.gb_selfil_selection.TabStop = False
        Me.gb_selfil_selection.Text = "Selfil Selection used for Generate"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListBox2)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 123)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(539, 68)
        Me.GroupBox2.TabIndex = 60
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Search Conditions"
        '
        'ListBox2
        '
        Me.ListBox2.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ItemHeight = 15
        Me.ListBox2.Location = New System.Drawing.Point(6, 32)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(524, 34)
        Me.ListBox2.TabIndex = 38
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(476, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 13)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Line"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(265, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(34, 13)
        Me.Label15.TabIndex = 35
        Me.Label15.Text = "String"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(65, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 13)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Item Number/Name"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(56, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "Card Type"
        '
        'gb_ct
        '
        Me.gb_ct.Controls.Add(Me.Label25)
        Me.gb_ct.Controls.Add(Me.Label26)
        Me.gb_ct.Controls.Add(Me.Label27)
        Me.gb_ct.Controls.Add(Me.Label28)
        Me.gb_ct.Controls.Add(Me.Label29)
        Me.gb_ct.Controls.Add(Me.labelxx)
        Me.gb_ct.Controls.Add(Me.Label31)
        Me.gb_ct.Controls.Add(Me.Label32)
        Me.gb_ct.Controls.Add(Me.Label33)
        Me.gb_ct.Controls.Add(Me.cb_ct9)
        Me.gb_ct.Controls.Add(Me.cb_ct8)
        Me.gb_ct.Controls.Add(Me.cb_ct7)
        Me.gb_ct.Controls.Add(Me.cb_ct6)
        Me.gb_ct.Controls.Add(Me.cb_ct5)
        Me.gb_ct.Controls.Add(Me.cb_ct4)
        Me.gb_ct.Controls.Add(Me.cb_ct3)
        Me.gb_ct.Controls.Add(Me.cb_ct2)
        Me.gb_ct.Controls.Add(Me.cb_ct1)
        Me.gb_ct.Location = New System.Drawing.Point(196, 15)
        Me.gb_ct.Name = "gb_ct"
        Me.gb_ct.Size = New System.Drawing.Size(197, 44)
        Me.gb_ct.TabIndex = 27
        Me.gb_ct.TabStop = False
        Me.gb_ct.Text = "Process Card Types"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(163, 12)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(13, 13)
        Me.Label25.TabIndex = 38
        Me.Label25.Text = "9"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(143, 12)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(13, 13)
        Me.Label26.TabIndex = 37
        Me.Label26.Text = "8"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(123, 12)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(13, 13)
        Me.Label27.TabIndex = 36
        Me.Label27.Text = "7"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(103, 12)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(13, 13)
        Me.Label28.TabIndex = 35
        Me.Label28.Text = "6"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(83, 12)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 34
        Me.Label29.Text = "5"
        '
        'labelxx
        '
        Me.labelxx.AutoSize = True
        Me.labelxx.Location = New System.Drawing.Point(63, 12)
        Me.labelxx.Name = "labelxx"
        Me.labelxx.Size = New System.Drawing.Size(13, 13)
        Me.labelxx.TabIndex = 33
        Me.labelxx.Text = "4"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(43, 12)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(13, 13)
        Me.Label31.TabIndex = 32
        Me.Label31.Text = "3"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(23, 12)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "2"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(3, 12)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(13, 13)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "1"
        '
        'cb_ct9
        '
        Me.cb_ct9.AutoSize = True
        Me.cb_ct9.Enabled = False
        Me.cb_ct9.Location = New System.Drawing.Point(166, 28)
        Me.cb_ct9.Name = "cb_ct9"
        Me.cb_ct9.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct9.TabIndex = 8
        Me.cb_ct9.UseVisualStyleBackColor = True
        '
        'cb_ct8
        '
        Me.cb_ct8.AutoSize = True
        Me.cb_ct8.Enabled = False
        Me.cb_ct8.Location = New System.Drawing.Point(146, 28)
        Me.cb_ct8.Name = "cb_ct8"
        Me.cb_ct8.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct8.TabIndex = 7
        Me.cb_ct8.UseVisualStyleBackColor = True
        '
        'cb_ct7
        '
        Me.cb_ct7.AutoSize = True
        Me.cb_ct7.Enabled = False
        Me.cb_ct7.Location = New System.Drawing.Point(126, 28)
        Me.cb_ct7.Name = "cb_ct7"
        Me.cb_ct7.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct7.TabIndex = 6
        Me.cb_ct7.UseVisualStyleBackColor = True
        '
        'cb_ct6
        '
        Me.cb_ct6.AutoSize = True
        Me.cb_ct6.Enabled = False
        Me.cb_ct6.Location = New System.Drawing.Point(106, 28)
        Me.cb_ct6.Name = "cb_ct6"
        Me.cb_ct6.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct6.TabIndex = 5
        Me.cb_ct6.UseVisualStyleBackColor = True
        '
        'cb_ct5
        '
        Me.cb_ct5.AutoSize = True
        Me.cb_ct5.Enabled = False
        Me.cb_ct5.Location = New System.Drawing.Point(86, 28)
        Me.cb_ct5.Name = "cb_ct5"
        Me.cb_ct5.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct5.TabIndex = 4
        Me.cb_ct5.UseVisualStyleBackColor = True
        '
        'cb_ct4
        '
        Me.cb_ct4.AutoSize = True
        Me.cb_ct4.Enabled = False
        Me.cb_ct4.Location = New System.Drawing.Point(66, 28)
        Me.cb_ct4.Name = "cb_ct4"
        Me.cb_ct4.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct4.TabIndex = 3
        Me.cb_ct4.UseVisualStyleBackColor = True
        '
        'cb_ct3
        '
        Me.cb_ct3.AutoSize = True
        Me.cb_ct3.Enabled = False
        Me.cb_ct3.Location = New System.Drawing.Point(46, 28)
        Me.cb_ct3.Name = "cb_ct3"
        Me.cb_ct3.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct3.TabIndex = 2
        Me.cb_ct3.UseVisualStyleBackColor = True
        '
        'cb_ct2
        '
        Me.cb_ct2.AutoSize = True
        Me.cb_ct2.Enabled = False
        Me.cb_ct2.Location = New System.Drawing.Point(26, 28)
        Me.cb_ct2.Name = "cb_ct2"
        Me.cb_ct2.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct2.TabIndex = 1
        Me.cb_ct2.UseVisualStyleBackColor = True
        '
        'cb_ct1
        '
        Me.cb_ct1.AutoSize = True
        Me.cb_ct1.Enabled = False
        Me.cb_ct1.Location = New System.Drawing.Point(6, 28)
        Me.cb_ct1.Name = "cb_ct1"
        Me.cb_ct1.Size = New System.Drawing.Size(15, 14)
        Me.cb_ct1.TabIndex = 0
        Me.cb_ct1.UseVisualStyleBackColor = True
        '
        'gb_cn
        '
        Me.gb_cn.Controls.Add(Me.cb_cn9)
        Me.gb_cn.Controls.Add(Me.cb_cn8)
        Me.gb_cn.Controls.Add(Me.cb_cn7)
        Me.gb_cn.Controls.Add(Me.cb_cn6)
        Me.gb_cn.Controls.Add(Me.cb_cn5)
        Me.gb_cn.Controls.Add(Me.cb_cn4)
        Me.gb_cn.Controls.Add(Me.cb_cn3)
        Me.gb_cn.Controls.Add(Me.cb_cn2)
        Me.gb_cn.Controls.Add(Me.cb_cn1)
        Me.gb_cn.Controls.Add(Me.rb_cn_select)
        Me.gb_cn.Controls.Add(Me.rb_cn_all)
        Me.gb_cn.Location = New System.Drawing.Point(196, 61)
        Me.gb_cn.Name = "gb_cn"
        Me.gb_cn.Size = New System.Drawing.Size(130, 32)
        Me.gb_cn.TabIndex = 28
        Me.gb_cn.TabStop = False
        Me.gb_cn.Text = "Process Card Numbers"
        '
        'cb_cn9
        '
        Me.cb_cn9.AutoSize = True
        Me.cb_cn9.Enabled = False
        Me.cb_cn9.Location = New System.Drawing.Point(173, 14)
        Me.cb_cn9.Name = "cb_cn9"
        Me.cb_cn9.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn9.TabIndex = 10
        Me.cb_cn9.UseVisualStyleBackColor = True
        Me.cb_cn9.Visible = False
        '
        'cb_cn8
        '
        Me.cb_cn8.AutoSize = True
        Me.cb_cn8.Enabled = False
        Me.cb_cn8.Location = New System.Drawing.Point(168, 14)
        Me.cb_cn8.Name = "cb_cn8"
        Me.cb_cn8.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn8.TabIndex = 9
        Me.cb_cn8.UseVisualStyleBackColor = True
        Me.cb_cn8.Visible = False
        '
        'cb_cn7
        '
        Me.cb_cn7.AutoSize = True
        Me.cb_cn7.Enabled = False
        Me.cb_cn7.Location = New System.Drawing.Point(160, 14)
        Me.cb_cn7.Name = "cb_cn7"
        Me.cb_cn7.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn7.TabIndex = 8
        Me.cb_cn7.UseVisualStyleBackColor = True
        Me.cb_cn7.Visible = False
        '
        'cb_cn6
        '
        Me.cb_cn6.AutoSize = True
        Me.cb_cn6.Enabled = False
        Me.cb_cn6.Location = New System.Drawing.Point(156, 14)
        Me.cb_cn6.Name = "cb_cn6"
        Me.cb_cn6.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn6.TabIndex = 7
        Me.cb_cn6.UseVisualStyleBackColor = True
        Me.cb_cn6.Visible = False
        '
        'cb_cn5
        '
        Me.cb_cn5.AutoSize = True
        Me.cb_cn5.Enabled = False
        Me.cb_cn5.Location = New System.Drawing.Point(148, 14)
        Me.cb_cn5.Name = "cb_cn5"
        Me.cb_cn5.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn5.TabIndex = 6
        Me.cb_cn5.UseVisualStyleBackColor = True
        Me.cb_cn5.Visible = False
        '
        'cb_cn4
        '
        Me.cb_cn4.AutoSize = True
        Me.cb_cn4.Enabled = False
        Me.cb_cn4.Location = New System.Drawing.Point(139, 14)
        Me.cb_cn4.Name = "cb_cn4"
        Me.cb_cn4.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn4.TabIndex = 5
        Me.cb_cn4.UseVisualStyleBackColor = True
        Me.cb_cn4.Visible = False
        '
        'cb_cn3
        '
        Me.cb_cn3.AutoSize = True
        Me.cb_cn3.Enabled = False
        Me.cb_cn3.Location = New System.Drawing.Point(136, 14)
        Me.cb_cn3.Name = "cb_cn3"
        Me.cb_cn3.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn3.TabIndex = 4
        Me.cb_cn3.UseVisualStyleBackColor = True
        Me.cb_cn3.Visible = False
        '
        'cb_cn2
        '
        Me.cb_cn2.AutoSize = True
        Me.cb_cn2.Enabled = False
        Me.cb_cn2.Location = New System.Drawing.Point(131, 14)
        Me.cb_cn2.Name = "cb_cn2"
        Me.cb_cn2.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn2.TabIndex = 3
        Me.cb_cn2.UseVisualStyleBackColor = True
        Me.cb_cn2.Visible = False
        '
        'cb_cn1
        '
        Me.cb_cn1.AutoSize = True
        Me.cb_cn1.Enabled = False
        Me.cb_cn1.Location = New System.Drawing.Point(118, 14)
        Me.cb_cn1.Name = "cb_cn1"
        Me.cb_cn1.Size = New System.Drawing.Size(15, 14)
        Me.cb_cn1.TabIndex = 2
        Me.cb_cn1.UseVisualStyleBackColor = True
        Me.cb_cn1.Visible = False
        '
        'rb_cn_select
        '
        Me.rb_cn_select.AutoSize = True
        Me.rb_cn_select.Enabled = False
        Me.rb_cn_select.Location = New System.Drawing.Point(48, 14)
        Me.rb_cn_select.Name = "rb_cn_select"
        Me.rb_cn_select.Size = New System.Drawing.Size(45, 17)
        Me.rb_cn_select.TabIndex = 1
        Me.rb_cn_select.TabStop = True
        Me.rb_cn_select.Text = "One"
        Me.rb_cn_select.UseVisualStyleBackColor = True
        '
        'rb_cn_all
        '
        Me.rb_cn_all.AutoSize = True
        Me.rb_cn_all.Enabled = False
        Me.rb_cn_all.Location = New System.Drawing.Point(10, 14)
        Me.rb_cn_all.Name = "rb_cn_all"
        Me.rb_cn_all.Size = New System.Drawing.Size(36, 17)
        Me.rb_cn_all.TabIndex = 0
        Me.rb_cn_all.TabStop = True
        Me.rb_cn_all.Text = "All"
        Me.rb_cn_all.UseVisualStyleBackColor = True
        '
        'txt_selfil_access_key
        '
        Me.txt_selfil_access_key.Enabled = False
        Me.txt_selfil_access_key.Location = New System.Drawing.Point(75, 23)
        Me.txt_selfil_access_key.Name = "txt_selfil_access_key"
        Me.txt_selfil_access_key.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_access_key.TabIndex = 35
        '
        'txt_selfil_nr_of_finds
        '
        Me.txt_selfil_nr_of_finds.Enabled = False
        Me.txt_selfil_nr_of_finds.Location = New System.Drawing.Point(75, 92)
        Me.txt_selfil_nr_of_finds.Name = "txt_selfil_nr_of_finds"
        Me.txt_selfil_nr_of_finds.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_nr_of_finds.TabIndex = 26
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(10, 92)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(50, 13)
        Me.Label18.TabIndex = 34
        Me.Label18.Text = "End after"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(10, 68)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(61, 13)
        Me.Label19.TabIndex = 33
        Me.Label19.Text = "End search"
        '
        'txt_selfil_high_value
        '
        Me.txt_selfil_high_value.Enabled = False
        Me.txt_selfil_high_value.Location = New System.Drawing.Point(75, 68)
        Me.txt_selfil_high_value.Name = "txt_selfil_high_value"
        Me.txt_selfil_high_value.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_high_value.TabIndex = 24
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(10, 46)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(64, 13)
        Me.Label20.TabIndex = 32
        Me.Label20.Text = "Start search"
        '
        'txt_selfil_low_value
        '
        Me.txt_selfil_low_value.Enabled = False
        Me.txt_selfil_low_value.Location = New System.Drawing.Point(75, 46)
        Me.txt_selfil_low_value.Name = "txt_selfil_low_value"
        Me.txt_selfil_low_value.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_low_value.TabIndex = 23
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(10, 23)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(25, 13)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "Key"
        '
        'num_static_set
        '
        Me.num_static_set.Location = New System.Drawing.Point(258, 236)
        Me.num_static_set.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_static_set.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_static_set.Name = "num_static_set"
        Me.num_static_set.Size = New System.Drawing.Size(40, 20)
        Me.num_static_set.TabIndex = 70
        Me.num_static_set.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(185, 238)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(67, 13)
        Me.Label22.TabIndex = 71
        Me.Label22.Text = "Static Set:"
        '
        'lbl_generate_error
        '
        Me.lbl_generate_error.AutoSize = True
        Me.lbl_generate_error.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_generate_error.Location = New System.Drawing.Point(186, 264)
        Me.lbl_generate_error.Name = "lbl_generate_error"
        Me.lbl_generate_error.Size = New System.Drawing.Size(52, 13)
        Me.lbl_generate_error.TabIndex = 61
        Me.lbl_generate_error.Text = "Label23"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_generate_error)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.num_static_set)
        Me.Controls.Add(Me.gb_selfil_selection)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.num_format_places5)
        Me.Controls.Add(Me.num_format_places4)
        Me.Controls.Add(Me.num_format_places3)
        Me.Controls.Add(Me.num_format_places2)
        Me.Controls.Add(Me.num_format_places1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txt_factor_format5)
        Me.Controls.Add(Me.txt_factor_format4)
        Me.Controls.Add(Me.txt_factor_format3)
        Me.Controls.Add(Me.txt_factor_format2)
        Me.Controls.Add(Me.txt_factor_format1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txt_factor_type5)
        Me.Controls.Add(Me.txt_factor_type4)
        Me.Controls.Add(Me.txt_factor_type3)
        Me.Controls.Add(Me.txt_factor_type2)
        Me.Controls.Add(Me.txt_factor_type1)
        Me.Controls.Add(Me.txt_factor_name5)
        Me.Controls.Add(Me.txt_factor_name4)
        Me.Controls.Add(Me.txt_factor_name3)
        Me.Controls.Add(Me.txt_factor_name2)
        Me.Controls.Add(Me.txt_factor_name1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cb_srch_item_nr5)
        Me.Controls.Add(Me.cb_srch_card_type5)
        Me.Controls.Add(Me.cb_srch_item_nr4)
        Me.Controls.Add(Me.cb_srch_card_type4)
        Me.Controls.Add(Me.cb_srch_item_nr3)
        Me.Controls.Add(Me.cb_srch_card_type3)
        Me.Controls.Add(Me.cb_srch_item_nr2)
        Me.Controls.Add(Me.cb_srch_card_type2)
        Me.Controls.Add(Me.cb_srch_item_nr1)
        Me.Controls.Add(Me.cb_srch_card_type1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.Text = "Univers 155"
        CType(Me.num_format_places1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_selfil_selection.ResumeLayout(False)
        Me.gb_selfil_selection.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gb_ct.ResumeLayout(False)
        Me.gb_ct.PerformLayout()
        Me.gb_cn.ResumeLayout(False)
        Me.gb_cn.PerformLayout()
        CType(Me.num_static_set, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
