<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button_Add = New System.Windows.Forms.Button
        Me.Button_Print = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Button_Delete = New System.Windows.Forms.Button
        Me.Button_Modify = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt_add_table_description = New System.Windows.Forms.TextBox
        Me.txt_add_table_nr = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button_Copy = New System.Windows.Forms.Button
        Me.Button_Run = New System.Windows.Forms.Button
        Me.Button_Select = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button_Rename = New System.Windows.Forms.Button
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.SuspendLayout()
        '
        'Button_Add
        '
        Me.Button_Add.Location = New System.Drawing.Point(104, 500)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(50, 25)
        Me.Button_Add.TabIndex = 4
        Me.Button_Add.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.Button_Add, "Create a New Table")
        Me.Button_Add.UseVisualStyleBackColor = True
        '
        'Button_Print
        '
        Me.Button_Print.Location = New System.Drawing.Point(216, 500)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(50, 25)
        Me.Button_Print.TabIndex = 6
        Me.Button_Print.Text = "Print"
        Me.ToolTip1.SetToolTip(Me.Button_Print, "Print the Selected Table or " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If no selection Pri" & _
                "nt a Table listing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Can Right Click to unselect an Item")
        Me.Button_Print.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 10
        Me.Button_Quit.Text = "Quit"
        Me.ToolTip1.SetToolTip(Me.Button_Quit, "Return to Previous Menu")
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Button_Delete
        '
        Me.Button_Delete.Location = New System.Drawing.Point(160, 500)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(50, 25)
        Me.Button_Delete.TabIndex = 5
        Me.Button_Delete.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.Button_Delete, "Delete the Selected Table")
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'Button_Modify
        '
        Me.Button_Modify.Location = New System.Drawing.Point(48, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 3
        Me.Button_Modify.Text = "Modify"
        Me.ToolTip1.SetToolTip(Me.Button_Modify, "Make changes to the Selected Table")
        Me.Button_Modify.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(210, 446)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(118, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Enter Table Description"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(52, 446)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Enter Table Number"
        '
        'txt_add_table_description
        '
        Me.txt_add_table_description.Location = New System.Drawing.Point(210, 466)
        Me.txt_add_table_description.MaxLength = 30
        Me.txt_add_table_description.Name = "txt_add_table_description"
        Me.txt_add_table_description.Size = New System.Drawing.Size(361, 20)
        Me.txt_add_table_description.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txt_add_table_description, "Enter File Description (40 characters maximum)")
        '
        'txt_add_table_nr
        '
        Me.txt_add_table_nr.Location = New System.Drawing.Point(52, 466)
        Me.txt_add_table_nr.MaxLength = 3
        Me.txt_add_table_nr.Name = "txt_add_table_nr"
        Me.txt_add_table_nr.Size = New System.Drawing.Size(53, 20)
        Me.txt_add_table_nr.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txt_add_table_nr, "Enter a Table Number between 1 and 999(inclusive)")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(131, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Table Description"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(52, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Table"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(253, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 24)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Cross Tabs"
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
        'Button_Copy
        '
        Me.Button_Copy.Location = New System.Drawing.Point(272, 500)
        Me.Button_Copy.Name = "Button_Copy"
        Me.Button_Copy.Size = New System.Drawing.Size(50, 25)
        Me.Button_Copy.TabIndex = 7
        Me.Button_Copy.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.Button_Copy, "Copy the Selected Table")
        Me.Button_Copy.UseVisualStyleBackColor = True
        '
        'Button_Run
        '
        Me.Button_Run.Location = New System.Drawing.Point(384, 500)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(50, 25)
        Me.Button_Run.TabIndex = 8
        Me.Button_Run.Text = "Run"
        Me.ToolTip1.SetToolTip(Me.Button_Run, "Produce the Cross Tab Report")
        Me.Button_Run.UseVisualStyleBackColor = True
        '
        'Button_Select
        '
        Me.Button_Select.Location = New System.Drawing.Point(440, 500)
        Me.Button_Select.Name = "Button_Select"
        Me.Button_Select.Size = New System.Drawing.Size(50, 25)
        Me.Button_Select.TabIndex = 9
        Me.Button_Select.Text = "Select"
        Me.ToolTip1.SetToolTip(Me.Button_Select, "Select a New Selfil Table")
        Me.Button_Select.UseVisualStyleBackColor = True
        '
        'Button_Rename
        '
        Me.Button_Rename.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Rename.Location = New System.Drawing.Point(328, 501)
        Me.Button_Rename.Name = "Button_Rename"
        Me.Button_Rename.Size = New System.Drawing.Size(50, 25)
        Me.Button_Rename.TabIndex = 20
        Me.Button_Rename.Text = "Rename"
        Me.ToolTip1.SetToolTip(Me.Button_Rename, "Rename the Selected Table")
        Me.Button_Rename.UseVisualStyleBackColor = True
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
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Rename)
        Me.Controls.Add(Me.Button_Select)
        Me.Controls.Add(Me.Button_Run)
        Me.Controls.Add(Me.Button_Copy)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_add_table_description)
        Me.Controls.Add(Me.txt_add_table_nr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Button_Add)
        Me.Controls.Add(Me.Button_Print)
        Me.Controls.Add(Me.Button_Quit)
        Me.Controls.Add(Me.Button_Delete)
        Me.Controls.Add(Me.Button_Modify)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Univers 401"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_add_table_description As System.Windows.Forms.TextBox
    Friend WithEvents txt_add_table_nr As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button_Copy As System.Windows.Forms.Button
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Button_Select As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button_Rename As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    Public lsn As Integer
    Private add_in_progress As Boolean
    Private add_table_nr As Integer
    Private sr As System.IO.StreamReader
    Public nr_file_id As String
    Public nr_pathfile As String
    Public univers_file_id As String
    Public univers_index_pathfile As String
    Public univers_index_lock As Byte
    Public univers_index_in_use_flag As Boolean
    Public ul As Integer
    Public return_ul As Integer
    Public univers_index_max_tables As Short
    Public univers_index_first_buffer As String
    Public univers_lock As Byte
    Public univers_nr As String
    Public univers_index_date1 As Byte
    Public univers_index_date2 As Byte
    Public univers_index_date_yr As Integer
    Public univers_index_date_mo As Integer
    Public univers_index_date_da As Integer
    Public univers_user_name As String
    Public nc_file_id As String
    Public nc_pathfile As String
    Public na_file_id As String
    Public na_pathfile As String
    Public nf_file_id As String
    Public nf_pathfile As String
    Public nv_file_id As String
    Public nv_pathfile As String
    Public nl_file_id As String
    Public nl_pathfile As String
    Public selfil_in_use_flag As Boolean
    Public selfil_first_buffer As String
    Public selfil_index_lock As Byte
    Public selfil_max_tables As Short
    Public selfil_lock As Byte
    Public selfil_nr As String
    Public MyPath As String
    Public selfil_file_id As String
    Public data_path As String
    Public exe_path As String
    Public selfil_pathfile As String
    Public filechar As Object
    Public fileid As String
    Public u011_pathfile As String
    Public u011_file_id As String
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_univers_index_report As Short
    Public sl As Integer
    Private bypass_buffer As String
    Private printFont As System.Drawing.Font
    Private print_srd_file_id_2 As String
    Private print_srd_pathfile_2 As String
    Private print_srt_file_id_2 As String
    Private print_srt_pathfile_2 As String
    Private doing_multi_pages_2 As Boolean
    Private brk_line_count As Integer
    Public return_value As String
    Private pressed_enter_in_nr_box As Boolean
    Private pressed_enter_in_description_box As Boolean
    Public doing_preview As Boolean
    Public which_to_print As String
    Public what_page_am_i_on As Integer
    Public do_i_print_this_page As Boolean
    Public set_landscape As Boolean
    Public print_page_count As Integer
    Public line As String
    Public finished_detail As Boolean
    Public finished_calculations As Boolean
    Private copy_in_progress As Boolean
    Private rename_in_progress As Boolean

End Class
