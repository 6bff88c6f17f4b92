<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Disposes the components container only when disposing is true, meaning an explicit Dispose
    ''' rather than finalization, and then lets the base form release its own resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The InitializeComponent shown never assigns this container, so it stays Nothing and Dispose
    ''' skips it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button_Add = New System.Windows.Forms.Button
        Me.Button_Delete = New System.Windows.Forms.Button
        Me.Button_Modify = New System.Windows.Forms.Button
        Me.Button_Run = New System.Windows.Forms.Button
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txt_add_table_nr = New System.Windows.Forms.TextBox
        Me.txt_add_table_description = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Text = "Quick Data Screens"
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.ListBox1.Location = New System.Drawing.Point(12, 30)
        Me.ListBox1.Size = New System.Drawing.Size(520, 304)
        Me.Button_Add.Location = New System.Drawing.Point(12, 400)
        Me.Button_Add.Text = "Add"
        Me.Button_Delete.Location = New System.Drawing.Point(100, 400)
        Me.Button_Delete.Text = "Delete"
        Me.Button_Modify.Location = New System.Drawing.Point(188, 400)
        Me.Button_Modify.Text = "Modify"
        Me.Button_Run.Location = New System.Drawing.Point(276, 400)
        Me.Button_Run.Text = "Run"
        Me.Button_Quit.Location = New System.Drawing.Point(457, 400)
        Me.Button_Quit.Text = "Quit"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 347)
        Me.Label5.Text = "Table Nr"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(100, 347)
        Me.Label6.Text = "Description"
        Me.txt_add_table_nr.Location = New System.Drawing.Point(12, 365)
        Me.txt_add_table_nr.MaxLength = 3
        Me.txt_add_table_nr.Size = New System.Drawing.Size(60, 20)
        Me.txt_add_table_description.Location = New System.Drawing.Point(100, 365)
        Me.txt_add_table_description.MaxLength = 40
        Me.txt_add_table_description.Size = New System.Drawing.Size(300, 20)
        Me.ClientSize = New System.Drawing.Size(544, 440)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.ListBox1, Me.Button_Add, Me.Button_Delete, Me.Button_Modify, _
            Me.Button_Run, Me.Button_Quit, Me.Label5, Me.Label6, Me.txt_add_table_nr, Me.txt_add_table_description})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Univers 111"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Modify As System.Windows.Forms.Button
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' InitializeComponent caps typing in these two boxes at 3 and 40 characters through MaxLength.
    ''' </summary>
    Friend WithEvents txt_add_table_nr As System.Windows.Forms.TextBox
    Friend WithEvents txt_add_table_description As System.Windows.Forms.TextBox
End Class
