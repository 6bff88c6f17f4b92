<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.SuspendLayout()
        Me.num_id_card = New_Num("Parcel Identifier  Card", 10, 10, 9, 0)
        Me.num_id_item = New_Num("Item", 300, 10, 255, 0)
        Me.num_factor1_card = New_Num("Denominator (Factor 1)  Card", 10, 40, 9, 0)
        Me.num_factor1_item = New_Num("Item", 300, 40, 255, 0)
        Me.num_factor2_card = New_Num("Numerator (Factor 2)  Card", 10, 70, 9, 0)
        Me.num_factor2_item = New_Num("Item", 300, 70, 255, 0)
        Me.num_diff_card = New_Num("Store Difference  Card (0 none)", 10, 100, 9, 0)
        Me.num_diff_item = New_Num("Item", 300, 100, 255, 0)
        Me.num_ab1 = New_Num("Difference Breaks", 10, 140, 1000000000, 2)
        Me.num_ab2 = New_Num("", 250, 140, 1000000000, 2)
        Me.num_ab3 = New_Num("", 340, 140, 1000000000, 2)
        Me.num_pb1 = New_Num("Percentage Breaks", 10, 170, 100, 2)
        Me.num_pb2 = New_Num("", 250, 170, 100, 2)
        Me.num_pb3 = New_Num("", 340, 170, 100, 2)
        Me.num_print_pct = New_Num("Print Percentage", 10, 200, 100, 2)
        Me.cb_valid1_zero = New System.Windows.Forms.CheckBox
        Me.cb_valid1_zero.Text = "Zero is valid for Factor 1"
        Me.cb_valid1_zero.Location = New System.Drawing.Point(10, 235)
        Me.cb_valid1_zero.Size = New System.Drawing.Size(200, 20)
        Me.cb_valid2_zero = New System.Windows.Forms.CheckBox
        Me.cb_valid2_zero.Text = "Zero is valid for Factor 2"
        Me.cb_valid2_zero.Location = New System.Drawing.Point(220, 235)
        Me.cb_valid2_zero.Size = New System.Drawing.Size(200, 20)
        Me.Button_Save = New System.Windows.Forms.Button
        Me.Button_Save.Text = "Save"
        Me.Button_Save.Location = New System.Drawing.Point(250, 275)
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.Location = New System.Drawing.Point(340, 275)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cb_valid1_zero, Me.cb_valid2_zero, Me.Button_Save, Me.Button_Quit})
        Me.ClientSize = New System.Drawing.Size(440, 315)
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form2"
        Me.Text = "Univers 139"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' One caption and one number box at (x, y).
    Private Function New_Num(ByVal caption As String, ByVal x As Integer, ByVal y As Integer, ByVal max As Integer, ByVal places As Integer) As System.Windows.Forms.NumericUpDown
        Dim num As New System.Windows.Forms.NumericUpDown
        If caption <> "" Then
            Dim lbl As New System.Windows.Forms.Label
            lbl.Text = caption
            lbl.Location = New System.Drawing.Point(x, y + 2)
            lbl.Size = New System.Drawing.Size(If(caption = "Item", 30, 160), 20)
            Me.Controls.Add(lbl)
            x = x + lbl.Width
        End If
        num.Location = New System.Drawing.Point(x, y)
        num.Size = New System.Drawing.Size(80, 20)
        num.Maximum = max
        num.Text = ""   ' Mono takes typing only after the text has once changed: DecimalPlaces puts the 0 back
        num.DecimalPlaces = places
        Me.Controls.Add(num)
        Return num
    End Function

    Friend WithEvents num_id_card As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_id_item As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_factor1_card As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_factor1_item As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_factor2_card As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_factor2_item As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_diff_card As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_diff_item As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_ab1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_ab2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_ab3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_pb1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_pb2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_pb3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_print_pct As System.Windows.Forms.NumericUpDown
    Friend WithEvents cb_valid1_zero As System.Windows.Forms.CheckBox
    Friend WithEvents cb_valid2_zero As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
End Class
