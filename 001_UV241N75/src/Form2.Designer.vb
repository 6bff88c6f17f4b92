<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.txt_card = New System.Windows.Forms.TextBox()
        Me.txt_item = New System.Windows.Forms.TextBox()
        Me.txt_selwgt = New System.Windows.Forms.TextBox()
        Me.txt_adj = New System.Windows.Forms.TextBox()
        Me.txt_screen = New System.Windows.Forms.TextBox()
        Me.txt_selwgt_type = New System.Windows.Forms.TextBox()
        Me.txt_adj_type = New System.Windows.Forms.TextBox()
        Me.txt_remark = New System.Windows.Forms.TextBox()
        Me.lbl_txt_card = New System.Windows.Forms.Label()
        Me.lbl_txt_item = New System.Windows.Forms.Label()
        Me.lbl_txt_selwgt = New System.Windows.Forms.Label()
        Me.lbl_txt_adj = New System.Windows.Forms.Label()
        Me.lbl_txt_screen = New System.Windows.Forms.Label()
        Me.lbl_txt_selwgt_type = New System.Windows.Forms.Label()
        Me.lbl_txt_adj_type = New System.Windows.Forms.Label()
        Me.lbl_txt_remark = New System.Windows.Forms.Label()
        Me.Button_Modify = New System.Windows.Forms.Button()
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.Button_Quit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Size = New System.Drawing.Size(600, 20)
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.ListBox1.Location = New System.Drawing.Point(12, 32)
        Me.ListBox1.Size = New System.Drawing.Size(600, 290)
        Me.lbl_txt_card.Text = "Card"
        Me.lbl_txt_card.Location = New System.Drawing.Point(12, 332)
        Me.lbl_txt_card.Size = New System.Drawing.Size(70, 16)
        Me.txt_card.Location = New System.Drawing.Point(12, 350)
        Me.txt_card.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_item.Text = "Item"
        Me.lbl_txt_item.Location = New System.Drawing.Point(87, 332)
        Me.lbl_txt_item.Size = New System.Drawing.Size(70, 16)
        Me.txt_item.Location = New System.Drawing.Point(87, 350)
        Me.txt_item.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_selwgt.Text = "Sel Wgt"
        Me.lbl_txt_selwgt.Location = New System.Drawing.Point(162, 332)
        Me.lbl_txt_selwgt.Size = New System.Drawing.Size(70, 16)
        Me.txt_selwgt.Location = New System.Drawing.Point(162, 350)
        Me.txt_selwgt.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_adj.Text = "Adj"
        Me.lbl_txt_adj.Location = New System.Drawing.Point(237, 332)
        Me.lbl_txt_adj.Size = New System.Drawing.Size(70, 16)
        Me.txt_adj.Location = New System.Drawing.Point(237, 350)
        Me.txt_adj.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_screen.Text = "Screen"
        Me.lbl_txt_screen.Location = New System.Drawing.Point(312, 332)
        Me.lbl_txt_screen.Size = New System.Drawing.Size(70, 16)
        Me.txt_screen.Location = New System.Drawing.Point(312, 350)
        Me.txt_screen.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_selwgt_type.Text = "Wgt Type"
        Me.lbl_txt_selwgt_type.Location = New System.Drawing.Point(387, 332)
        Me.lbl_txt_selwgt_type.Size = New System.Drawing.Size(70, 16)
        Me.txt_selwgt_type.Location = New System.Drawing.Point(387, 350)
        Me.txt_selwgt_type.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_adj_type.Text = "Adj Type"
        Me.lbl_txt_adj_type.Location = New System.Drawing.Point(462, 332)
        Me.lbl_txt_adj_type.Size = New System.Drawing.Size(70, 16)
        Me.txt_adj_type.Location = New System.Drawing.Point(462, 350)
        Me.txt_adj_type.Size = New System.Drawing.Size(70, 20)
        Me.lbl_txt_remark.Text = "Remark"
        Me.lbl_txt_remark.Location = New System.Drawing.Point(12, 382)
        Me.lbl_txt_remark.Size = New System.Drawing.Size(70, 16)
        Me.txt_remark.Location = New System.Drawing.Point(12, 400)
        Me.txt_remark.Size = New System.Drawing.Size(300, 20)
        Me.txt_remark.MaxLength = 40
        Me.Button_Modify.Text = "Modify"
        Me.Button_Modify.Location = New System.Drawing.Point(12, 440)
        Me.Button_Modify.Size = New System.Drawing.Size(80, 28)
        Me.Button_Save.Text = "Save"
        Me.Button_Save.Location = New System.Drawing.Point(102, 440)
        Me.Button_Save.Size = New System.Drawing.Size(80, 28)
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.Location = New System.Drawing.Point(192, 440)
        Me.Button_Quit.Size = New System.Drawing.Size(80, 28)
        Me.ClientSize = New System.Drawing.Size(630, 480)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.txt_card)
        Me.Controls.Add(Me.lbl_txt_card)
        Me.Controls.Add(Me.txt_item)
        Me.Controls.Add(Me.lbl_txt_item)
        Me.Controls.Add(Me.txt_selwgt)
        Me.Controls.Add(Me.lbl_txt_selwgt)
        Me.Controls.Add(Me.txt_adj)
        Me.Controls.Add(Me.lbl_txt_adj)
        Me.Controls.Add(Me.txt_screen)
        Me.Controls.Add(Me.lbl_txt_screen)
        Me.Controls.Add(Me.txt_selwgt_type)
        Me.Controls.Add(Me.lbl_txt_selwgt_type)
        Me.Controls.Add(Me.txt_adj_type)
        Me.Controls.Add(Me.lbl_txt_adj_type)
        Me.Controls.Add(Me.txt_remark)
        Me.Controls.Add(Me.lbl_txt_remark)
        Me.Controls.Add(Me.Button_Modify)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Button_Quit)
        Me.Name = "Form2"
        Me.Text = "Comparable Sales Factors"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents txt_card As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_card As System.Windows.Forms.Label
    Friend WithEvents txt_item As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_item As System.Windows.Forms.Label
    Friend WithEvents txt_selwgt As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_selwgt As System.Windows.Forms.Label
    Friend WithEvents txt_adj As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_adj As System.Windows.Forms.Label
    Friend WithEvents txt_screen As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_screen As System.Windows.Forms.Label
    Friend WithEvents txt_selwgt_type As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_selwgt_type As System.Windows.Forms.Label
    Friend WithEvents txt_adj_type As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_adj_type As System.Windows.Forms.Label
    Friend WithEvents txt_remark As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt_remark As System.Windows.Forms.Label
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
End Class
