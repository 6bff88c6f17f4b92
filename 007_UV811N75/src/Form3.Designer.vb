Partial Class Form3
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Button_Start = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Button_Browse = New System.Windows.Forms.Button
        Me.Button_Save = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lbl_enter_unlock_pathfile = New System.Windows.Forms.Label
        Me.lbl_source_rcd_lgth = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.lb_sample_data = New System.Windows.Forms.ListBox
        Me.lb_text_qualifier = New System.Windows.Forms.ListBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.gb_import_data_selection = New System.Windows.Forms.GroupBox
        Me.gb_delimiters = New System.Windows.Forms.GroupBox
        Me.gb_record_processing = New System.Windows.Forms.GroupBox
        Me.gb_display_errors = New System.Windows.Forms.GroupBox
        Me.rb_tab = New System.Windows.Forms.RadioButton
        Me.rb_semicolon = New System.Windows.Forms.RadioButton
        Me.rb_comma = New System.Windows.Forms.RadioButton
        Me.rb_space = New System.Windows.Forms.RadioButton
        Me.rb_other = New System.Windows.Forms.RadioButton
        Me.rb_delimiters_none = New System.Windows.Forms.RadioButton
        Me.rb_updating = New System.Windows.Forms.RadioButton
        Me.rb_creating = New System.Windows.Forms.RadioButton
        Me.rb_display_errors_yes = New System.Windows.Forms.RadioButton
        Me.rb_display_errors_no = New System.Windows.Forms.RadioButton
        Me.num_other = New System.Windows.Forms.NumericUpDown
        Me.num_source_rcd_lgth = New System.Windows.Forms.NumericUpDown
        Me.cb_cr_lf_present = New System.Windows.Forms.CheckBox
        Me.cb_ebcdic_conversion = New System.Windows.Forms.CheckBox
        Me.txt_import_pathfile = New System.Windows.Forms.TextBox
        CType(Me.num_other, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_source_rcd_lgth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(260, 6)
        Me.Label1.Text = "Data Import"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 34)
        Me.Label3.Text = "Start Size Format Card Item Low/High/Default"
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.ListBox1.Location = New System.Drawing.Point(12, 52)
        Me.ListBox1.Size = New System.Drawing.Size(700, 134)
        Me.lbl_enter_unlock_pathfile.AutoSize = True
        Me.lbl_enter_unlock_pathfile.Location = New System.Drawing.Point(8, 20)
        Me.lbl_enter_unlock_pathfile.Text = "Import file"
        Me.txt_import_pathfile.Location = New System.Drawing.Point(80, 17)
        Me.txt_import_pathfile.Size = New System.Drawing.Size(520, 20)
        Me.Button_Browse.Location = New System.Drawing.Point(610, 15)
        Me.Button_Browse.Size = New System.Drawing.Size(70, 23)
        Me.Button_Browse.Text = "Browse"
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 44)
        Me.Label9.Text = "Sample data"
        Me.lb_sample_data.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.lb_sample_data.Location = New System.Drawing.Point(8, 60)
        Me.lb_sample_data.Size = New System.Drawing.Size(680, 95)
        Me.lb_sample_data.HorizontalScrollbar = True
        Me.gb_import_data_selection.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_enter_unlock_pathfile, Me.txt_import_pathfile, Me.Button_Browse, Me.Label9, Me.lb_sample_data})
        Me.gb_import_data_selection.Location = New System.Drawing.Point(12, 192)
        Me.gb_import_data_selection.Size = New System.Drawing.Size(700, 165)
        Me.gb_import_data_selection.Text = "Import Data Selection"
        Me.rb_tab.Location = New System.Drawing.Point(8, 16) : Me.rb_tab.Size = New System.Drawing.Size(80, 18) : Me.rb_tab.Text = "Tab"
        Me.rb_semicolon.Location = New System.Drawing.Point(8, 34) : Me.rb_semicolon.Size = New System.Drawing.Size(80, 18) : Me.rb_semicolon.Text = "Semicolon"
        Me.rb_comma.Location = New System.Drawing.Point(8, 52) : Me.rb_comma.Size = New System.Drawing.Size(80, 18) : Me.rb_comma.Text = "Comma"
        Me.rb_space.Location = New System.Drawing.Point(8, 70) : Me.rb_space.Size = New System.Drawing.Size(80, 18) : Me.rb_space.Text = "Space"
        Me.rb_other.Location = New System.Drawing.Point(8, 88) : Me.rb_other.Size = New System.Drawing.Size(60, 18) : Me.rb_other.Text = "Other"
        Me.num_other.Location = New System.Drawing.Point(70, 87) : Me.num_other.Size = New System.Drawing.Size(50, 20) : Me.num_other.Maximum = 255
        Me.rb_delimiters_none.Location = New System.Drawing.Point(8, 106) : Me.rb_delimiters_none.Size = New System.Drawing.Size(80, 18) : Me.rb_delimiters_none.Text = "None"
        Me.gb_delimiters.Controls.AddRange(New System.Windows.Forms.Control() {Me.rb_tab, Me.rb_semicolon, Me.rb_comma, Me.rb_space, Me.rb_other, Me.num_other, Me.rb_delimiters_none})
        Me.gb_delimiters.Location = New System.Drawing.Point(12, 362)
        Me.gb_delimiters.Size = New System.Drawing.Size(130, 130)
        Me.gb_delimiters.Text = "Delimiters"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(150, 366)
        Me.Label2.Text = "Text Qualifier"
        Me.lb_text_qualifier.Items.AddRange(New Object() {"{none}", "'", """"})
        Me.lb_text_qualifier.Location = New System.Drawing.Point(150, 382)
        Me.lb_text_qualifier.Size = New System.Drawing.Size(80, 43)
        Me.cb_cr_lf_present.Location = New System.Drawing.Point(150, 432) : Me.cb_cr_lf_present.Size = New System.Drawing.Size(110, 18) : Me.cb_cr_lf_present.Text = "Cr/Lf present"
        Me.cb_ebcdic_conversion.Location = New System.Drawing.Point(150, 452) : Me.cb_ebcdic_conversion.Size = New System.Drawing.Size(130, 18) : Me.cb_ebcdic_conversion.Text = "EBCDIC conversion"
        Me.lbl_source_rcd_lgth.AutoSize = True
        Me.lbl_source_rcd_lgth.Location = New System.Drawing.Point(150, 474)
        Me.lbl_source_rcd_lgth.Text = "Record length"
        Me.lbl_source_rcd_lgth.Visible = False
        Me.num_source_rcd_lgth.Location = New System.Drawing.Point(240, 472) : Me.num_source_rcd_lgth.Size = New System.Drawing.Size(60, 20)
        Me.num_source_rcd_lgth.Minimum = 1 : Me.num_source_rcd_lgth.Maximum = 32767 : Me.num_source_rcd_lgth.Visible = False
        Me.rb_updating.Location = New System.Drawing.Point(8, 18) : Me.rb_updating.Size = New System.Drawing.Size(110, 18) : Me.rb_updating.Text = "Update records"
        Me.rb_creating.Location = New System.Drawing.Point(8, 38) : Me.rb_creating.Size = New System.Drawing.Size(110, 18) : Me.rb_creating.Text = "Create records"
        Me.gb_record_processing.Controls.AddRange(New System.Windows.Forms.Control() {Me.rb_updating, Me.rb_creating})
        Me.gb_record_processing.Location = New System.Drawing.Point(310, 362)
        Me.gb_record_processing.Size = New System.Drawing.Size(130, 64)
        Me.gb_record_processing.Text = "Records"
        Me.rb_display_errors_yes.Location = New System.Drawing.Point(8, 18) : Me.rb_display_errors_yes.Size = New System.Drawing.Size(50, 18) : Me.rb_display_errors_yes.Text = "Yes"
        Me.rb_display_errors_no.Location = New System.Drawing.Point(60, 18) : Me.rb_display_errors_no.Size = New System.Drawing.Size(50, 18) : Me.rb_display_errors_no.Text = "No"
        Me.rb_display_errors_no.Checked = True
        Me.gb_display_errors.Controls.AddRange(New System.Windows.Forms.Control() {Me.rb_display_errors_yes, Me.rb_display_errors_no})
        Me.gb_display_errors.Location = New System.Drawing.Point(310, 430)
        Me.gb_display_errors.Size = New System.Drawing.Size(130, 44)
        Me.gb_display_errors.Text = "Display Errors"
        Me.Label4.AutoSize = True : Me.Label4.Location = New System.Drawing.Point(460, 366) : Me.Label4.Text = "Records read"
        Me.Label5.AutoSize = True : Me.Label5.Location = New System.Drawing.Point(560, 366)
        Me.Label6.AutoSize = True : Me.Label6.Location = New System.Drawing.Point(460, 386) : Me.Label6.Text = "Errors"
        Me.Label7.AutoSize = True : Me.Label7.Location = New System.Drawing.Point(560, 386)
        Me.Label8.AutoSize = True : Me.Label8.Location = New System.Drawing.Point(460, 406)
        Me.ProgressBar1.Location = New System.Drawing.Point(460, 430)
        Me.ProgressBar1.Size = New System.Drawing.Size(250, 20)
        Me.ProgressBar1.Visible = False
        Me.Button_Start.Location = New System.Drawing.Point(460, 500) : Me.Button_Start.Size = New System.Drawing.Size(60, 25) : Me.Button_Start.Text = "Start"
        Me.Button_Save.Location = New System.Drawing.Point(550, 500) : Me.Button_Save.Size = New System.Drawing.Size(60, 25) : Me.Button_Save.Text = "Save"
        Me.Button_Quit.Location = New System.Drawing.Point(640, 500) : Me.Button_Quit.Size = New System.Drawing.Size(60, 25) : Me.Button_Quit.Text = "Quit"
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.ClientSize = New System.Drawing.Size(724, 536)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label3, Me.ListBox1, Me.gb_import_data_selection, Me.gb_delimiters, Me.Label2, Me.lb_text_qualifier, Me.cb_cr_lf_present, Me.cb_ebcdic_conversion, Me.lbl_source_rcd_lgth, Me.num_source_rcd_lgth, Me.gb_record_processing, Me.gb_display_errors, Me.Label4, Me.Label5, Me.Label6, Me.Label7, Me.Label8, Me.ProgressBar1, Me.Button_Start, Me.Button_Save, Me.Button_Quit})
        Me.Name = "Form3"
        Me.Text = "Univers 811"
        CType(Me.num_other, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_source_rcd_lgth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
