Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is built in InitializeComponent and owns ToolTip1, so disposing it releases
        ' the tooltip. The check covers a form disposed before components was created, or a call
        ' with disposing False.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call disposes the controls on the form, so it must run whether or not
        ' components existed.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button_Index = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt_add_table_description = New System.Windows.Forms.TextBox
        Me.txt_add_table_nr = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button_Add = New System.Windows.Forms.Button
        Me.Button_Print = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Button_Delete = New System.Windows.Forms.Button
        Me.Button_Modify = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button_Export = New System.Windows.Forms.Button
        Me.Button_Import = New System.Windows.Forms.Button
        Me.Button_Rename = New System.Windows.Forms.Button
        Me.Button_Copy = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        'Button_Index
        Me.Button_Index.Location = New System.Drawing.Point(231, 500)
        Me.Button_Index.Name = "Button_Index"
        Me.Button_Index.Size = New System.Drawing.Size(50, 25)
        Me.Button_Index.TabIndex = 5
        Me.Button_Index.Text = "Index"
        Me.Button_Index.UseVisualStyleBackColor = True
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(210, 446)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(118, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Enter Table Description"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(52, 446)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Enter Table Number"
        'txt_add_table_description
        Me.txt_add_table_description.Location = New System.Drawing.Point(210, 466)
        Me.txt_add_table_description.MaxLength = 40
        Me.txt_add_table_description.Name = "txt_add_table_description"
        Me.txt_add_table_description.Size = New System.Drawing.Size(361, 20)
        Me.txt_add_table_description.TabIndex = 12
        'txt_add_table_nr
        Me.txt_add_table_nr.Location = New System.Drawing.Point(52, 466)
        Me.txt_add_table_nr.MaxLength = 3
        Me.txt_add_table_nr.Name = "txt_add_table_nr"
        Me.txt_add_table_nr.Size = New System.Drawing.Size(53, 20)
        Me.txt_add_table_nr.TabIndex = 11
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(454, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 16)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Creation Date"
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(131, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Table Description"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(52, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 16)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Table"
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(180, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 24)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Maintain Value Table"
        'ListBox1
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Items.AddRange(New Object() {"a", "b"})
        Me.ListBox1.Location = New System.Drawing.Point(55, 61)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(523, 356)
        Me.ListBox1.TabIndex = 0
        'Button_Add
        Me.Button_Add.Location = New System.Drawing.Point(72, 500)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(50, 25)
        Me.Button_Add.TabIndex = 2
        Me.Button_Add.Text = "Add"
        Me.Button_Add.UseVisualStyleBackColor = True
        'Button_Print
        Me.Button_Print.Location = New System.Drawing.Point(178, 500)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(50, 25)
        Me.Button_Print.TabIndex = 4
        Me.Button_Print.Text = "Print"
        Me.Button_Print.UseVisualStyleBackColor = True
        'Button_Quit
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 10
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        'Button_Delete
        Me.Button_Delete.Location = New System.Drawing.Point(125, 500)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(50, 25)
        Me.Button_Delete.TabIndex = 3
        Me.Button_Delete.Text = "Delete"
        Me.Button_Delete.UseVisualStyleBackColor = True
        'Button_Modify
        Me.Button_Modify.Location = New System.Drawing.Point(19, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 1
        Me.Button_Modify.Text = "Modify"
        Me.Button_Modify.UseVisualStyleBackColor = True
        'PrintDialog1
        Me.PrintDialog1.UseEXDialog = True
        'PrintPreviewDialog1
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        'Button_Export
        Me.Button_Export.Location = New System.Drawing.Point(390, 500)
        Me.Button_Export.Name = "Button_Export"
        Me.Button_Export.Size = New System.Drawing.Size(50, 25)
        Me.Button_Export.TabIndex = 8
        Me.Button_Export.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.Button_Export, "Left Click to Export a Value Table as a comma delimited text file.")
        Me.Button_Export.UseVisualStyleBackColor = True
        'Button_Import
        Me.Button_Import.Location = New System.Drawing.Point(443, 500)
        Me.Button_Import.Name = "Button_Import"
        Me.Button_Import.Size = New System.Drawing.Size(50, 25)
        Me.Button_Import.TabIndex = 9
        Me.Button_Import.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.Button_Import, "Left Click to Import a Value Table as a comma delimited text file.")
        Me.Button_Import.UseVisualStyleBackColor = True
        'Button_Rename
        Me.Button_Rename.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Rename.Location = New System.Drawing.Point(337, 500)
        Me.Button_Rename.Name = "Button_Rename"
        Me.Button_Rename.Size = New System.Drawing.Size(50, 25)
        Me.Button_Rename.TabIndex = 7
        Me.Button_Rename.Text = "Rename"
        Me.ToolTip1.SetToolTip(Me.Button_Rename, "Rename the Selected Table")
        Me.Button_Rename.UseVisualStyleBackColor = True
        'Button_Copy
        Me.Button_Copy.Location = New System.Drawing.Point(284, 500)
        Me.Button_Copy.Name = "Button_Copy"
        Me.Button_Copy.Size = New System.Drawing.Size(50, 25)
        Me.Button_Copy.TabIndex = 6
        Me.Button_Copy.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.Button_Copy, "Copy the Selected Table")
        Me.Button_Copy.UseVisualStyleBackColor = True
        'ProgressBar1
        Me.ProgressBar1.Location = New System.Drawing.Point(553, 500)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(55, 23)
        Me.ProgressBar1.TabIndex = 79
        Me.ProgressBar1.Visible = False
        'Form1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Rename)
        Me.Controls.Add(Me.Button_Copy)
        Me.Controls.Add(Me.Button_Import)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button_Export)
        Me.Controls.Add(Me.Button_Index)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_add_table_description)
        Me.Controls.Add(Me.txt_add_table_nr)
        Me.Controls.Add(Me.Label4)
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
        Me.Name = "Form1"
        Me.Text = "Univers 202o"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to these controls, and assigning a new
    ''' instance moves those handlers to it.
    ''' </summary>
    Friend WithEvents Button_Index As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Label5 and Label6 sit at y=446, directly above the number and description boxes at y=466.
    ''' Each starts at the same x as the box it prompts for, 52 and 210.
    ''' </summary>
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' The 40-character limit on the description likewise applies only to typing, not to text set
    ''' in code.
    ''' </summary>
    Friend WithEvents txt_add_table_description As System.Windows.Forms.TextBox
    ''' <summary>
    ''' MaxLength 3 limits only what the user types, so a table number keyed in is at most three
    ''' characters. Text assigned in code is not cut to this length.
    ''' </summary>
    Friend WithEvents txt_add_table_nr As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The three column headings share y=42 and fixed x positions 52, 131 and 454, just above
    ''' ListBox1 at y=61. They line up with the list columns only while the entries keep fixed
    ''' widths.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Courier New is fixed-width, so fixed-length fields in each entry line up in columns under
    ''' the headings.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' The ten buttons share y=500 and a size of 50 by 25, placed 53 pixels apart from x=19.
    ''' TabIndex 1 to 10 follows that left-to-right order: Modify, Add, Delete, Print, Index, Copy,
    ''' Rename, Export, Import, Quit.
    ''' </summary>
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    ''' <summary>
    ''' ControlBox is False on the form, so the title bar has no close box and this button is the
    ''' form's on-screen way out.
    ''' </summary>
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    ''' <summary>
    ''' Both print documents are created without a container, so disposing components does not reach
    ''' them. InitializeComponent sets none of their page or printer properties.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' UseEXDialog is set True in InitializeComponent, so the newer-style print dialog is shown.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    ''' <summary>
    ''' Built on components, so it is released in Dispose; only Export, Import, Rename and Copy are
    ''' given tips.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button_Export As System.Windows.Forms.Button
    ''' <summary>
    ''' No filter, title or default file name is set in InitializeComponent, so the dialog opens
    ''' with its defaults.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Starts hidden at the right end of the button row, at x=553. It keeps the default range of 0
    ''' to 100, since InitializeComponent sets no Minimum or Maximum.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button_Import As System.Windows.Forms.Button
    Friend WithEvents Button_Rename As System.Windows.Forms.Button
    Friend WithEvents Button_Copy As System.Windows.Forms.Button

    Public lsn As Integer
    ''' <summary>
    ''' Like copy_in_progress and rename_in_progress, this flag starts False when the form is
    ''' created.
    ''' </summary>
    Private add_in_progress As Boolean
    Private add_table_nr As Integer
    Private sr As StreamReader
    Public univers_index_file_id As String
    Public univers_index_pathfile As String
    ''' <summary>
    ''' Byte fields such as this one, the lock and the two date bytes hold only 0 to 255, and
    ''' assigning a larger value throws an OverflowException.
    ''' </summary>
    Public univers_index_index_lock As Byte
    Public univers_index_in_use_flag As Boolean
    Public ul As Integer
    Public return_ul As Integer
    ''' <summary>
    ''' As a Short this cannot exceed 32767.
    ''' </summary>
    Public univers_index_max_tables As Short
    Public univers_index_first_buffer As String
    Public univers_index_lock As Byte
    Public univers_index_nr As String
    Public univers_index_date1 As Byte
    Public univers_index_date2 As Byte
    Public univers_index_date_yr As Integer
    Public univers_index_date_mo As Integer
    Public univers_index_date_da As Integer
    Public univers_index_user_name As String
    '                UNIVERS HEADER DECLARATIONS -- END
    Public MyPath As String
    Public data_path As String
    Public exe_path As String
    Public selfil_pathfile As String
    ''' <summary>
    ''' With Option Strict Off, members used on Object fields are bound at run time, so a wrong
    ''' member name fails only when that line runs.
    ''' </summary>
    Public filechar As Object
    Public fileid As String
    'File parameters and names
    Public u011_pathfile As String
    Public u011_file_id As String
    Private bypass_buffer As String
    ''' <summary>
    ''' Font is disposable, and this field is not set in InitializeComponent, so it stays Nothing
    ''' until assigned.
    ''' </summary>
    Private printFont As System.Drawing.Font
    'allows printing from all cards without multiple defines
    '             u010 is index used to allow access.
    Private print_ud_file_id_2 As String
    Private print_ud_pathfile_2 As String
    Private print_srt_file_id_2 As String
    Private print_srt_pathfile_2 As String
    Private doing_multi_pages_2 As Boolean
    Private brk_line_count As Integer
    Private return_value As String
    Private pressed_enter_in_nr_box As Boolean
    Private pressed_enter_in_description_box As Boolean
    Private doing_preview As Boolean
    Private doing_excel_files As Boolean
    Private print_page_count As Integer
    Private line As String
    Private set_landscape As Boolean
    Private univers_user_name As String
    Private which_to_print As String
    Private element_space As Integer
    Private RowFmt As String
    Private ColFmt As String
    Private ElmFmt As String
    Private EdFmt As String
    Private ColNbr As String
    Private Table_Nbr As Integer
    Private RowNbr As String
    Private Dash As String
    Private UMargin As Integer
    Private NbrCols As Integer
    Private NbrRows As Integer
    Private CBase As Integer
    Private RBase As Integer
    Private Pg As Integer
    Private UIn As String
    Private ColLimit As Integer
    Private RowLimit As Integer
    Private LstElm As Integer
    Private Lin As Integer
    Private row As Integer
    Private col As Integer
    Private ele As Integer
    Private ITyp As Integer
    Private IVal As String
    Private Valu As String
    ''' <summary>
    ''' Declared as Object like filechar, so calls on it are also late bound.
    ''' </summary>
    Private TblBuf As Object
    Public dialog_export_pathfile As String
    Public dialog_import_pathfile As String
    Private copy_in_progress As Boolean
    Private rename_in_progress As Boolean
End Class
