Partial Class Form5
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form5))
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Button_Quit = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gb_ct = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.labelxx = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cb_ct9 = New System.Windows.Forms.CheckBox()
        Me.cb_ct8 = New System.Windows.Forms.CheckBox()
        Me.cb_ct7 = New System.Windows.Forms.CheckBox()
        Me.cb_ct6 = New System.Windows.Forms.CheckBox()
        Me.cb_ct5 = New System.Windows.Forms.CheckBox()
        Me.cb_ct4 = New System.Windows.Forms.CheckBox()
        Me.cb_ct3 = New System.Windows.Forms.CheckBox()
        Me.cb_ct2 = New System.Windows.Forms.CheckBox()
        Me.cb_ct1 = New System.Windows.Forms.CheckBox()
        Me.txt_selfil_nr_of_finds = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_selfil_high_value = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_selfil_low_value = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_selfil_access_key = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.gb_selfil_selection = New System.Windows.Forms.GroupBox()
        Me.gb_report_generator_selection = New System.Windows.Forms.GroupBox()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.rb_cn_all = New System.Windows.Forms.RadioButton()
        Me.rb_cn_select = New System.Windows.Forms.RadioButton()
        Me.cb_cn1 = New System.Windows.Forms.CheckBox()
        Me.cb_cn2 = New System.Windows.Forms.CheckBox()
        Me.cb_cn3 = New System.Windows.Forms.CheckBox()
        Me.cb_cn4 = New System.Windows.Forms.CheckBox()
        Me.cb_cn5 = New System.Windows.Forms.CheckBox()
        Me.cb_cn6 = New System.Windows.Forms.CheckBox()
        Me.cb_cn7 = New System.Windows.Forms.CheckBox()
        Me.cb_cn8 = New System.Windows.Forms.CheckBox()
        Me.cb_cn9 = New System.Windows.Forms.CheckBox()
        Me.gb_cn = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.num_format_places5 = New System.Windows.Forms.NumericUpDown()
        Me.num_format_places4 = New System.Windows.Forms.NumericUpDown()
        Me.num_format_places3 = New System.Windows.Forms.NumericUpDown()
        Me.num_format_places2 = New System.Windows.Forms.NumericUpDown()
        Me.num_format_places1 = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_factor_format5 = New System.Windows.Forms.TextBox()
        Me.txt_factor_format4 = New System.Windows.Forms.TextBox()
        Me.txt_factor_format3 = New System.Windows.Forms.TextBox()
        Me.txt_factor_format2 = New System.Windows.Forms.TextBox()
        Me.txt_factor_format1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_factor_type5 = New System.Windows.Forms.TextBox()
        Me.txt_factor_type4 = New System.Windows.Forms.TextBox()
        Me.txt_factor_type3 = New System.Windows.Forms.TextBox()
        Me.txt_factor_type2 = New System.Windows.Forms.TextBox()
        Me.txt_factor_type1 = New System.Windows.Forms.TextBox()
        Me.txt_factor_name5 = New System.Windows.Forms.TextBox()
        Me.txt_factor_name4 = New System.Windows.Forms.TextBox()
        Me.txt_factor_name3 = New System.Windows.Forms.TextBox()
        Me.txt_factor_name2 = New System.Windows.Forms.TextBox()
        Me.txt_factor_name1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cb_srch_item_nr5 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_card_type5 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_item_nr4 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_card_type4 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_item_nr3 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_card_type3 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_item_nr2 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_card_type2 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_item_nr1 = New System.Windows.Forms.ComboBox()
        Me.cb_srch_card_type1 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.num_static_set = New System.Windows.Forms.NumericUpDown()
        Me.gb_ct.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gb_selfil_selection.SuspendLayout()
        Me.gb_report_generator_selection.SuspendLayout()
        Me.gb_cn.SuspendLayout()
        CType(Me.num_format_places5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_format_places1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_static_set, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_Start
        '
        Me.Button_Start.Location = New System.Drawing.Point(435, 500)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(50, 25)
        Me.Button_Start.TabIndex = 2
        Me.Button_Start.Text = "Start"
        Me.ToolTip1.SetToolTip(Me.Button_Start, "Left Click to Print Report." & vbCrLf & "Right Click to Preview Report.")
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 3
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(134, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(286, 24)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Static Index Generate Module"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(476, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 37
        Me.Label13.Text = "Line"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(265, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "String"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(65, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Item Number/Name"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Card Type"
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
        Me.gb_ct.Location = New System.Drawing.Point(205, 19)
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
        'txt_selfil_nr_of_finds
        '
        Me.txt_selfil_nr_of_finds.Enabled = False
        Me.txt_selfil_nr_of_finds.Location = New System.Drawing.Point(75, 92)
        Me.txt_selfil_nr_of_finds.Name = "txt_selfil_nr_of_finds"
        Me.txt_selfil_nr_of_finds.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_nr_of_finds.TabIndex = 26
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "End after"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "End search"
        '
        'txt_selfil_high_value
        '
        Me.txt_selfil_high_value.Enabled = False
        Me.txt_selfil_high_value.Location = New System.Drawing.Point(75, 68)
        Me.txt_selfil_high_value.Name = "txt_selfil_high_value"
        Me.txt_selfil_high_value.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_high_value.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Start search"
        '
        'txt_selfil_low_value
        '
        Me.txt_selfil_low_value.Enabled = False
        Me.txt_selfil_low_value.Location = New System.Drawing.Point(75, 46)
        Me.txt_selfil_low_value.Name = "txt_selfil_low_value"
        Me.txt_selfil_low_value.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_low_value.TabIndex = 23
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(25, 13)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Key"
        '
        'txt_selfil_access_key
        '
        Me.txt_selfil_access_key.Enabled = False
        Me.txt_selfil_access_key.Location = New System.Drawing.Point(75, 23)
        Me.txt_selfil_access_key.Name = "txt_selfil_access_key"
        Me.txt_selfil_access_key.Size = New System.Drawing.Size(100, 20)
        Me.txt_selfil_access_key.TabIndex = 35
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListBox2)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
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
        'gb_selfil_selection
        '
        Me.gb_selfil_selection.Controls.Add(Me.GroupBox2)
        Me.gb_selfil_selection.Controls.Add(Me.gb_ct)
        Me.gb_selfil_selection.Controls.Add(Me.gb_cn)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_access_key)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_nr_of_finds)
        Me.gb_selfil_selection.Controls.Add(Me.Label6)
        Me.gb_selfil_selection.Controls.Add(Me.Label5)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_high_value)
        Me.gb_selfil_selection.Controls.Add(Me.Label4)
        Me.gb_selfil_selection.Controls.Add(Me.txt_selfil_low_value)
        Me.gb_selfil_selection.Controls.Add(Me.Label11)
        Me.gb_selfil_selection.Location = New System.Drawing.Point(7, 21)
        Me.gb_selfil_selection.Name = "gb_selfil_selection"
        Me.gb_selfil_selection.Size = New System.Drawing.Size(592, 197)
        Me.gb_selfil_selection.TabIndex = 68
        Me.gb_selfil_selection.TabStop = False
        Me.gb_selfil_selection.Text = "Selfil Selection"
        '
        'gb_report_generator_selection
        '
        Me.gb_report_generator_selection.Controls.Add(Me.Label10)
        Me.gb_report_generator_selection.Controls.Add(Me.num_format_places5)
        Me.gb_report_generator_selection.Controls.Add(Me.num_format_places4)
        Me.gb_report_generator_selection.Controls.Add(Me.num_format_places3)
        Me.gb_report_generator_selection.Controls.Add(Me.num_format_places2)
        Me.gb_report_generator_selection.Controls.Add(Me.num_format_places1)
        Me.gb_report_generator_selection.Controls.Add(Me.Label9)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_format5)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_format4)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_format3)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_format2)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_format1)
        Me.gb_report_generator_selection.Controls.Add(Me.Label1)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_type5)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_type4)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_type3)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_type2)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_type1)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_name5)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_name4)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_name3)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_name2)
        Me.gb_report_generator_selection.Controls.Add(Me.txt_factor_name1)
        Me.gb_report_generator_selection.Controls.Add(Me.Label2)
        Me.gb_report_generator_selection.Controls.Add(Me.Label14)
        Me.gb_report_generator_selection.Controls.Add(Me.Label15)
        Me.gb_report_generator_selection.Controls.Add(Me.Label16)
        Me.gb_report_generator_selection.Controls.Add(Me.Label17)
        Me.gb_report_generator_selection.Controls.Add(Me.Label18)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_item_nr5)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_card_type5)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_item_nr4)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_card_type4)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_item_nr3)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_card_type3)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_item_nr2)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_card_type2)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_item_nr1)
        Me.gb_report_generator_selection.Controls.Add(Me.cb_srch_card_type1)
        Me.gb_report_generator_selection.Controls.Add(Me.Label19)
        Me.gb_report_generator_selection.Controls.Add(Me.Label20)
        Me.gb_report_generator_selection.Location = New System.Drawing.Point(7, 224)
        Me.gb_report_generator_selection.Name = "gb_report_generator_selection"
        Me.gb_report_generator_selection.Size = New System.Drawing.Size(592, 179)
        Me.gb_report_generator_selection.TabIndex = 69
        Me.gb_report_generator_selection.TabStop = False
        Me.gb_report_generator_selection.Text = "Static Index Factors Selection"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(555, 501)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(55, 23)
        Me.ProgressBar1.TabIndex = 72
        Me.ProgressBar1.Visible = False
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
        Me.gb_cn.Location = New System.Drawing.Point(205, 65)
        Me.gb_cn.Name = "gb_cn"
        Me.gb_cn.Size = New System.Drawing.Size(130, 32)
        Me.gb_cn.TabIndex = 28
        Me.gb_cn.TabStop = False
        Me.gb_cn.Text = "Process Card Numbers"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(545, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 13)
        Me.Label10.TabIndex = 108
        Me.Label10.Text = "Length"
        '
        'num_format_places5
        '
        Me.num_format_places5.Enabled = False
        Me.num_format_places5.Location = New System.Drawing.Point(548, 146)
        Me.num_format_places5.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places5.Name = "num_format_places5"
        Me.num_format_places5.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places5.TabIndex = 107
        Me.num_format_places5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places4
        '
        Me.num_format_places4.Enabled = False
        Me.num_format_places4.Location = New System.Drawing.Point(548, 119)
        Me.num_format_places4.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places4.Name = "num_format_places4"
        Me.num_format_places4.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places4.TabIndex = 106
        Me.num_format_places4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places3
        '
        Me.num_format_places3.Enabled = False
        Me.num_format_places3.Location = New System.Drawing.Point(548, 92)
        Me.num_format_places3.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places3.Name = "num_format_places3"
        Me.num_format_places3.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places3.TabIndex = 105
        Me.num_format_places3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places2
        '
        Me.num_format_places2.Enabled = False
        Me.num_format_places2.Location = New System.Drawing.Point(548, 65)
        Me.num_format_places2.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places2.Name = "num_format_places2"
        Me.num_format_places2.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places2.TabIndex = 104
        Me.num_format_places2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_format_places1
        '
        Me.num_format_places1.Enabled = False
        Me.num_format_places1.Location = New System.Drawing.Point(548, 38)
        Me.num_format_places1.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.num_format_places1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_format_places1.Name = "num_format_places1"
        Me.num_format_places1.Size = New System.Drawing.Size(36, 20)
        Me.num_format_places1.TabIndex = 103
        Me.num_format_places1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(440, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 102
        Me.Label9.Text = "Format"
        '
        'txt_factor_format5
        '
        Me.txt_factor_format5.AcceptsReturn = True
        Me.txt_factor_format5.Location = New System.Drawing.Point(442, 147)
        Me.txt_factor_format5.Name = "txt_factor_format5"
        Me.txt_factor_format5.ReadOnly = True
        Me.txt_factor_format5.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format5.TabIndex = 101
        '
        'txt_factor_format4
        '
        Me.txt_factor_format4.Location = New System.Drawing.Point(442, 120)
        Me.txt_factor_format4.Name = "txt_factor_format4"
        Me.txt_factor_format4.ReadOnly = True
        Me.txt_factor_format4.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format4.TabIndex = 100
        '
        'txt_factor_format3
        '
        Me.txt_factor_format3.Location = New System.Drawing.Point(442, 93)
        Me.txt_factor_format3.Name = "txt_factor_format3"
        Me.txt_factor_format3.ReadOnly = True
        Me.txt_factor_format3.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format3.TabIndex = 99
        '
        'txt_factor_format2
        '
        Me.txt_factor_format2.Location = New System.Drawing.Point(442, 66)
        Me.txt_factor_format2.Name = "txt_factor_format2"
        Me.txt_factor_format2.ReadOnly = True
        Me.txt_factor_format2.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format2.TabIndex = 98
        '
        'txt_factor_format1
        '
        Me.txt_factor_format1.Location = New System.Drawing.Point(442, 38)
        Me.txt_factor_format1.Name = "txt_factor_format1"
        Me.txt_factor_format1.ReadOnly = True
        Me.txt_factor_format1.Size = New System.Drawing.Size(100, 20)
        Me.txt_factor_format1.TabIndex = 97
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(402, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 96
        Me.Label1.Text = "Type"
        '
        'txt_factor_type5
        '
        Me.txt_factor_type5.AcceptsReturn = True
        Me.txt_factor_type5.Location = New System.Drawing.Point(406, 147)
        Me.txt_factor_type5.Name = "txt_factor_type5"
        Me.txt_factor_type5.ReadOnly = True
        Me.txt_factor_type5.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type5.TabIndex = 95
        '
        'txt_factor_type4
        '
        Me.txt_factor_type4.Location = New System.Drawing.Point(406, 120)
        Me.txt_factor_type4.Name = "txt_factor_type4"
        Me.txt_factor_type4.ReadOnly = True
        Me.txt_factor_type4.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type4.TabIndex = 94
        '
        'txt_factor_type3
        '
        Me.txt_factor_type3.Location = New System.Drawing.Point(406, 93)
        Me.txt_factor_type3.Name = "txt_factor_type3"
        Me.txt_factor_type3.ReadOnly = True
        Me.txt_factor_type3.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type3.TabIndex = 93
        '
        'txt_factor_type2
        '
        Me.txt_factor_type2.Location = New System.Drawing.Point(406, 66)
        Me.txt_factor_type2.Name = "txt_factor_type2"
        Me.txt_factor_type2.ReadOnly = True
        Me.txt_factor_type2.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type2.TabIndex = 92
        '
        'txt_factor_type1
        '
        Me.txt_factor_type1.Location = New System.Drawing.Point(406, 38)
        Me.txt_factor_type1.Name = "txt_factor_type1"
        Me.txt_factor_type1.ReadOnly = True
        Me.txt_factor_type1.Size = New System.Drawing.Size(30, 20)
        Me.txt_factor_type1.TabIndex = 91
        '
        'txt_factor_name5
        '
        Me.txt_factor_name5.AcceptsReturn = True
        Me.txt_factor_name5.Location = New System.Drawing.Point(250, 147)
        Me.txt_factor_name5.Name = "txt_factor_name5"
        Me.txt_factor_name5.ReadOnly = True
        Me.txt_factor_name5.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name5.TabIndex = 90
        '
        'txt_factor_name4
        '
        Me.txt_factor_name4.Location = New System.Drawing.Point(250, 120)
        Me.txt_factor_name4.Name = "txt_factor_name4"
        Me.txt_factor_name4.ReadOnly = True
        Me.txt_factor_name4.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name4.TabIndex = 89
        '
        'txt_factor_name3
        '
        Me.txt_factor_name3.Location = New System.Drawing.Point(250, 93)
        Me.txt_factor_name3.Name = "txt_factor_name3"
        Me.txt_factor_name3.ReadOnly = True
        Me.txt_factor_name3.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name3.TabIndex = 88
        '
        'txt_factor_name2
        '
        Me.txt_factor_name2.Location = New System.Drawing.Point(250, 66)
        Me.txt_factor_name2.Name = "txt_factor_name2"
        Me.txt_factor_name2.ReadOnly = True
        Me.txt_factor_name2.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name2.TabIndex = 87
        '
        'txt_factor_name1
        '
        Me.txt_factor_name1.Location = New System.Drawing.Point(250, 38)
        Me.txt_factor_name1.Name = "txt_factor_name1"
        Me.txt_factor_name1.ReadOnly = True
        Me.txt_factor_name1.Size = New System.Drawing.Size(150, 20)
        Me.txt_factor_name1.TabIndex = 86
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(247, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Factor Name"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 149)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 13)
        Me.Label14.TabIndex = 84
        Me.Label14.Text = "5"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 122)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 83
        Me.Label15.Text = "4"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 95)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(13, 13)
        Me.Label16.TabIndex = 82
        Me.Label16.Text = "3"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 68)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(13, 13)
        Me.Label17.TabIndex = 81
        Me.Label17.Text = "2"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(4, 41)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(13, 13)
        Me.Label18.TabIndex = 80
        Me.Label18.Text = "1"
        '
        'cb_srch_item_nr5
        '
        Me.cb_srch_item_nr5.Enabled = False
        Me.cb_srch_item_nr5.FormattingEnabled = True
        Me.cb_srch_item_nr5.Location = New System.Drawing.Point(94, 146)
        Me.cb_srch_item_nr5.Name = "cb_srch_item_nr5"
        Me.cb_srch_item_nr5.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr5.TabIndex = 79
        '
        'cb_srch_card_type5
        '
        Me.cb_srch_card_type5.Enabled = False
        Me.cb_srch_card_type5.FormattingEnabled = True
        Me.cb_srch_card_type5.Location = New System.Drawing.Point(19, 146)
        Me.cb_srch_card_type5.Name = "cb_srch_card_type5"
        Me.cb_srch_card_type5.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type5.TabIndex = 78
        '
        'cb_srch_item_nr4
        '
        Me.cb_srch_item_nr4.Enabled = False
        Me.cb_srch_item_nr4.FormattingEnabled = True
        Me.cb_srch_item_nr4.Location = New System.Drawing.Point(94, 119)
        Me.cb_srch_item_nr4.Name = "cb_srch_item_nr4"
        Me.cb_srch_item_nr4.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr4.TabIndex = 77
        '
        'cb_srch_card_type4
        '
        Me.cb_srch_card_type4.Enabled = False
        Me.cb_srch_card_type4.FormattingEnabled = True
        Me.cb_srch_card_type4.Location = New System.Drawing.Point(19, 119)
        Me.cb_srch_card_type4.Name = "cb_srch_card_type4"
        Me.cb_srch_card_type4.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type4.TabIndex = 76
        '
        'cb_srch_item_nr3
        '
        Me.cb_srch_item_nr3.Enabled = False
        Me.cb_srch_item_nr3.FormattingEnabled = True
        Me.cb_srch_item_nr3.Location = New System.Drawing.Point(94, 92)
        Me.cb_srch_item_nr3.Name = "cb_srch_item_nr3"
        Me.cb_srch_item_nr3.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr3.TabIndex = 75
        '
        'cb_srch_card_type3
        '
        Me.cb_srch_card_type3.Enabled = False
        Me.cb_srch_card_type3.FormattingEnabled = True
        Me.cb_srch_card_type3.Location = New System.Drawing.Point(19, 92)
        Me.cb_srch_card_type3.Name = "cb_srch_card_type3"
        Me.cb_srch_card_type3.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type3.TabIndex = 74
        '
        'cb_srch_item_nr2
        '
        Me.cb_srch_item_nr2.Enabled = False
        Me.cb_srch_item_nr2.FormattingEnabled = True
        Me.cb_srch_item_nr2.Location = New System.Drawing.Point(94, 65)
        Me.cb_srch_item_nr2.Name = "cb_srch_item_nr2"
        Me.cb_srch_item_nr2.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr2.TabIndex = 73
        '
        'cb_srch_card_type2
        '
        Me.cb_srch_card_type2.Enabled = False
        Me.cb_srch_card_type2.FormattingEnabled = True
        Me.cb_srch_card_type2.Location = New System.Drawing.Point(19, 65)
        Me.cb_srch_card_type2.Name = "cb_srch_card_type2"
        Me.cb_srch_card_type2.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type2.TabIndex = 72
        '
        'cb_srch_item_nr1
        '
        Me.cb_srch_item_nr1.Enabled = False
        Me.cb_srch_item_nr1.FormattingEnabled = True
        Me.cb_srch_item_nr1.Location = New System.Drawing.Point(94, 38)
        Me.cb_srch_item_nr1.Name = "cb_srch_item_nr1"
        Me.cb_srch_item_nr1.Size = New System.Drawing.Size(150, 21)
        Me.cb_srch_item_nr1.TabIndex = 71
        '
        'cb_srch_card_type1
        '
        Me.cb_srch_card_type1.Enabled = False
        Me.cb_srch_card_type1.FormattingEnabled = True
        Me.cb_srch_card_type1.Location = New System.Drawing.Point(19, 38)
        Me.cb_srch_card_type1.Name = "cb_srch_card_type1"
        Me.cb_srch_card_type1.Size = New System.Drawing.Size(69, 21)
        Me.cb_srch_card_type1.TabIndex = 70
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(91, 22)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(67, 13)
        Me.Label19.TabIndex = 69
        Me.Label19.Text = "Item Name"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(16, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(33, 13)
        Me.Label20.TabIndex = 68
        Me.Label20.Text = "Card"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(215, 425)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(67, 13)
        Me.Label22.TabIndex = 74
        Me.Label22.Text = "Static Set:"
        '
        'num_static_set
        '
        Me.num_static_set.Enabled = False
        Me.num_static_set.Location = New System.Drawing.Point(288, 423)
        Me.num_static_set.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_static_set.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_static_set.Name = "num_static_set"
        Me.num_static_set.Size = New System.Drawing.Size(40, 20)
        Me.num_static_set.TabIndex = 73
        Me.num_static_set.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Form5
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.num_static_set)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.gb_report_generator_selection)
        Me.Controls.Add(Me.gb_selfil_selection)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.Button_Start)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form5"
        Me.Text = "Univers 155"
        Me.gb_ct.ResumeLayout(False)
        Me.gb_ct.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gb_selfil_selection.ResumeLayout(False)
        Me.gb_selfil_selection.PerformLayout()
        Me.gb_report_generator_selection.ResumeLayout(False)
        Me.gb_report_generator_selection.PerformLayout()
        Me.gb_cn.ResumeLayout(False)
        Me.gb_cn.PerformLayout()
        CType(Me.num_format_places5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_format_places1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_static_set, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents gb_ct As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents labelxx As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cb_ct9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct1 As System.Windows.Forms.CheckBox
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_access_key As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents gb_selfil_selection As System.Windows.Forms.GroupBox
    Friend WithEvents gb_report_generator_selection As System.Windows.Forms.GroupBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents cb_cn1 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn9 As System.Windows.Forms.CheckBox
    Friend WithEvents gb_cn As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents num_format_places5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_format_places4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_format_places3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_format_places2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_format_places1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_factor_format5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_format4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_format3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_format2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_format1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_factor_type5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_type4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_type3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_type2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_type1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_name5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_name4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_name3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_name2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_factor_name1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cb_srch_item_nr5 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_card_type5 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_item_nr4 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_card_type4 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_card_type3 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents num_static_set As System.Windows.Forms.NumericUpDown
End Class
