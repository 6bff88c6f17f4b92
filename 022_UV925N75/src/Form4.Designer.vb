<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form4))
        Me.Button_Replace = New System.Windows.Forms.Button()
        Me.Button_Find = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_find_what = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_replace_with = New System.Windows.Forms.ComboBox()
        Me.gb_find_options = New System.Windows.Forms.GroupBox()
        Me.gb_start_search = New System.Windows.Forms.GroupBox()
        Me.rb_from_current = New System.Windows.Forms.RadioButton()
        Me.rb_from_top = New System.Windows.Forms.RadioButton()
        Me.cb_search_up = New System.Windows.Forms.CheckBox()
        Me.cb_match_case = New System.Windows.Forms.CheckBox()
        Me.Button_Find_Next = New System.Windows.Forms.Button()
        Me.Button_Replace_One = New System.Windows.Forms.Button()
        Me.Button_Replace_All = New System.Windows.Forms.Button()
        Me.gb_find_options.SuspendLayout()
        Me.gb_start_search.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Replace
        '
        Me.Button_Replace.Enabled = False
        Me.Button_Replace.Location = New System.Drawing.Point(68, 2)
        Me.Button_Replace.Name = "Button_Replace"
        Me.Button_Replace.Size = New System.Drawing.Size(60, 25)
        Me.Button_Replace.TabIndex = 55
        Me.Button_Replace.Text = "Replace"
        Me.Button_Replace.UseVisualStyleBackColor = True
        '
        'Button_Find
        '
        Me.Button_Find.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Find.Location = New System.Drawing.Point(2, 2)
        Me.Button_Find.Name = "Button_Find"
        Me.Button_Find.Size = New System.Drawing.Size(60, 25)
        Me.Button_Find.TabIndex = 58
        Me.Button_Find.Text = "Find"
        Me.Button_Find.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "Find what:"
        '
        'cmb_find_what
        '
        Me.cmb_find_what.FormattingEnabled = True
        Me.cmb_find_what.Location = New System.Drawing.Point(9, 51)
        Me.cmb_find_what.Name = "cmb_find_what"
        Me.cmb_find_what.Size = New System.Drawing.Size(225, 21)
        Me.cmb_find_what.TabIndex = 61
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "Replace with:"
        '
        'cmb_replace_with
        '
        Me.cmb_replace_with.Enabled = False
        Me.cmb_replace_with.FormattingEnabled = True
        Me.cmb_replace_with.Location = New System.Drawing.Point(9, 91)
        Me.cmb_replace_with.Name = "cmb_replace_with"
        Me.cmb_replace_with.Size = New System.Drawing.Size(225, 21)
        Me.cmb_replace_with.TabIndex = 64
        '
        'gb_find_options
        '
        Me.gb_find_options.Controls.Add(Me.gb_start_search)
        Me.gb_find_options.Controls.Add(Me.cb_search_up)
        Me.gb_find_options.Controls.Add(Me.cb_match_case)
        Me.gb_find_options.Location = New System.Drawing.Point(10, 120)
        Me.gb_find_options.Name = "gb_find_options"
        Me.gb_find_options.Size = New System.Drawing.Size(224, 84)
        Me.gb_find_options.TabIndex = 65
        Me.gb_find_options.TabStop = False
        Me.gb_find_options.Text = "Find Options"
        '
        'gb_start_search
        '
        Me.gb_start_search.Controls.Add(Me.rb_from_current)
        Me.gb_start_search.Controls.Add(Me.rb_from_top)
        Me.gb_start_search.Location = New System.Drawing.Point(111, 10)
        Me.gb_start_search.Name = "gb_start_search"
        Me.gb_start_search.Size = New System.Drawing.Size(95, 58)
        Me.gb_start_search.TabIndex = 3
        Me.gb_start_search.TabStop = False
        Me.gb_start_search.Text = "Start Search"
        '
        'rb_from_current
        '
        Me.rb_from_current.AutoSize = True
        Me.rb_from_current.Location = New System.Drawing.Point(6, 36)
        Me.rb_from_current.Name = "rb_from_current"
        Me.rb_from_current.Size = New System.Drawing.Size(85, 17)
        Me.rb_from_current.TabIndex = 1
        Me.rb_from_current.TabStop = True
        Me.rb_from_current.Text = "From Current"
        Me.rb_from_current.UseVisualStyleBackColor = True
        '
        'rb_from_top
        '
        Me.rb_from_top.AutoSize = True
        Me.rb_from_top.Location = New System.Drawing.Point(6, 17)
        Me.rb_from_top.Name = "rb_from_top"
        Me.rb_from_top.Size = New System.Drawing.Size(70, 17)
        Me.rb_from_top.TabIndex = 0
        Me.rb_from_top.TabStop = True
        Me.rb_from_top.Text = "From Top"
        Me.rb_from_top.UseVisualStyleBackColor = True
        '
        'cb_search_up
        '
        Me.cb_search_up.AutoSize = True
        Me.cb_search_up.Location = New System.Drawing.Point(6, 36)
        Me.cb_search_up.Name = "cb_search_up"
        Me.cb_search_up.Size = New System.Drawing.Size(77, 17)
        Me.cb_search_up.TabIndex = 1
        Me.cb_search_up.Text = "Search Up"
        Me.cb_search_up.UseVisualStyleBackColor = True
        '
        'cb_match_case
        '
        Me.cb_match_case.AutoSize = True
        Me.cb_match_case.Location = New System.Drawing.Point(6, 19)
        Me.cb_match_case.Name = "cb_match_case"
        Me.cb_match_case.Size = New System.Drawing.Size(83, 17)
        Me.cb_match_case.TabIndex = 0
        Me.cb_match_case.Text = "Match Case"
        Me.cb_match_case.UseVisualStyleBackColor = True
        '
        'Button_Find_Next
        '
        Me.Button_Find_Next.Location = New System.Drawing.Point(28, 239)
        Me.Button_Find_Next.Name = "Button_Find_Next"
        Me.Button_Find_Next.Size = New System.Drawing.Size(100, 22)
        Me.Button_Find_Next.TabIndex = 66
        Me.Button_Find_Next.Text = "Find Next"
        Me.Button_Find_Next.UseVisualStyleBackColor = True
        '
        'Button_Replace_One
        '
        Me.Button_Replace_One.Enabled = False
        Me.Button_Replace_One.Location = New System.Drawing.Point(134, 239)
        Me.Button_Replace_One.Name = "Button_Replace_One"
        Me.Button_Replace_One.Size = New System.Drawing.Size(100, 22)
        Me.Button_Replace_One.TabIndex = 67
        Me.Button_Replace_One.Text = "Replace"
        Me.Button_Replace_One.UseVisualStyleBackColor = True
        '
        'Button_Replace_All
        '
        Me.Button_Replace_All.Enabled = False
        Me.Button_Replace_All.Location = New System.Drawing.Point(134, 267)
        Me.Button_Replace_All.Name = "Button_Replace_All"
        Me.Button_Replace_All.Size = New System.Drawing.Size(100, 22)
        Me.Button_Replace_All.TabIndex = 68
        Me.Button_Replace_All.Text = "Replace All"
        Me.Button_Replace_All.UseVisualStyleBackColor = True
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(255, 296)
        Me.Controls.Add(Me.Button_Replace_All)
        Me.Controls.Add(Me.Button_Replace_One)
        Me.Controls.Add(Me.Button_Find_Next)
        Me.Controls.Add(Me.gb_find_options)
        Me.Controls.Add(Me.cmb_replace_with)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmb_find_what)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Find)
        Me.Controls.Add(Me.Button_Replace)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form4"
        Me.Text = "Find"
        Me.gb_find_options.ResumeLayout(False)
        Me.gb_find_options.PerformLayout()
        Me.gb_start_search.ResumeLayout(False)
        Me.gb_start_search.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Replace As System.Windows.Forms.Button
    Friend WithEvents Button_Find As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmb_find_what As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_replace_with As System.Windows.Forms.ComboBox
    Friend WithEvents gb_find_options As System.Windows.Forms.GroupBox
    Friend WithEvents cb_search_up As System.Windows.Forms.CheckBox
    Friend WithEvents cb_match_case As System.Windows.Forms.CheckBox
    Friend WithEvents gb_start_search As System.Windows.Forms.GroupBox
    Friend WithEvents rb_from_current As System.Windows.Forms.RadioButton
    Friend WithEvents rb_from_top As System.Windows.Forms.RadioButton
    Friend WithEvents Button_Find_Next As System.Windows.Forms.Button
    Friend WithEvents Button_Replace_One As System.Windows.Forms.Button
    Friend WithEvents Button_Replace_All As System.Windows.Forms.Button
End Class
