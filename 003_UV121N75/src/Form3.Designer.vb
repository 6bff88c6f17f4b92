<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txt_line_24 = New System.Windows.Forms.TextBox
        Me.txt_line_23 = New System.Windows.Forms.TextBox
        Me.txt_line_22 = New System.Windows.Forms.TextBox
        Me.txt_line_21 = New System.Windows.Forms.TextBox
        Me.txt_line_20 = New System.Windows.Forms.TextBox
        Me.txt_line_19 = New System.Windows.Forms.TextBox
        Me.txt_line_18 = New System.Windows.Forms.TextBox
        Me.txt_line_17 = New System.Windows.Forms.TextBox
        Me.txt_line_16 = New System.Windows.Forms.TextBox
        Me.txt_line_15 = New System.Windows.Forms.TextBox
        Me.txt_line_14 = New System.Windows.Forms.TextBox
        Me.txt_line_13 = New System.Windows.Forms.TextBox
        Me.txt_line_12 = New System.Windows.Forms.TextBox
        Me.txt_line_11 = New System.Windows.Forms.TextBox
        Me.txt_line_10 = New System.Windows.Forms.TextBox
        Me.txt_line_09 = New System.Windows.Forms.TextBox
        Me.txt_line_08 = New System.Windows.Forms.TextBox
        Me.txt_line_07 = New System.Windows.Forms.TextBox
        Me.txt_line_06 = New System.Windows.Forms.TextBox
        Me.txt_line_05 = New System.Windows.Forms.TextBox
        Me.txt_line_04 = New System.Windows.Forms.TextBox
        Me.txt_line_03 = New System.Windows.Forms.TextBox
        Me.txt_line_02 = New System.Windows.Forms.TextBox
        Me.txt_line_01 = New System.Windows.Forms.TextBox
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Button_Start = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label6 = New System.Windows.Forms.Label
        Me.gb_medians = New System.Windows.Forms.GroupBox
        Me.rb_medians_no = New System.Windows.Forms.RadioButton
        Me.rb_medians_yes = New System.Windows.Forms.RadioButton
        Me.gb_view_results = New System.Windows.Forms.GroupBox
        Me.rb_view_results_no = New System.Windows.Forms.RadioButton
        Me.rb_view_results_yes = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.gb_continue = New System.Windows.Forms.GroupBox
        Me.rb_continue_no = New System.Windows.Forms.RadioButton
        Me.rb_continue_yes = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.gb_medians.SuspendLayout()
        Me.gb_view_results.SuspendLayout()
        Me.gb_continue.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.txt_line_24)
        Me.Panel1.Controls.Add(Me.txt_line_23)
        Me.Panel1.Controls.Add(Me.txt_line_22)
        Me.Panel1.Controls.Add(Me.txt_line_21)
        Me.Panel1.Controls.Add(Me.txt_line_20)
        Me.Panel1.Controls.Add(Me.txt_line_19)
        Me.Panel1.Controls.Add(Me.txt_line_18)
        Me.Panel1.Controls.Add(Me.txt_line_17)
        Me.Panel1.Controls.Add(Me.txt_line_16)
        Me.Panel1.Controls.Add(Me.txt_line_15)
        Me.Panel1.Controls.Add(Me.txt_line_14)
        Me.Panel1.Controls.Add(Me.txt_line_13)
        Me.Panel1.Controls.Add(Me.txt_line_12)
        Me.Panel1.Controls.Add(Me.txt_line_11)
        Me.Panel1.Controls.Add(Me.txt_line_10)
        Me.Panel1.Controls.Add(Me.txt_line_09)
        Me.Panel1.Controls.Add(Me.txt_line_08)
        Me.Panel1.Controls.Add(Me.txt_line_07)
        Me.Panel1.Controls.Add(Me.txt_line_06)
        Me.Panel1.Controls.Add(Me.txt_line_05)
        Me.Panel1.Controls.Add(Me.txt_line_04)
        Me.Panel1.Controls.Add(Me.txt_line_03)
        Me.Panel1.Controls.Add(Me.txt_line_02)
        Me.Panel1.Controls.Add(Me.txt_line_01)
        Me.Panel1.Location = New System.Drawing.Point(27, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(570, 427)
        Me.Panel1.TabIndex = 0
        '
        'txt_line_24
        '
        Me.txt_line_24.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_24.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_24.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_24.Location = New System.Drawing.Point(1, 394)
        Me.txt_line_24.MaxLength = 132
        Me.txt_line_24.Name = "txt_line_24"
        Me.txt_line_24.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_24.TabIndex = 23
        Me.txt_line_24.TabStop = False
        '
        'txt_line_23
        '
        Me.txt_line_23.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_23.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_23.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_23.Location = New System.Drawing.Point(1, 377)
        Me.txt_line_23.MaxLength = 132
        Me.txt_line_23.Name = "txt_line_23"
        Me.txt_line_23.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_23.TabIndex = 22
        Me.txt_line_23.TabStop = False
        '
        'txt_line_22
        '
        Me.txt_line_22.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_22.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_22.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_22.Location = New System.Drawing.Point(1, 360)
        Me.txt_line_22.MaxLength = 132
        Me.txt_line_22.Name = "txt_line_22"
        Me.txt_line_22.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_22.TabIndex = 21
        Me.txt_line_22.TabStop = False
        '
        'txt_line_21
        '
        Me.txt_line_21.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_21.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_21.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_21.Location = New System.Drawing.Point(1, 343)
        Me.txt_line_21.MaxLength = 132
        Me.txt_line_21.Name = "txt_line_21"
        Me.txt_line_21.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_21.TabIndex = 20
        Me.txt_line_21.TabStop = False
        '
        'txt_line_20
        '
        Me.txt_line_20.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_20.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_20.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_20.Location = New System.Drawing.Point(1, 326)
        Me.txt_line_20.MaxLength = 132
        Me.txt_line_20.Name = "txt_line_20"
        Me.txt_line_20.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_20.TabIndex = 19
        Me.txt_line_20.TabStop = False
        '
        'txt_line_19
        '
        Me.txt_line_19.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_19.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_19.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_19.Location = New System.Drawing.Point(1, 309)
        Me.txt_line_19.MaxLength = 132
        Me.txt_line_19.Name = "txt_line_19"
        Me.txt_line_19.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_19.TabIndex = 18
        Me.txt_line_19.TabStop = False
        '
        'txt_line_18
        '
        Me.txt_line_18.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_18.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_18.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_18.Location = New System.Drawing.Point(1, 292)
        Me.txt_line_18.MaxLength = 132
        Me.txt_line_18.Name = "txt_line_18"
        Me.txt_line_18.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_18.TabIndex = 17
        Me.txt_line_18.TabStop = False
        '
        'txt_line_17
        '
        Me.txt_line_17.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_17.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_17.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_17.Location = New System.Drawing.Point(1, 275)
        Me.txt_line_17.MaxLength = 132
        Me.txt_line_17.Name = "txt_line_17"
        Me.txt_line_17.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_17.TabIndex = 16
        Me.txt_line_17.TabStop = False
        '
        'txt_line_16
        '
        Me.txt_line_16.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_16.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_16.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_16.Location = New System.Drawing.Point(1, 258)
        Me.txt_line_16.MaxLength = 132
        Me.txt_line_16.Name = "txt_line_16"
        Me.txt_line_16.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_16.TabIndex = 15
        Me.txt_line_16.TabStop = False
        '
        'txt_line_15
        '
        Me.txt_line_15.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_15.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_15.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_15.Location = New System.Drawing.Point(1, 241)
        Me.txt_line_15.MaxLength = 132
        Me.txt_line_15.Name = "txt_line_15"
        Me.txt_line_15.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_15.TabIndex = 14
        Me.txt_line_15.TabStop = False
        '
        'txt_line_14
        '
        Me.txt_line_14.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_14.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_14.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_14.Location = New System.Drawing.Point(1, 224)
        Me.txt_line_14.MaxLength = 132
        Me.txt_line_14.Name = "txt_line_14"
        Me.txt_line_14.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_14.TabIndex = 13
        Me.txt_line_14.TabStop = False
        '
        'txt_line_13
        '
        Me.txt_line_13.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_13.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_13.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_13.Location = New System.Drawing.Point(1, 207)
        Me.txt_line_13.MaxLength = 132
        Me.txt_line_13.Name = "txt_line_13"
        Me.txt_line_13.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_13.TabIndex = 12
        Me.txt_line_13.TabStop = False
        '
        'txt_line_12
        '
        Me.txt_line_12.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_12.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_12.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_12.Location = New System.Drawing.Point(1, 190)
        Me.txt_line_12.MaxLength = 132
        Me.txt_line_12.Name = "txt_line_12"
        Me.txt_line_12.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_12.TabIndex = 11
        Me.txt_line_12.TabStop = False
        '
        'txt_line_11
        '
        Me.txt_line_11.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_11.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_11.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_11.Location = New System.Drawing.Point(1, 173)
        Me.txt_line_11.MaxLength = 132
        Me.txt_line_11.Name = "txt_line_11"
        Me.txt_line_11.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_11.TabIndex = 10
        Me.txt_line_11.TabStop = False
        '
        'txt_line_10
        '
        Me.txt_line_10.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_10.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_10.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_10.Location = New System.Drawing.Point(1, 156)
        Me.txt_line_10.MaxLength = 132
        Me.txt_line_10.Name = "txt_line_10"
        Me.txt_line_10.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_10.TabIndex = 9
        Me.txt_line_10.TabStop = False
        '
        'txt_line_09
        '
        Me.txt_line_09.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_09.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_09.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_09.Location = New System.Drawing.Point(1, 139)
        Me.txt_line_09.MaxLength = 132
        Me.txt_line_09.Name = "txt_line_09"
        Me.txt_line_09.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_09.TabIndex = 8
        Me.txt_line_09.TabStop = False
        '
        'txt_line_08
        '
        Me.txt_line_08.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_08.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_08.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_08.Location = New System.Drawing.Point(1, 122)
        Me.txt_line_08.MaxLength = 132
        Me.txt_line_08.Name = "txt_line_08"
        Me.txt_line_08.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_08.TabIndex = 7
        Me.txt_line_08.TabStop = False
        '
        'txt_line_07
        '
        Me.txt_line_07.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_07.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_07.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_07.Location = New System.Drawing.Point(1, 105)
        Me.txt_line_07.MaxLength = 132
        Me.txt_line_07.Name = "txt_line_07"
        Me.txt_line_07.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_07.TabIndex = 6
        Me.txt_line_07.TabStop = False
        '
        'txt_line_06
        '
        Me.txt_line_06.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_06.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_06.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_06.Location = New System.Drawing.Point(1, 88)
        Me.txt_line_06.MaxLength = 132
        Me.txt_line_06.Name = "txt_line_06"
        Me.txt_line_06.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_06.TabIndex = 5
        Me.txt_line_06.TabStop = False
        '
        'txt_line_05
        '
        Me.txt_line_05.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_05.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_05.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_05.Location = New System.Drawing.Point(1, 71)
        Me.txt_line_05.MaxLength = 132
        Me.txt_line_05.Name = "txt_line_05"
        Me.txt_line_05.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_05.TabIndex = 4
        Me.txt_line_05.TabStop = False
        '
        'txt_line_04
        '
        Me.txt_line_04.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_04.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_04.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_04.Location = New System.Drawing.Point(1, 54)
        Me.txt_line_04.MaxLength = 132
        Me.txt_line_04.Name = "txt_line_04"
        Me.txt_line_04.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_04.TabIndex = 3
        Me.txt_line_04.TabStop = False
        '
        'txt_line_03
        '
        Me.txt_line_03.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_03.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_03.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_03.Location = New System.Drawing.Point(1, 37)
        Me.txt_line_03.MaxLength = 132
        Me.txt_line_03.Name = "txt_line_03"
        Me.txt_line_03.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_03.TabIndex = 2
        Me.txt_line_03.TabStop = False
        '
        'txt_line_02
        '
        Me.txt_line_02.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_02.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_02.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_02.Location = New System.Drawing.Point(1, 20)
        Me.txt_line_02.MaxLength = 132
        Me.txt_line_02.Name = "txt_line_02"
        Me.txt_line_02.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_02.TabIndex = 1
        Me.txt_line_02.TabStop = False
        '
        'txt_line_01
        '
        Me.txt_line_01.BackColor = System.Drawing.SystemColors.Control
        Me.txt_line_01.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_line_01.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_line_01.Location = New System.Drawing.Point(1, 3)
        Me.txt_line_01.MaxLength = 132
        Me.txt_line_01.Name = "txt_line_01"
        Me.txt_line_01.Size = New System.Drawing.Size(932, 13)
        Me.txt_line_01.TabIndex = 0
        Me.txt_line_01.TabStop = False
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 5
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Button_Start
        '
        Me.Button_Start.Location = New System.Drawing.Point(435, 500)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(50, 25)
        Me.Button_Start.TabIndex = 2
        Me.Button_Start.Text = "Start"
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(557, 500)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(55, 23)
        Me.ProgressBar1.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(170, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(211, 24)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Quick Print Emulation"
        '
        'gb_medians
        '
        Me.gb_medians.Controls.Add(Me.rb_medians_no)
        Me.gb_medians.Controls.Add(Me.rb_medians_yes)
        Me.gb_medians.Location = New System.Drawing.Point(79, 481)
        Me.gb_medians.Name = "gb_medians"
        Me.gb_medians.Size = New System.Drawing.Size(117, 45)
        Me.gb_medians.TabIndex = 20
        Me.gb_medians.TabStop = False
        Me.gb_medians.Text = "Calculate Medians?"
        '
        'rb_medians_no
        '
        Me.rb_medians_no.AutoSize = True
        Me.rb_medians_no.Checked = True
        Me.rb_medians_no.Location = New System.Drawing.Point(59, 19)
        Me.rb_medians_no.Name = "rb_medians_no"
        Me.rb_medians_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_medians_no.TabIndex = 1
        Me.rb_medians_no.TabStop = True
        Me.rb_medians_no.Text = "No"
        Me.rb_medians_no.UseVisualStyleBackColor = True
        '
        'rb_medians_yes
        '
        Me.rb_medians_yes.AutoSize = True
        Me.rb_medians_yes.Location = New System.Drawing.Point(10, 19)
        Me.rb_medians_yes.Name = "rb_medians_yes"
        Me.rb_medians_yes.Size = New System.Drawing.Size(43, 17)
        Me.rb_medians_yes.TabIndex = 0
        Me.rb_medians_yes.Text = "Yes"
        Me.rb_medians_yes.UseVisualStyleBackColor = True
        '
        'gb_view_results
        '
        Me.gb_view_results.Controls.Add(Me.rb_view_results_no)
        Me.gb_view_results.Controls.Add(Me.rb_view_results_yes)
        Me.gb_view_results.Location = New System.Drawing.Point(202, 481)
        Me.gb_view_results.Name = "gb_view_results"
        Me.gb_view_results.Size = New System.Drawing.Size(103, 45)
        Me.gb_view_results.TabIndex = 21
        Me.gb_view_results.TabStop = False
        Me.gb_view_results.Text = "View the results?"
        Me.ToolTip1.SetToolTip(Me.gb_view_results, "Click Yes to View the Results" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click No to Print the Results")
        '
        'rb_view_results_no
        '
        Me.rb_view_results_no.AutoSize = True
        Me.rb_view_results_no.Location = New System.Drawing.Point(55, 19)
        Me.rb_view_results_no.Name = "rb_view_results_no"
        Me.rb_view_results_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_view_results_no.TabIndex = 1
        Me.rb_view_results_no.Text = "No"
        Me.rb_view_results_no.UseVisualStyleBackColor = True
        '
        'rb_view_results_yes
        '
        Me.rb_view_results_yes.AutoSize = True
        Me.rb_view_results_yes.Checked = True
        Me.rb_view_results_yes.Location = New System.Drawing.Point(6, 19)
        Me.rb_view_results_yes.Name = "rb_view_results_yes"
        Me.rb_view_results_yes.Size = New System.Drawing.Size(43, 17)
        Me.rb_view_results_yes.TabIndex = 0
        Me.rb_view_results_yes.TabStop = True
        Me.rb_view_results_yes.Text = "Yes"
        Me.rb_view_results_yes.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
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
        'gb_continue
        '
        Me.gb_continue.Controls.Add(Me.rb_continue_no)
        Me.gb_continue.Controls.Add(Me.rb_continue_yes)
        Me.gb_continue.Location = New System.Drawing.Point(316, 481)
        Me.gb_continue.Name = "gb_continue"
        Me.gb_continue.Size = New System.Drawing.Size(101, 45)
        Me.gb_continue.TabIndex = 23
        Me.gb_continue.TabStop = False
        Me.gb_continue.Text = "Continue?"
        Me.gb_continue.Visible = False
        '
        'rb_continue_no
        '
        Me.rb_continue_no.AutoSize = True
        Me.rb_continue_no.Location = New System.Drawing.Point(59, 19)
        Me.rb_continue_no.Name = "rb_continue_no"
        Me.rb_continue_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_continue_no.TabIndex = 3
        Me.rb_continue_no.Text = "No"
        Me.rb_continue_no.UseVisualStyleBackColor = True
        '
        'rb_continue_yes
        '
        Me.rb_continue_yes.AutoSize = True
        Me.rb_continue_yes.Location = New System.Drawing.Point(10, 19)
        Me.rb_continue_yes.Name = "rb_continue_yes"
        Me.rb_continue_yes.Size = New System.Drawing.Size(43, 17)
        Me.rb_continue_yes.TabIndex = 2
        Me.rb_continue_yes.Text = "Yes"
        Me.rb_continue_yes.UseVisualStyleBackColor = True
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.gb_continue)
        Me.Controls.Add(Me.gb_view_results)
        Me.Controls.Add(Me.gb_medians)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button_Start)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form3"
        Me.Text = "Univers 121"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gb_medians.ResumeLayout(False)
        Me.gb_medians.PerformLayout()
        Me.gb_view_results.ResumeLayout(False)
        Me.gb_view_results.PerformLayout()
        Me.gb_continue.ResumeLayout(False)
        Me.gb_continue.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents txt_line_01 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_03 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_02 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_12 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_11 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_10 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_09 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_08 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_07 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_06 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_05 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_04 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_24 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_23 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_22 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_21 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_20 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_19 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_18 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_17 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_16 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_15 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_14 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_13 As System.Windows.Forms.TextBox
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gb_medians As System.Windows.Forms.GroupBox
    Friend WithEvents rb_medians_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_medians_yes As System.Windows.Forms.RadioButton
    Friend WithEvents gb_view_results As System.Windows.Forms.GroupBox
    Friend WithEvents rb_view_results_yes As System.Windows.Forms.RadioButton
    Friend WithEvents rb_view_results_no As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents gb_continue As System.Windows.Forms.GroupBox
    Friend WithEvents rb_continue_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_continue_yes As System.Windows.Forms.RadioButton
End Class
