Imports Univers
Imports System.Drawing.Printing
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public lsn As Integer
    Private add_in_progress As Boolean
    Private add_table_nr As Integer
    ''' <summary>
    ''' Because it is declared with Dim at class level, this reader is Private to the form. The
    ''' Dispose override below does not close it, so whichever code opens a reader here has to close
    ''' it.
    ''' </summary>
    Dim sr As StreamReader


    '------------------------------------- FILE INFORMATION ----------------------------------------
    Public print_nf_card As Integer
    Public print_nf_item As Integer
    '
    Public nr_file_id As String
    Public nr_pathfile As String
    ''' <summary>
    ''' Short holds -32768 to 32767, so a format count above 32767 overflows when it is assigned.
    ''' </summary>
    Public nr_max_formats As Short
    '
    Public nv_file_id As String
    Public nv_pathfile As String
    '
    Public nl_file_id As String
    Public nl_pathfile As String
    Public print_nl_segment As Integer
    Public print_nl_level As Integer
    '
    Public MyPath As String
    Public selfil_file_id As String
    Public data_path As String
    Public exe_path As String
    Public selfil_pathfile As String
    ''' <summary>
    ''' As Object makes every member access on this field late-bound, so it is resolved only at run
    ''' time.
    ''' </summary>
    Public filechar As Object
    '
    Public fileid As String
    Private return_value As String   ' A string value to receive output information.
    '
    Public nc_file_id As String
    Public nc_pathfile As String
    '
    Public nc_security_string As String
    ''' <summary>
    ''' A Byte holds only 0 to 255. Assigning 256 overflows unless overflow checks are turned off.
    ''' </summary>
    Public nc_total_card_types_created As Byte
    Public nc_reserved As String
    Public nc_index As Integer
    '
    Public na_file_id As String
    Public na_pathfile As String
    '
    Public nf_file_id As String
    Public nf_pathfile As String
    '
    Public u011_pathfile As String
    Public u011_file_id As String
    Private bypass_buffer As String
    '

    Private printFont As Font
    ''' <summary>
    ''' Fields, unlike locals, keep their values between separate event calls on the form. Any page
    ''' count or flags kept here carry over until they are reset.
    ''' </summary>
    Private print_page_count As Integer
    Private line As String
    Private set_landscape As Boolean
    Private doing_preview As Boolean
    Private univers_user_name As String
    '------------------------------------------------------------------------------------
    Private which_to_print As String
    ''' <summary>
    ''' The print buttons sit inside GB_Print_Selection, which starts hidden, so they cannot be
    ''' clicked until that group box is shown.
    ''' </summary>
    Friend WithEvents Button_Print_Categoricals As System.Windows.Forms.Button
    Friend WithEvents Button_Print_Summary As System.Windows.Forms.Button
    Friend WithEvents Button_Print_Detail As System.Windows.Forms.Button
    Friend WithEvents Button_Print_Exit As System.Windows.Forms.Button
    ''' <summary>
    ''' Button_Cats is added to the form's own Controls, not to GB_Print_Selection. It is therefore
    ''' visible from the start, unlike the print buttons above.
    ''' </summary>
    Friend WithEvents Button_Cats As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only ToolTip1 is created with this container, so it is the only component released here.
        ' Controls added to Me.Controls are released by the base form.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not disposing is true, so the base form always finishes its own cleanup.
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
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button_Format = New System.Windows.Forms.Button
        Me.Button_Print = New System.Windows.Forms.Button
        Me.Button_Modify = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GB_Print_Selection = New System.Windows.Forms.GroupBox
        Me.Button_Print_Exit = New System.Windows.Forms.Button
        Me.Button_Print_Formats = New System.Windows.Forms.Button
        Me.Button_Print_Categoricals = New System.Windows.Forms.Button
        Me.Button_Print_Summary = New System.Windows.Forms.Button
        Me.Button_Print_Detail = New System.Windows.Forms.Button
        Me.Button_Cats = New System.Windows.Forms.Button
        Me.GB_Print_Selection.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 4
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(215, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(195, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Factor Maintenance"
        '
        'Button_Format
        '
        Me.Button_Format.Location = New System.Drawing.Point(288, 500)
        Me.Button_Format.Name = "Button_Format"
        Me.Button_Format.Size = New System.Drawing.Size(50, 25)
        Me.Button_Format.TabIndex = 3
        Me.Button_Format.Text = "Format"
        Me.Button_Format.UseVisualStyleBackColor = True
        '
        'Button_Print
        '
        Me.Button_Print.Location = New System.Drawing.Point(184, 500)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(50, 25)
        Me.Button_Print.TabIndex = 2
        Me.Button_Print.Text = "Print"
        Me.Button_Print.UseVisualStyleBackColor = True
        '
        'Button_Modify
        '
        Me.Button_Modify.Location = New System.Drawing.Point(80, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 1
        Me.Button_Modify.Text = "Modify"
        Me.Button_Modify.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(52, 56)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(523, 356)
        Me.ListBox1.TabIndex = 0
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
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(374, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Updated"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(298, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Unused"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(225, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Length"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(107, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Name"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(161, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Factors"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(58, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Card"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(489, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Created"
        '
        'GB_Print_Selection
        '
        Me.GB_Print_Selection.Controls.Add(Me.Button_Print_Exit)
        Me.GB_Print_Selection.Controls.Add(Me.Button_Print_Formats)
        Me.GB_Print_Selection.Controls.Add(Me.Button_Print_Categoricals)
        Me.GB_Print_Selection.Controls.Add(Me.Button_Print_Summary)
        Me.GB_Print_Selection.Controls.Add(Me.Button_Print_Detail)
        Me.GB_Print_Selection.Location = New System.Drawing.Point(52, 432)
        Me.GB_Print_Selection.Name = "GB_Print_Selection"
        Me.GB_Print_Selection.Size = New System.Drawing.Size(523, 50)
        Me.GB_Print_Selection.TabIndex = 5
        Me.GB_Print_Selection.TabStop = False
        Me.GB_Print_Selection.Text = "Choose a report to print"
        Me.GB_Print_Selection.Visible = False
        '
        'Button_Print_Exit
        '
        Me.Button_Print_Exit.Location = New System.Drawing.Point(431, 19)
        Me.Button_Print_Exit.Name = "Button_Print_Exit"
        Me.Button_Print_Exit.Size = New System.Drawing.Size(75, 25)
        Me.Button_Print_Exit.TabIndex = 4
        Me.Button_Print_Exit.Text = "Exit"
        Me.Button_Print_Exit.UseVisualStyleBackColor = True
        '
        'Button_Print_Formats
        '
        Me.Button_Print_Formats.Location = New System.Drawing.Point(328, 19)
        Me.Button_Print_Formats.Name = "Button_Print_Formats"
        Me.Button_Print_Formats.Size = New System.Drawing.Size(75, 25)
        Me.Button_Print_Formats.TabIndex = 3
        Me.Button_Print_Formats.Text = "Formats"
        Me.Button_Print_Formats.UseVisualStyleBackColor = True
        '
        'Button_Print_Categoricals
        '
        Me.Button_Print_Categoricals.Location = New System.Drawing.Point(225, 19)
        Me.Button_Print_Categoricals.Name = "Button_Print_Categoricals"
        Me.Button_Print_Categoricals.Size = New System.Drawing.Size(75, 25)
        Me.Button_Print_Categoricals.TabIndex = 2
        Me.Button_Print_Categoricals.Text = "Categoricals"
        Me.Button_Print_Categoricals.UseVisualStyleBackColor = True
        '
        'Button_Print_Summary
        '
        Me.Button_Print_Summary.Location = New System.Drawing.Point(122, 19)
        Me.Button_Print_Summary.Name = "Button_Print_Summary"
        Me.Button_Print_Summary.Size = New System.Drawing.Size(75, 25)
        Me.Button_Print_Summary.TabIndex = 1
        Me.Button_Print_Summary.Text = "Summary"
        Me.Button_Print_Summary.UseVisualStyleBackColor = True
        '
        'Button_Print_Detail
        '
        Me.Button_Print_Detail.Location = New System.Drawing.Point(19, 19)
        Me.Button_Print_Detail.Name = "Button_Print_Detail"
        Me.Button_Print_Detail.Size = New System.Drawing.Size(75, 25)
        Me.Button_Print_Detail.TabIndex = 0
        Me.Button_Print_Detail.Text = "Detail"
        Me.Button_Print_Detail.UseVisualStyleBackColor = True
        '
        'Button_Cats
        '
        Me.Button_Cats.Location = New System.Drawing.Point(392, 500)
        Me.Button_Cats.Name = "Button_Cats"
        Me.Button_Cats.Size = New System.Drawing.Size(50, 25)
        Me.Button_Cats.TabIndex = 34
        Me.Button_Cats.Text = "Cats"
        Me.Button_Cats.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Cats)
        Me.Controls.Add(Me.GB_Print_Selection)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Button_Format)
        Me.Controls.Add(Me.Button_Print)
        Me.Controls.Add(Me.Button_Modify)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button_Quit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Univers 020"
        Me.GB_Print_Selection.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' ControlBox is False, so the title bar shows no close box, leaving Quit as the visible way to
    ''' close the form.
    ''' </summary>
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    ''' <summary>
    ''' Label3 is the 14.25-point bold heading "Factor Maintenance" placed above the list.
    ''' </summary>
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The bottom-row buttons share y = 500 and are spaced 104 px apart: Modify 80, Print 184,
    ''' Format 288, Cats 392, Quit 496. The tab order runs Modify 1, Print 2, Format 3, Quit 4, then
    ''' Cats 34, so Cats is reached after Quit.
    ''' </summary>
    Friend WithEvents Button_Format As System.Windows.Forms.Button
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    ''' <summary>
    ''' Courier New is fixed-width, so padded row text stays in columns under the Card, Name,
    ''' Factors, Length, Unused, Updated and Created labels. A proportional font would break that
    ''' alignment.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' UseEXDialog = True asks for the newer-style print dialog.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' The preview dialog starts hidden with a 400 by 300 client area. Its icon comes from the
    ''' form's resource file.
    ''' </summary>
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The column headers sit at y = 40. From left to right they run Card 58, Name 107, Factors
    ''' 161, Length 225, Unused 298, Updated 374 and Created 489. ListBox1 starts at x = 52, just
    ''' left of Card.
    ''' </summary>
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts with Visible = False. Code elsewhere must show it before a report can be chosen.
    ''' </summary>
    Friend WithEvents GB_Print_Selection As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Button_Print_Formats is one of the five buttons inside GB_Print_Selection. They sit at x =
    ''' 19, 122, 225, 328 and 431, which is 103 px apart.
    ''' </summary>
    Friend WithEvents Button_Print_Formats As System.Windows.Forms.Button

End Class
