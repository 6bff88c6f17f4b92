Imports System
Imports System.IO
Imports System.Math
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' lsn is Public, so code outside this form can read or change it; like every Integer field
    ''' here, it holds 0 until code assigns it.
    ''' </summary>
    Public lsn As Integer

    ''' <summary>
    ''' Fields declared with Dim inside a class are Private, so only Form1's own code sees
    ''' add_in_progress and its neighbours; Boolean fields start False.
    ''' </summary>
    Dim add_in_progress As Boolean
    Dim add_table_nr As Integer
    ''' <summary>
    ''' sr is held at form level, so a reader opened into it stays open between calls until code
    ''' closes it; Dispose releases only components and the base form, not this reader.
    ''' </summary>
    Dim sr As StreamReader

    Public nr_file_id As String
    Public nr_pathfile As String

    Public univers_index_file_id As String
    Public univers_index_pathfile As String
    ''' <summary>
    ''' Byte fields such as univers_index_index_lock take only 0 to 255; assigning a larger or
    ''' negative value raises an OverflowException.
    ''' </summary>
    Public univers_index_index_lock As Byte
    Public univers_index_in_use_flag As Boolean
    Public ul As Integer
    Public return_ul As Integer
    ''' <summary>
    ''' As a Short, univers_index_max_tables can hold at most 32767.
    ''' </summary>
    Public univers_index_max_tables As Short

    Public univers_index_first_buffer As String
    Public univers_index_lock As Byte

    Public univers_index_nr As String
    ''' <summary>
    ''' A single As clause after a list of names gives every name in that list the same type, so
    ''' both date1 and date2 are Byte.
    ''' </summary>
    Public univers_index_date1, univers_index_date2 As Byte
    Public univers_index_date_yr, univers_index_date_mo, univers_index_date_da As Integer
    Public univers_index_user_name As String


    ''' <summary>
    ''' One As String covers both names on each of these lines, so nc_file_id and nc_pathfile are
    ''' both String.
    ''' </summary>
    Public nc_file_id, nc_pathfile As String
    Public na_file_id, na_pathfile As String
    Public nf_file_id, nf_pathfile As String
    Public MyPath As String
    Public data_path, exe_path, bypass_buffer As String
    ''' <summary>
    ''' filechar is typed Object, so member calls on it are late bound and their type errors show up
    ''' only when the line runs.
    ''' </summary>
    Public filechar As Object
    Public fileid As String
    ''' <summary>
    ''' printFont is Nothing until code assigns a Font, and Dispose does not release it.
    ''' </summary>
    Private printFont As Font

    Dim print_ud_file_id_2, print_ud_pathfile_2 As String
    Dim print_srt_file_id_2, print_srt_pathfile_2 As String
    Dim doing_multi_pages_2 As Boolean
    Dim brk_line_count As Integer
    Dim return_value As String
    Dim pressed_enter_in_nr_box As Boolean
    Dim pressed_enter_in_description_box As Boolean
    Dim doing_preview As Boolean
    ''' <summary>
    ''' print_page_count starts at 0 and keeps its value between print runs unless code resets it.
    ''' </summary>
    Dim print_page_count As Integer
    Dim line As String
    Dim set_landscape As Boolean

    Dim univers_user_name As String
    Dim which_to_print As String
    Dim copy_in_progress As Boolean
    Dim rename_in_progress As Boolean

    ''' <summary>
    ''' The u011 fields are Public, so other forms can set these values before this form reads them,
    ''' or read them afterwards.
    ''' </summary>
    Public u011_pathfile As String
    Public u011_file_id As String
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_sales_ratio_report As Short

    Public selfil_pathfile As String
    Public selfil_in_use_flag As Boolean
    Public sl As Integer
    Public selfil_first_buffer As String
    Public selfil_index_lock As Byte
    Public selfil_max_tables As Short
    Public selfil_lock As Byte
    ''' <summary>
    ''' selfil_nr and selfil_name are both String through the shared As clause.
    ''' </summary>
    Public selfil_nr, selfil_name As String
    Public selfil_date1, selfil_date2 As Byte
    Public selfil_date_yr, selfil_date_mo, selfil_date_da As Integer
    Public selfil_access_key As Short
    Public disp_selfil_access_key As String
    Public selfil_low_value As String
    Public disp_selfil_low_value As String
    Public selfil_high_value As String
    Public disp_selfil_high_value As String
    Public disp_selfil_card_type As String
    Public disp_selfil_set_nr As String
    Public disp_selfil_card_nr As String
    Public selfil_nr_of_finds As Short
    Public selfil_read_write_flag As Byte
    Public disp_selfil_read_write_flag As String
    Public selfil_table_dept_security As Byte
    Public selfil_table_read_write_security As Byte

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is created only in InitializeComponent, so it is Nothing if that never ran;
        ' the check avoids a NullReferenceException. Managed parts are released only when
        ' disposing is True, because on the finalizer path they may already be gone.
        If disposing AndAlso components IsNot Nothing Then
            ' ToolTip1 was created with Me.components as its container, so this call disposes it
            ' as well.
            components.Dispose()
        End If
        ' The base Form releases the window handle and child controls, so this must run whether
        ' disposing is True or False.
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
        Me.Button_Run = New System.Windows.Forms.Button
        Me.Button_Copy = New System.Windows.Forms.Button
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
        Me.Button_Rename = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button_Run
        '
        Me.Button_Run.Location = New System.Drawing.Point(435, 500)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(50, 25)
        Me.Button_Run.TabIndex = 9
        Me.Button_Run.Text = "Run"
        Me.Button_Run.UseVisualStyleBackColor = True
        '
        'Button_Copy
        '
        Me.Button_Copy.Location = New System.Drawing.Point(313, 500)
        Me.Button_Copy.Name = "Button_Copy"
        Me.Button_Copy.Size = New System.Drawing.Size(50, 25)
        Me.Button_Copy.TabIndex = 7
        Me.Button_Copy.Text = "Copy"
        Me.Button_Copy.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(210, 446)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(118, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Enter Table Description"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(52, 446)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Enter Table Number"
        '
        'txt_add_table_description
        '
        Me.txt_add_table_description.Location = New System.Drawing.Point(210, 466)
        Me.txt_add_table_description.MaxLength = 40
        Me.txt_add_table_description.Name = "txt_add_table_description"
        Me.txt_add_table_description.Size = New System.Drawing.Size(361, 20)
        Me.txt_add_table_description.TabIndex = 2
        '
        'txt_add_table_nr
        '
        Me.txt_add_table_nr.Location = New System.Drawing.Point(52, 466)
        Me.txt_add_table_nr.MaxLength = 3
        Me.txt_add_table_nr.Name = "txt_add_table_nr"
        Me.txt_add_table_nr.Size = New System.Drawing.Size(53, 20)
        Me.txt_add_table_nr.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(454, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 16)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Creation Date"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(131, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Table Description"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(52, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 16)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Table"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(249, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 24)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Data Import"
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
        'Button_Add
        '
        Me.Button_Add.Location = New System.Drawing.Point(130, 500)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(50, 25)
        Me.Button_Add.TabIndex = 4
        Me.Button_Add.Text = "Add"
        Me.Button_Add.UseVisualStyleBackColor = True
        '
        'Button_Print
        '
        Me.Button_Print.Location = New System.Drawing.Point(252, 500)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(50, 25)
        Me.Button_Print.TabIndex = 6
        Me.Button_Print.Text = "Print"
        Me.Button_Print.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 11
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Button_Delete
        '
        Me.Button_Delete.Location = New System.Drawing.Point(191, 500)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(50, 25)
        Me.Button_Delete.TabIndex = 5
        Me.Button_Delete.Text = "Delete"
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'Button_Modify
        '
        Me.Button_Modify.Location = New System.Drawing.Point(69, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 3
        Me.Button_Modify.Text = "Modify"
        Me.Button_Modify.UseVisualStyleBackColor = True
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
        'Button_Rename
        '
        Me.Button_Rename.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Rename.Location = New System.Drawing.Point(374, 500)
        Me.Button_Rename.Name = "Button_Rename"
        Me.Button_Rename.Size = New System.Drawing.Size(50, 25)
        Me.Button_Rename.TabIndex = 8
        Me.Button_Rename.Text = "Rename"
        Me.Button_Rename.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Rename)
        Me.Controls.Add(Me.Button_Run)
        Me.Controls.Add(Me.Button_Copy)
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
        Me.Text = "Univers 811"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Controls are declared WithEvents so that handlers can attach to them through Handles
    ''' clauses; removing WithEvents breaks those handlers at compile time.
    ''' </summary>
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Button_Copy As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' MaxLength 40 limits typed descriptions to 40 characters; text assigned from code is not
    ''' truncated.
    ''' </summary>
    Friend WithEvents txt_add_table_description As System.Windows.Forms.TextBox
    ''' <summary>
    ''' MaxLength 3 limits only what the user types; text set from code is not cut to three
    ''' characters.
    ''' </summary>
    Friend WithEvents txt_add_table_nr As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Labels 2 to 4 sit at y 42, just above ListBox1 at y 61, as headings for its columns.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The list uses the monospaced Courier New font, so padded number, description and date
    ''' columns line up only while every character has the same width.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Tab order follows the left-to-right button row: Modify 3 at x 69, Add 4 at x 130, Delete 5,
    ''' Print 6, Copy 7, Rename 8, Run 9, then Quit 11 at x 496.
    ''' </summary>
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    ''' <summary>
    ''' ControlBox is False, so the title bar has no close box and this button is the visible way to
    ''' close the form.
    ''' </summary>
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    ''' <summary>
    ''' Each PrintDocument raises its own PrintPage event, so a handler bound to one does not run
    ''' when the other prints.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' UseEXDialog True makes PrintDialog1 show the newer Windows-style print dialog instead of the
    ''' older one.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' The preview dialog starts hidden (Visible False) and appears only when shown from code.
    ''' </summary>
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    ''' <summary>
    ''' InitializeComponent assigns ToolTip1 no tips to any control, so it shows nothing until code
    ''' sets some.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button_Rename As System.Windows.Forms.Button

End Class
