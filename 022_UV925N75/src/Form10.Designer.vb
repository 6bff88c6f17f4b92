<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form10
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
        Me.Button_Quit = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_Start = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Lbl_First_PPN_Used = New System.Windows.Forms.Label
        Me.Lbl_Last_PPN_Used = New System.Windows.Forms.Label
        Me.Lbl_Next_PPN = New System.Windows.Forms.Label
        Me.Lbl_Processing_PPN = New System.Windows.Forms.Label
        Me.Lbl_Res_Parcels = New System.Windows.Forms.Label
        Me.Lbl_Com_Parcels = New System.Windows.Forms.Label
        Me.Lbl_Start = New System.Windows.Forms.Label
        Me.Lbl_Finish = New System.Windows.Forms.Label
        Me.Lbl_Max_PPN = New System.Windows.Forms.Label
        Me.Lbl_Max_Base_Rcds = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Lbl_Files_Missing1 = New System.Windows.Forms.Label
        Me.Lbl_Files_Missing2 = New System.Windows.Forms.Label
        Me.Lbl_Files_Missing3 = New System.Windows.Forms.Label
        Me.Lbl_Files_Missing4 = New System.Windows.Forms.Label
        Me.Lbl_Files_Missing5 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button_Quit
        '
        Me.Button_Quit.Location = New System.Drawing.Point(496, 500)
        Me.Button_Quit.Name = "Button_Quit"
        Me.Button_Quit.Size = New System.Drawing.Size(50, 25)
        Me.Button_Quit.TabIndex = 2
        Me.Button_Quit.Text = "Quit"
        Me.Button_Quit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(179, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 24)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Find Missing Graphic Files"
        '
        'Button_Start
        '
        Me.Button_Start.Location = New System.Drawing.Point(66, 500)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(50, 25)
        Me.Button_Start.TabIndex = 1
        Me.Button_Start.Text = "Start"
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 16)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "First PPN Used:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 16)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Start:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 16)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "Finish:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 155)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 16)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "Processing PPN:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(228, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 16)
        Me.Label6.TabIndex = 57
        Me.Label6.Text = "Last PPN used:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(447, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 16)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "Next PPN:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(447, 99)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 16)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "Max PPN:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(228, 155)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(85, 16)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Res Parcels:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(447, 155)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 61
        Me.Label10.Text = "Com Parcels:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 171)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(589, 13)
        Me.Label11.TabIndex = 62
        Me.Label11.Text = "_________________________________________________________________________________________________"
        '
        'Lbl_First_PPN_Used
        '
        Me.Lbl_First_PPN_Used.AutoSize = True
        Me.Lbl_First_PPN_Used.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_First_PPN_Used.Location = New System.Drawing.Point(146, 71)
        Me.Lbl_First_PPN_Used.Name = "Lbl_First_PPN_Used"
        Me.Lbl_First_PPN_Used.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_First_PPN_Used.TabIndex = 63
        '
        'Lbl_Last_PPN_Used
        '
        Me.Lbl_Last_PPN_Used.AutoSize = True
        Me.Lbl_Last_PPN_Used.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Last_PPN_Used.Location = New System.Drawing.Point(343, 71)
        Me.Lbl_Last_PPN_Used.Name = "Lbl_Last_PPN_Used"
        Me.Lbl_Last_PPN_Used.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Last_PPN_Used.TabIndex = 64
        '
        'Lbl_Next_PPN
        '
        Me.Lbl_Next_PPN.AutoSize = True
        Me.Lbl_Next_PPN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Next_PPN.Location = New System.Drawing.Point(555, 71)
        Me.Lbl_Next_PPN.Name = "Lbl_Next_PPN"
        Me.Lbl_Next_PPN.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Next_PPN.TabIndex = 65
        '
        'Lbl_Processing_PPN
        '
        Me.Lbl_Processing_PPN.AutoSize = True
        Me.Lbl_Processing_PPN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Processing_PPN.Location = New System.Drawing.Point(146, 155)
        Me.Lbl_Processing_PPN.Name = "Lbl_Processing_PPN"
        Me.Lbl_Processing_PPN.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Processing_PPN.TabIndex = 66
        '
        'Lbl_Res_Parcels
        '
        Me.Lbl_Res_Parcels.AutoSize = True
        Me.Lbl_Res_Parcels.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Res_Parcels.Location = New System.Drawing.Point(343, 155)
        Me.Lbl_Res_Parcels.Name = "Lbl_Res_Parcels"
        Me.Lbl_Res_Parcels.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Res_Parcels.TabIndex = 67
        '
        'Lbl_Com_Parcels
        '
        Me.Lbl_Com_Parcels.AutoSize = True
        Me.Lbl_Com_Parcels.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Com_Parcels.Location = New System.Drawing.Point(555, 155)
        Me.Lbl_Com_Parcels.Name = "Lbl_Com_Parcels"
        Me.Lbl_Com_Parcels.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Com_Parcels.TabIndex = 68
        '
        'Lbl_Start
        '
        Me.Lbl_Start.AutoSize = True
        Me.Lbl_Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Start.Location = New System.Drawing.Point(146, 99)
        Me.Lbl_Start.Name = "Lbl_Start"
        Me.Lbl_Start.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Start.TabIndex = 69
        '
        'Lbl_Finish
        '
        Me.Lbl_Finish.AutoSize = True
        Me.Lbl_Finish.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Finish.Location = New System.Drawing.Point(146, 127)
        Me.Lbl_Finish.Name = "Lbl_Finish"
        Me.Lbl_Finish.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Finish.TabIndex = 70
        '
        'Lbl_Max_PPN
        '
        Me.Lbl_Max_PPN.AutoSize = True
        Me.Lbl_Max_PPN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Max_PPN.Location = New System.Drawing.Point(555, 99)
        Me.Lbl_Max_PPN.Name = "Lbl_Max_PPN"
        Me.Lbl_Max_PPN.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Max_PPN.TabIndex = 71
        '
        'Lbl_Max_Base_Rcds
        '
        Me.Lbl_Max_Base_Rcds.AutoSize = True
        Me.Lbl_Max_Base_Rcds.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Max_Base_Rcds.Location = New System.Drawing.Point(555, 127)
        Me.Lbl_Max_Base_Rcds.Name = "Lbl_Max_Base_Rcds"
        Me.Lbl_Max_Base_Rcds.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Max_Base_Rcds.TabIndex = 73
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(447, 127)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(106, 16)
        Me.Label13.TabIndex = 72
        Me.Label13.Text = "Max Base Rcds:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(195, 212)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 16)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "GIS"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(245, 212)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 16)
        Me.Label14.TabIndex = 75
        Me.Label14.Text = "HPGL"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(318, 212)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 16)
        Me.Label15.TabIndex = 76
        Me.Label15.Text = "Picture"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(388, 212)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 16)
        Me.Label16.TabIndex = 77
        Me.Label16.Text = "Sketch"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(464, 212)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 16)
        Me.Label17.TabIndex = 78
        Me.Label17.Text = "Snap"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(15, 238)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(86, 16)
        Me.Label19.TabIndex = 80
        Me.Label19.Text = "Files Missing"
        '
        'Lbl_Files_Missing1
        '
        Me.Lbl_Files_Missing1.AutoSize = True
        Me.Lbl_Files_Missing1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Files_Missing1.Location = New System.Drawing.Point(188, 238)
        Me.Lbl_Files_Missing1.Name = "Lbl_Files_Missing1"
        Me.Lbl_Files_Missing1.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Files_Missing1.TabIndex = 81
        Me.Lbl_Files_Missing1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_Files_Missing2
        '
        Me.Lbl_Files_Missing2.AutoSize = True
        Me.Lbl_Files_Missing2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Files_Missing2.Location = New System.Drawing.Point(247, 238)
        Me.Lbl_Files_Missing2.Name = "Lbl_Files_Missing2"
        Me.Lbl_Files_Missing2.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Files_Missing2.TabIndex = 82
        Me.Lbl_Files_Missing2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_Files_Missing3
        '
        Me.Lbl_Files_Missing3.AutoSize = True
        Me.Lbl_Files_Missing3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Files_Missing3.Location = New System.Drawing.Point(325, 238)
        Me.Lbl_Files_Missing3.Name = "Lbl_Files_Missing3"
        Me.Lbl_Files_Missing3.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Files_Missing3.TabIndex = 83
        Me.Lbl_Files_Missing3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_Files_Missing4
        '
        Me.Lbl_Files_Missing4.AutoSize = True
        Me.Lbl_Files_Missing4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Files_Missing4.Location = New System.Drawing.Point(393, 238)
        Me.Lbl_Files_Missing4.Name = "Lbl_Files_Missing4"
        Me.Lbl_Files_Missing4.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Files_Missing4.TabIndex = 84
        Me.Lbl_Files_Missing4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_Files_Missing5
        '
        Me.Lbl_Files_Missing5.AutoSize = True
        Me.Lbl_Files_Missing5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Files_Missing5.Location = New System.Drawing.Point(466, 238)
        Me.Lbl_Files_Missing5.Name = "Lbl_Files_Missing5"
        Me.Lbl_Files_Missing5.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Files_Missing5.TabIndex = 85
        Me.Lbl_Files_Missing5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(15, 275)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(464, 16)
        Me.Label20.TabIndex = 87
        Me.Label20.Text = "Missing graphic file detail is in MISSING.TXT, in the corresponding directories"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(315, 187)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(62, 16)
        Me.Label21.TabIndex = 88
        Me.Label21.Text = "Directory"
        '
        'Form10
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Lbl_Files_Missing5)
        Me.Controls.Add(Me.Lbl_Files_Missing4)
        Me.Controls.Add(Me.Lbl_Files_Missing3)
        Me.Controls.Add(Me.Lbl_Files_Missing2)
        Me.Controls.Add(Me.Lbl_Files_Missing1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Lbl_Max_Base_Rcds)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Lbl_Max_PPN)
        Me.Controls.Add(Me.Lbl_Finish)
        Me.Controls.Add(Me.Lbl_Start)
        Me.Controls.Add(Me.Lbl_Com_Parcels)
        Me.Controls.Add(Me.Lbl_Res_Parcels)
        Me.Controls.Add(Me.Lbl_Processing_PPN)
        Me.Controls.Add(Me.Lbl_Next_PPN)
        Me.Controls.Add(Me.Lbl_Last_PPN_Used)
        Me.Controls.Add(Me.Lbl_First_PPN_Used)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Start)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Quit)
        Me.Name = "Form10"
        Me.Text = "Univers 925"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Lbl_First_PPN_Used As System.Windows.Forms.Label
    Friend WithEvents Lbl_Last_PPN_Used As System.Windows.Forms.Label
    Friend WithEvents Lbl_Next_PPN As System.Windows.Forms.Label
    Friend WithEvents Lbl_Processing_PPN As System.Windows.Forms.Label
    Friend WithEvents Lbl_Res_Parcels As System.Windows.Forms.Label
    Friend WithEvents Lbl_Com_Parcels As System.Windows.Forms.Label
    Friend WithEvents Lbl_Start As System.Windows.Forms.Label
    Friend WithEvents Lbl_Finish As System.Windows.Forms.Label
    Friend WithEvents Lbl_Max_PPN As System.Windows.Forms.Label
    Friend WithEvents Lbl_Max_Base_Rcds As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Files_Missing1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Files_Missing2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Files_Missing3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Files_Missing4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Files_Missing5 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
End Class
