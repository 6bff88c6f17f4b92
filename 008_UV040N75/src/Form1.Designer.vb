<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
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
        Me.txt_parcel_id = New System.Windows.Forms.TextBox
        Me.lbl_parcel_id = New System.Windows.Forms.Label
        Me.Button_Get_Equal = New System.Windows.Forms.Button
        Me.Button_Get_Next = New System.Windows.Forms.Button
        Me.Button_Get_Previous = New System.Windows.Forms.Button
        Me.Button_Get_First = New System.Windows.Forms.Button
        Me.Button_Get_Last = New System.Windows.Forms.Button
        Me.gb_view_card = New System.Windows.Forms.GroupBox
        Me.rb_card9 = New System.Windows.Forms.RadioButton
        Me.rb_card8 = New System.Windows.Forms.RadioButton
        Me.rb_card7 = New System.Windows.Forms.RadioButton
        Me.rb_card6 = New System.Windows.Forms.RadioButton
        Me.rb_card5 = New System.Windows.Forms.RadioButton
        Me.rb_card4 = New System.Windows.Forms.RadioButton
        Me.rb_card3 = New System.Windows.Forms.RadioButton
        Me.rb_card2 = New System.Windows.Forms.RadioButton
        Me.rb_card1 = New System.Windows.Forms.RadioButton
        Me.lbl_max_records = New System.Windows.Forms.Label
        Me.num_series_card = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.gb_view_card.SuspendLayout()
        CType(Me.num_series_card, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(263, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 16)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Data"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(95, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Description"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(52, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 16)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Item"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(210, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(177, 24)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Data Maintenance"
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(55, 61)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(523, 324)
        Me.ListBox1.TabIndex = 11
        '
        'Button_Add
        '
        Me.Button_Add.Enabled = False
        Me.Button_Add.Location = New System.Drawing.Point(175, 500)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(50, 25)
        Me.Button_Add.TabIndex = 7
        Me.Button_Add.Text = "Add"
        Me.Button_Add.UseVisualStyleBackColor = True
        '
        'Button_Print
        '
        Me.Button_Print.Location = New System.Drawing.Point(387, 500)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(50, 25)
        Me.Button_Print.TabIndex = 9
        Me.Button_Print.Text = "Print"
        Me.Button_Print.UseVisualStyleBackColor = True
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 10
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Button_Delete
        '
        Me.Button_Delete.Enabled = False
        Me.Button_Delete.Location = New System.Drawing.Point(281, 500)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(50, 25)
        Me.Button_Delete.TabIndex = 8
        Me.Button_Delete.Text = "Delete"
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'Button_Modify
        '
        Me.Button_Modify.Enabled = False
        Me.Button_Modify.Location = New System.Drawing.Point(69, 500)
        Me.Button_Modify.Name = "Button_Modify"
        Me.Button_Modify.Size = New System.Drawing.Size(50, 25)
        Me.Button_Modify.TabIndex = 6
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
        'txt_parcel_id
        '
        Me.txt_parcel_id.Location = New System.Drawing.Point(146, 417)
        Me.txt_parcel_id.MaxLength = 20
        Me.txt_parcel_id.Name = "txt_parcel_id"
        Me.txt_parcel_id.Size = New System.Drawing.Size(100, 20)
        Me.txt_parcel_id.TabIndex = 0
        '
        'lbl_parcel_id
        '
        Me.lbl_parcel_id.AutoSize = True
        Me.lbl_parcel_id.Location = New System.Drawing.Point(60, 420)
        Me.lbl_parcel_id.Name = "lbl_parcel_id"
        Me.lbl_parcel_id.Size = New System.Drawing.Size(39, 13)
        Me.lbl_parcel_id.TabIndex = 36
        Me.lbl_parcel_id.Text = "Label5"
        '
        'Button_Get_Equal
        '
        Me.Button_Get_Equal.Location = New System.Drawing.Point(69, 471)
        Me.Button_Get_Equal.Name = "Button_Get_Equal"
        Me.Button_Get_Equal.Size = New System.Drawing.Size(77, 23)
        Me.Button_Get_Equal.TabIndex = 1
        Me.Button_Get_Equal.Text = "Get Equal"
        Me.Button_Get_Equal.UseVisualStyleBackColor = True
        '
        'Button_Get_Next
        '
        Me.Button_Get_Next.Location = New System.Drawing.Point(169, 471)
        Me.Button_Get_Next.Name = "Button_Get_Next"
        Me.Button_Get_Next.Size = New System.Drawing.Size(77, 23)
        Me.Button_Get_Next.TabIndex = 2
        Me.Button_Get_Next.Text = "Get Next"
        Me.Button_Get_Next.UseVisualStyleBackColor = True
        '
        'Button_Get_Previous
        '
        Me.Button_Get_Previous.Location = New System.Drawing.Point(269, 471)
        Me.Button_Get_Previous.Name = "Button_Get_Previous"
        Me.Button_Get_Previous.Size = New System.Drawing.Size(77, 23)
        Me.Button_Get_Previous.TabIndex = 3
        Me.Button_Get_Previous.Text = "Get Previous"
        Me.Button_Get_Previous.UseVisualStyleBackColor = True
        '
        'Button_Get_First
        '
        Me.Button_Get_First.Location = New System.Drawing.Point(369, 471)
        Me.Button_Get_First.Name = "Button_Get_First"
        Me.Button_Get_First.Size = New System.Drawing.Size(77, 23)
        Me.Button_Get_First.TabIndex = 4
        Me.Button_Get_First.Text = "Get First"
        Me.Button_Get_First.UseVisualStyleBackColor = True
        '
        'Button_Get_Last
        '
        Me.Button_Get_Last.Location = New System.Drawing.Point(469, 471)
        Me.Button_Get_Last.Name = "Button_Get_Last"
        Me.Button_Get_Last.Size = New System.Drawing.Size(77, 23)
        Me.Button_Get_Last.TabIndex = 5
        Me.Button_Get_Last.Text = "Get Last"
        Me.Button_Get_Last.UseVisualStyleBackColor = True
        '
        'gb_view_card
        '
        Me.gb_view_card.Controls.Add(Me.rb_card9)
        Me.gb_view_card.Controls.Add(Me.rb_card8)
        Me.gb_view_card.Controls.Add(Me.rb_card7)
        Me.gb_view_card.Controls.Add(Me.rb_card6)
        Me.gb_view_card.Controls.Add(Me.rb_card5)
        Me.gb_view_card.Controls.Add(Me.rb_card4)
        Me.gb_view_card.Controls.Add(Me.rb_card3)
        Me.gb_view_card.Controls.Add(Me.rb_card2)
        Me.gb_view_card.Controls.Add(Me.rb_card1)
        Me.gb_view_card.Location = New System.Drawing.Point(269, 391)
        Me.gb_view_card.Name = "gb_view_card"
        Me.gb_view_card.Size = New System.Drawing.Size(334, 68)
        Me.gb_view_card.TabIndex = 12
        Me.gb_view_card.TabStop = False
        Me.gb_view_card.Text = "View Card"
        '
        'rb_card9
        '
        Me.rb_card9.AutoSize = True
        Me.rb_card9.Location = New System.Drawing.Point(266, 15)
        Me.rb_card9.Name = "rb_card9"
        Me.rb_card9.Size = New System.Drawing.Size(58, 17)
        Me.rb_card9.TabIndex = 8
        Me.rb_card9.Text = "9(Valu)"
        Me.rb_card9.UseVisualStyleBackColor = True
        '
        'rb_card8
        '
        Me.rb_card8.AutoSize = True
        Me.rb_card8.Location = New System.Drawing.Point(202, 38)
        Me.rb_card8.Name = "rb_card8"
        Me.rb_card8.Size = New System.Drawing.Size(60, 17)
        Me.rb_card8.TabIndex = 7
        Me.rb_card8.Text = "8(Note)"
        Me.rb_card8.UseVisualStyleBackColor = True
        '
        'rb_card7
        '
        Me.rb_card7.AutoSize = True
        Me.rb_card7.Location = New System.Drawing.Point(202, 15)
        Me.rb_card7.Name = "rb_card7"
        Me.rb_card7.Size = New System.Drawing.Size(58, 17)
        Me.rb_card7.TabIndex = 6
        Me.rb_card7.Text = "7(Sale)"
        Me.rb_card7.UseVisualStyleBackColor = True
        '
        'rb_card6
        '
        Me.rb_card6.AutoSize = True
        Me.rb_card6.Location = New System.Drawing.Point(138, 38)
        Me.rb_card6.Name = "rb_card6"
        Me.rb_card6.Size = New System.Drawing.Size(61, 17)
        Me.rb_card6.TabIndex = 5
        Me.rb_card6.Text = "6(Coby)"
        Me.rb_card6.UseVisualStyleBackColor = True
        '
        'rb_card5
        '
        Me.rb_card5.AutoSize = True
        Me.rb_card5.Location = New System.Drawing.Point(138, 15)
        Me.rb_card5.Name = "rb_card5"
        Me.rb_card5.Size = New System.Drawing.Size(58, 17)
        Me.rb_card5.TabIndex = 4
        Me.rb_card5.Text = "5(Cbld)"
        Me.rb_card5.UseVisualStyleBackColor = True
        '
        'rb_card4
        '
        Me.rb_card4.AutoSize = True
        Me.rb_card4.Location = New System.Drawing.Point(73, 38)
        Me.rb_card4.Name = "rb_card4"
        Me.rb_card4.Size = New System.Drawing.Size(62, 17)
        Me.rb_card4.TabIndex = 3
        Me.rb_card4.Text = "4(Roby)"
        Me.rb_card4.UseVisualStyleBackColor = True
        '
        'rb_card3
        '
        Me.rb_card3.AutoSize = True
        Me.rb_card3.Location = New System.Drawing.Point(73, 15)
        Me.rb_card3.Name = "rb_card3"
        Me.rb_card3.Size = New System.Drawing.Size(59, 17)
        Me.rb_card3.TabIndex = 2
        Me.rb_card3.Text = "3(Rbld)"
        Me.rb_card3.UseVisualStyleBackColor = True
        '
        'rb_card2
        '
        Me.rb_card2.AutoSize = True
        Me.rb_card2.Location = New System.Drawing.Point(6, 38)
        Me.rb_card2.Name = "rb_card2"
        Me.rb_card2.Size = New System.Drawing.Size(61, 17)
        Me.rb_card2.TabIndex = 1
        Me.rb_card2.Text = "2(Land)"
        Me.rb_card2.UseVisualStyleBackColor = True
        '
        'rb_card1
        '
        Me.rb_card1.AutoSize = True
        Me.rb_card1.Checked = True
        Me.rb_card1.Location = New System.Drawing.Point(6, 15)
        Me.rb_card1.Name = "rb_card1"
        Me.rb_card1.Size = New System.Drawing.Size(61, 17)
        Me.rb_card1.TabIndex = 0
        Me.rb_card1.TabStop = True
        Me.rb_card1.Text = "1(Base)"
        Me.rb_card1.UseVisualStyleBackColor = True
        '
        'lbl_max_records
        '
        Me.lbl_max_records.AutoSize = True
        Me.lbl_max_records.Location = New System.Drawing.Point(52, 388)
        Me.lbl_max_records.Name = "lbl_max_records"
        Me.lbl_max_records.Size = New System.Drawing.Size(10, 13)
        Me.lbl_max_records.TabIndex = 37
        Me.lbl_max_records.Text = "."
        '
        'num_series_card
        '
        Me.num_series_card.Location = New System.Drawing.Point(206, 445)
        Me.num_series_card.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_series_card.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_series_card.Name = "num_series_card"
        Me.num_series_card.Size = New System.Drawing.Size(40, 20)
        Me.num_series_card.TabIndex = 13
        Me.num_series_card.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.num_series_card.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(139, 447)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Series Card"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.num_series_card)
        Me.Controls.Add(Me.lbl_max_records)
        Me.Controls.Add(Me.gb_view_card)
        Me.Controls.Add(Me.Button_Get_Last)
        Me.Controls.Add(Me.Button_Get_First)
        Me.Controls.Add(Me.Button_Get_Previous)
        Me.Controls.Add(Me.Button_Get_Next)
        Me.Controls.Add(Me.Button_Get_Equal)
        Me.Controls.Add(Me.lbl_parcel_id)
        Me.Controls.Add(Me.txt_parcel_id)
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
        Me.Text = "Univers 040"
        Me.gb_view_card.ResumeLayout(False)
        Me.gb_view_card.PerformLayout()
        CType(Me.num_series_card, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txt_parcel_id As System.Windows.Forms.TextBox
    Friend WithEvents lbl_parcel_id As System.Windows.Forms.Label
    Friend WithEvents Button_Get_Equal As System.Windows.Forms.Button
    Friend WithEvents Button_Get_Next As System.Windows.Forms.Button
    Friend WithEvents Button_Get_Previous As System.Windows.Forms.Button
    Friend WithEvents Button_Get_First As System.Windows.Forms.Button
    Friend WithEvents Button_Get_Last As System.Windows.Forms.Button
    Friend WithEvents gb_view_card As System.Windows.Forms.GroupBox
    Friend WithEvents rb_card1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card4 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card9 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card8 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card7 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card6 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_card5 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_max_records As System.Windows.Forms.Label
    Friend WithEvents num_series_card As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
