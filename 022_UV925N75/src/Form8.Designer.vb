Partial Class Form8
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button_Quit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Lbl_First_PPN_Used = New System.Windows.Forms.Label()
        Me.Lbl_Last_PPN_Used = New System.Windows.Forms.Label()
        Me.Lbl_Next_PPN = New System.Windows.Forms.Label()
        Me.Lbl_Processing_PPN = New System.Windows.Forms.Label()
        Me.Lbl_Res_Parcels = New System.Windows.Forms.Label()
        Me.Lbl_Com_Parcels = New System.Windows.Forms.Label()
        Me.Lbl_Start = New System.Windows.Forms.Label()
        Me.Lbl_Finish = New System.Windows.Forms.Label()
        Me.Lbl_Max_PPN = New System.Windows.Forms.Label()
        Me.Lbl_Max_Base_Rcds = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount1 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount2 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount3 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount4 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount5 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidSubCardCount6 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidLCI = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound6 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound5 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound4 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound3 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound2 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound1 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound10 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound9 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound8 = New System.Windows.Forms.Label()
        Me.Lbl_RecordNotFound7 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr10 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr9 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr8 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr7 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr6 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr5 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr4 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr3 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr2 = New System.Windows.Forms.Label()
        Me.Lbl_InvalidRecordAddr1 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN10 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN9 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN8 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN7 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN6 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN5 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN4 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN3 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN2 = New System.Windows.Forms.Label()
        Me.Lbl_WrongPPN1 = New System.Windows.Forms.Label()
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
        Me.Label1.Location = New System.Drawing.Point(217, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 24)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Database Check"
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
        Me.Label12.Location = New System.Drawing.Point(173, 203)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 16)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "Land"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(223, 203)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(61, 16)
        Me.Label14.TabIndex = 75
        Me.Label14.Text = "ResBldg"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(296, 203)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 16)
        Me.Label15.TabIndex = 76
        Me.Label15.Text = "ResOby"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(366, 203)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 16)
        Me.Label16.TabIndex = 77
        Me.Label16.Text = "ComBldg"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(442, 203)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(61, 16)
        Me.Label17.TabIndex = 78
        Me.Label17.Text = "ComOby"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(515, 203)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(57, 16)
        Me.Label18.TabIndex = 79
        Me.Label18.Text = "MaxSub"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(15, 229)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(119, 16)
        Me.Label19.TabIndex = 80
        Me.Label19.Text = "Invalid card counts"
        '
        'Lbl_InvalidSubCardCount1
        '
        Me.Lbl_InvalidSubCardCount1.AutoSize = True
        Me.Lbl_InvalidSubCardCount1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount1.Location = New System.Drawing.Point(174, 229)
        Me.Lbl_InvalidSubCardCount1.Name = "Lbl_InvalidSubCardCount1"
        Me.Lbl_InvalidSubCardCount1.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount1.TabIndex = 81
        Me.Lbl_InvalidSubCardCount1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidSubCardCount2
        '
        Me.Lbl_InvalidSubCardCount2.AutoSize = True
        Me.Lbl_InvalidSubCardCount2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount2.Location = New System.Drawing.Point(247, 229)
        Me.Lbl_InvalidSubCardCount2.Name = "Lbl_InvalidSubCardCount2"
        Me.Lbl_InvalidSubCardCount2.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount2.TabIndex = 82
        Me.Lbl_InvalidSubCardCount2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidSubCardCount3
        '
        Me.Lbl_InvalidSubCardCount3.AutoSize = True
        Me.Lbl_InvalidSubCardCount3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount3.Location = New System.Drawing.Point(317, 229)
        Me.Lbl_InvalidSubCardCount3.Name = "Lbl_InvalidSubCardCount3"
        Me.Lbl_InvalidSubCardCount3.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount3.TabIndex = 83
        Me.Lbl_InvalidSubCardCount3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidSubCardCount4
        '
        Me.Lbl_InvalidSubCardCount4.AutoSize = True
        Me.Lbl_InvalidSubCardCount4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount4.Location = New System.Drawing.Point(393, 229)
        Me.Lbl_InvalidSubCardCount4.Name = "Lbl_InvalidSubCardCount4"
        Me.Lbl_InvalidSubCardCount4.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount4.TabIndex = 84
        Me.Lbl_InvalidSubCardCount4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidSubCardCount5
        '
        Me.Lbl_InvalidSubCardCount5.AutoSize = True
        Me.Lbl_InvalidSubCardCount5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount5.Location = New System.Drawing.Point(466, 229)
        Me.Lbl_InvalidSubCardCount5.Name = "Lbl_InvalidSubCardCount5"
        Me.Lbl_InvalidSubCardCount5.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount5.TabIndex = 85
        Me.Lbl_InvalidSubCardCount5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidSubCardCount6
        '
        Me.Lbl_InvalidSubCardCount6.AutoSize = True
        Me.Lbl_InvalidSubCardCount6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidSubCardCount6.Location = New System.Drawing.Point(535, 229)
        Me.Lbl_InvalidSubCardCount6.Name = "Lbl_InvalidSubCardCount6"
        Me.Lbl_InvalidSubCardCount6.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidSubCardCount6.TabIndex = 86
        Me.Lbl_InvalidSubCardCount6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(16, 284)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 16)
        Me.Label20.TabIndex = 87
        Me.Label20.Text = "Invalid LCI"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(15, 373)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(110, 16)
        Me.Label21.TabIndex = 88
        Me.Label21.Text = "Record not found"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(16, 409)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(120, 16)
        Me.Label22.TabIndex = 89
        Me.Label22.Text = "Invalid record addr"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(15, 445)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(79, 16)
        Me.Label23.TabIndex = 90
        Me.Label23.Text = "Wrong PPN"
        '
        'Lbl_InvalidLCI
        '
        Me.Lbl_InvalidLCI.AutoSize = True
        Me.Lbl_InvalidLCI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidLCI.Location = New System.Drawing.Point(173, 284)
        Me.Lbl_InvalidLCI.Name = "Lbl_InvalidLCI"
        Me.Lbl_InvalidLCI.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidLCI.TabIndex = 91
        Me.Lbl_InvalidLCI.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(149, 342)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(15, 16)
        Me.Label24.TabIndex = 92
        Me.Label24.Text = "1"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(193, 342)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(15, 16)
        Me.Label25.TabIndex = 93
        Me.Label25.Text = "2"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(237, 342)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(15, 16)
        Me.Label26.TabIndex = 94
        Me.Label26.Text = "3"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(281, 342)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(15, 16)
        Me.Label27.TabIndex = 95
        Me.Label27.Text = "4"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(325, 342)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(15, 16)
        Me.Label28.TabIndex = 96
        Me.Label28.Text = "5"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(368, 342)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(15, 16)
        Me.Label29.TabIndex = 97
        Me.Label29.Text = "6"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(412, 342)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(15, 16)
        Me.Label30.TabIndex = 98
        Me.Label30.Text = "7"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(456, 342)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(15, 16)
        Me.Label31.TabIndex = 99
        Me.Label31.Text = "8"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(499, 342)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(15, 16)
        Me.Label32.TabIndex = 100
        Me.Label32.Text = "9"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(543, 342)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(22, 16)
        Me.Label33.TabIndex = 101
        Me.Label33.Text = "10"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(330, 325)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(37, 16)
        Me.Label34.TabIndex = 102
        Me.Label34.Text = "Card"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(147, 329)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(415, 13)
        Me.Label35.TabIndex = 103
        Me.Label35.Text = "____________________________________________________________________"
        '
        'Lbl_RecordNotFound6
        '
        Me.Lbl_RecordNotFound6.AutoSize = True
        Me.Lbl_RecordNotFound6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound6.Location = New System.Drawing.Point(370, 373)
        Me.Lbl_RecordNotFound6.Name = "Lbl_RecordNotFound6"
        Me.Lbl_RecordNotFound6.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound6.TabIndex = 109
        Me.Lbl_RecordNotFound6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound5
        '
        Me.Lbl_RecordNotFound5.AutoSize = True
        Me.Lbl_RecordNotFound5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound5.Location = New System.Drawing.Point(326, 373)
        Me.Lbl_RecordNotFound5.Name = "Lbl_RecordNotFound5"
        Me.Lbl_RecordNotFound5.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound5.TabIndex = 108
        Me.Lbl_RecordNotFound5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound4
        '
        Me.Lbl_RecordNotFound4.AutoSize = True
        Me.Lbl_RecordNotFound4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound4.Location = New System.Drawing.Point(282, 373)
        Me.Lbl_RecordNotFound4.Name = "Lbl_RecordNotFound4"
        Me.Lbl_RecordNotFound4.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound4.TabIndex = 107
        Me.Lbl_RecordNotFound4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound3
        '
        Me.Lbl_RecordNotFound3.AutoSize = True
        Me.Lbl_RecordNotFound3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound3.Location = New System.Drawing.Point(238, 373)
        Me.Lbl_RecordNotFound3.Name = "Lbl_RecordNotFound3"
        Me.Lbl_RecordNotFound3.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound3.TabIndex = 106
        Me.Lbl_RecordNotFound3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound2
        '
        Me.Lbl_RecordNotFound2.AutoSize = True
        Me.Lbl_RecordNotFound2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound2.Location = New System.Drawing.Point(194, 373)
        Me.Lbl_RecordNotFound2.Name = "Lbl_RecordNotFound2"
        Me.Lbl_RecordNotFound2.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound2.TabIndex = 105
        Me.Lbl_RecordNotFound2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound1
        '
        Me.Lbl_RecordNotFound1.AutoSize = True
        Me.Lbl_RecordNotFound1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Lbl_RecordNotFound1.Location = New System.Drawing.Point(150, 373)
        Me.Lbl_RecordNotFound1.Name = "Lbl_RecordNotFound1"
        Me.Lbl_RecordNotFound1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl_RecordNotFound1.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound1.TabIndex = 104
        Me.Lbl_RecordNotFound1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Lbl_RecordNotFound10
        '
        Me.Lbl_RecordNotFound10.AutoSize = True
        Me.Lbl_RecordNotFound10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound10.Location = New System.Drawing.Point(546, 373)
        Me.Lbl_RecordNotFound10.Name = "Lbl_RecordNotFound10"
        Me.Lbl_RecordNotFound10.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound10.TabIndex = 113
        Me.Lbl_RecordNotFound10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound9
        '
        Me.Lbl_RecordNotFound9.AutoSize = True
        Me.Lbl_RecordNotFound9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound9.Location = New System.Drawing.Point(502, 373)
        Me.Lbl_RecordNotFound9.Name = "Lbl_RecordNotFound9"
        Me.Lbl_RecordNotFound9.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound9.TabIndex = 112
        Me.Lbl_RecordNotFound9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound8
        '
        Me.Lbl_RecordNotFound8.AutoSize = True
        Me.Lbl_RecordNotFound8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound8.Location = New System.Drawing.Point(458, 373)
        Me.Lbl_RecordNotFound8.Name = "Lbl_RecordNotFound8"
        Me.Lbl_RecordNotFound8.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound8.TabIndex = 111
        Me.Lbl_RecordNotFound8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_RecordNotFound7
        '
        Me.Lbl_RecordNotFound7.AutoSize = True
        Me.Lbl_RecordNotFound7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RecordNotFound7.Location = New System.Drawing.Point(414, 373)
        Me.Lbl_RecordNotFound7.Name = "Lbl_RecordNotFound7"
        Me.Lbl_RecordNotFound7.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_RecordNotFound7.TabIndex = 110
        Me.Lbl_RecordNotFound7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr10
        '
        Me.Lbl_InvalidRecordAddr10.AutoSize = True
        Me.Lbl_InvalidRecordAddr10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr10.Location = New System.Drawing.Point(546, 409)
        Me.Lbl_InvalidRecordAddr10.Name = "Lbl_InvalidRecordAddr10"
        Me.Lbl_InvalidRecordAddr10.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr10.TabIndex = 123
        Me.Lbl_InvalidRecordAddr10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr9
        '
        Me.Lbl_InvalidRecordAddr9.AutoSize = True
        Me.Lbl_InvalidRecordAddr9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr9.Location = New System.Drawing.Point(502, 409)
        Me.Lbl_InvalidRecordAddr9.Name = "Lbl_InvalidRecordAddr9"
        Me.Lbl_InvalidRecordAddr9.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr9.TabIndex = 122
        Me.Lbl_InvalidRecordAddr9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr8
        '
        Me.Lbl_InvalidRecordAddr8.AutoSize = True
        Me.Lbl_InvalidRecordAddr8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr8.Location = New System.Drawing.Point(458, 409)
        Me.Lbl_InvalidRecordAddr8.Name = "Lbl_InvalidRecordAddr8"
        Me.Lbl_InvalidRecordAddr8.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr8.TabIndex = 121
        Me.Lbl_InvalidRecordAddr8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr7
        '
        Me.Lbl_InvalidRecordAddr7.AutoSize = True
        Me.Lbl_InvalidRecordAddr7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr7.Location = New System.Drawing.Point(414, 409)
        Me.Lbl_InvalidRecordAddr7.Name = "Lbl_InvalidRecordAddr7"
        Me.Lbl_InvalidRecordAddr7.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr7.TabIndex = 120
        Me.Lbl_InvalidRecordAddr7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr6
        '
        Me.Lbl_InvalidRecordAddr6.AutoSize = True
        Me.Lbl_InvalidRecordAddr6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr6.Location = New System.Drawing.Point(370, 409)
        Me.Lbl_InvalidRecordAddr6.Name = "Lbl_InvalidRecordAddr6"
        Me.Lbl_InvalidRecordAddr6.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr6.TabIndex = 119
        Me.Lbl_InvalidRecordAddr6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr5
        '
        Me.Lbl_InvalidRecordAddr5.AutoSize = True
        Me.Lbl_InvalidRecordAddr5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr5.Location = New System.Drawing.Point(326, 409)
        Me.Lbl_InvalidRecordAddr5.Name = "Lbl_InvalidRecordAddr5"
        Me.Lbl_InvalidRecordAddr5.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr5.TabIndex = 118
        Me.Lbl_InvalidRecordAddr5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr4
        '
        Me.Lbl_InvalidRecordAddr4.AutoSize = True
        Me.Lbl_InvalidRecordAddr4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr4.Location = New System.Drawing.Point(282, 409)
        Me.Lbl_InvalidRecordAddr4.Name = "Lbl_InvalidRecordAddr4"
        Me.Lbl_InvalidRecordAddr4.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr4.TabIndex = 117
        Me.Lbl_InvalidRecordAddr4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr3
        '
        Me.Lbl_InvalidRecordAddr3.AutoSize = True
        Me.Lbl_InvalidRecordAddr3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr3.Location = New System.Drawing.Point(238, 409)
        Me.Lbl_InvalidRecordAddr3.Name = "Lbl_InvalidRecordAddr3"
        Me.Lbl_InvalidRecordAddr3.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr3.TabIndex = 116
        Me.Lbl_InvalidRecordAddr3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr2
        '
        Me.Lbl_InvalidRecordAddr2.AutoSize = True
        Me.Lbl_InvalidRecordAddr2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr2.Location = New System.Drawing.Point(194, 409)
        Me.Lbl_InvalidRecordAddr2.Name = "Lbl_InvalidRecordAddr2"
        Me.Lbl_InvalidRecordAddr2.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr2.TabIndex = 115
        Me.Lbl_InvalidRecordAddr2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_InvalidRecordAddr1
        '
        Me.Lbl_InvalidRecordAddr1.AutoSize = True
        Me.Lbl_InvalidRecordAddr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_InvalidRecordAddr1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lbl_InvalidRecordAddr1.Location = New System.Drawing.Point(150, 409)
        Me.Lbl_InvalidRecordAddr1.Name = "Lbl_InvalidRecordAddr1"
        Me.Lbl_InvalidRecordAddr1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Lbl_InvalidRecordAddr1.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_InvalidRecordAddr1.TabIndex = 114
        Me.Lbl_InvalidRecordAddr1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN10
        '
        Me.Lbl_WrongPPN10.AutoSize = True
        Me.Lbl_WrongPPN10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN10.Location = New System.Drawing.Point(546, 445)
        Me.Lbl_WrongPPN10.Name = "Lbl_WrongPPN10"
        Me.Lbl_WrongPPN10.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN10.TabIndex = 133
        Me.Lbl_WrongPPN10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN9
        '
        Me.Lbl_WrongPPN9.AutoSize = True
        Me.Lbl_WrongPPN9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN9.Location = New System.Drawing.Point(502, 445)
        Me.Lbl_WrongPPN9.Name = "Lbl_WrongPPN9"
        Me.Lbl_WrongPPN9.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN9.TabIndex = 132
        Me.Lbl_WrongPPN9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN8
        '
        Me.Lbl_WrongPPN8.AutoSize = True
        Me.Lbl_WrongPPN8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN8.Location = New System.Drawing.Point(458, 445)
        Me.Lbl_WrongPPN8.Name = "Lbl_WrongPPN8"
        Me.Lbl_WrongPPN8.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN8.TabIndex = 131
        Me.Lbl_WrongPPN8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN7
        '
        Me.Lbl_WrongPPN7.AutoSize = True
        Me.Lbl_WrongPPN7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN7.Location = New System.Drawing.Point(414, 445)
        Me.Lbl_WrongPPN7.Name = "Lbl_WrongPPN7"
        Me.Lbl_WrongPPN7.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN7.TabIndex = 130
        Me.Lbl_WrongPPN7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN6
        '
        Me.Lbl_WrongPPN6.AutoSize = True
        Me.Lbl_WrongPPN6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN6.Location = New System.Drawing.Point(370, 445)
        Me.Lbl_WrongPPN6.Name = "Lbl_WrongPPN6"
        Me.Lbl_WrongPPN6.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN6.TabIndex = 129
        Me.Lbl_WrongPPN6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN5
        '
        Me.Lbl_WrongPPN5.AutoSize = True
        Me.Lbl_WrongPPN5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN5.Location = New System.Drawing.Point(326, 445)
        Me.Lbl_WrongPPN5.Name = "Lbl_WrongPPN5"
        Me.Lbl_WrongPPN5.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN5.TabIndex = 128
        Me.Lbl_WrongPPN5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN4
        '
        Me.Lbl_WrongPPN4.AutoSize = True
        Me.Lbl_WrongPPN4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN4.Location = New System.Drawing.Point(282, 445)
        Me.Lbl_WrongPPN4.Name = "Lbl_WrongPPN4"
        Me.Lbl_WrongPPN4.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN4.TabIndex = 127
        Me.Lbl_WrongPPN4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN3
        '
        Me.Lbl_WrongPPN3.AutoSize = True
        Me.Lbl_WrongPPN3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN3.Location = New System.Drawing.Point(238, 445)
        Me.Lbl_WrongPPN3.Name = "Lbl_WrongPPN3"
        Me.Lbl_WrongPPN3.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN3.TabIndex = 126
        Me.Lbl_WrongPPN3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN2
        '
        Me.Lbl_WrongPPN2.AutoSize = True
        Me.Lbl_WrongPPN2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN2.Location = New System.Drawing.Point(194, 445)
        Me.Lbl_WrongPPN2.Name = "Lbl_WrongPPN2"
        Me.Lbl_WrongPPN2.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN2.TabIndex = 125
        Me.Lbl_WrongPPN2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_WrongPPN1
        '
        Me.Lbl_WrongPPN1.AutoSize = True
        Me.Lbl_WrongPPN1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_WrongPPN1.Location = New System.Drawing.Point(150, 445)
        Me.Lbl_WrongPPN1.Name = "Lbl_WrongPPN1"
        Me.Lbl_WrongPPN1.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_WrongPPN1.TabIndex = 124
        Me.Lbl_WrongPPN1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Form8
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lbl_WrongPPN10)
        Me.Controls.Add(Me.Lbl_WrongPPN9)
        Me.Controls.Add(Me.Lbl_WrongPPN8)
        Me.Controls.Add(Me.Lbl_WrongPPN7)
        Me.Controls.Add(Me.Lbl_WrongPPN6)
        Me.Controls.Add(Me.Lbl_WrongPPN5)
        Me.Controls.Add(Me.Lbl_WrongPPN4)
        Me.Controls.Add(Me.Lbl_WrongPPN3)
        Me.Controls.Add(Me.Lbl_WrongPPN2)
        Me.Controls.Add(Me.Lbl_WrongPPN1)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr10)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr9)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr8)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr7)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr6)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr5)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr4)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr3)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr2)
        Me.Controls.Add(Me.Lbl_InvalidRecordAddr1)
        Me.Controls.Add(Me.Lbl_RecordNotFound10)
        Me.Controls.Add(Me.Lbl_RecordNotFound9)
        Me.Controls.Add(Me.Lbl_RecordNotFound8)
        Me.Controls.Add(Me.Lbl_RecordNotFound7)
        Me.Controls.Add(Me.Lbl_RecordNotFound6)
        Me.Controls.Add(Me.Lbl_RecordNotFound5)
        Me.Controls.Add(Me.Lbl_RecordNotFound4)
        Me.Controls.Add(Me.Lbl_RecordNotFound3)
        Me.Controls.Add(Me.Lbl_RecordNotFound2)
        Me.Controls.Add(Me.Lbl_RecordNotFound1)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Lbl_InvalidLCI)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount6)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount5)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount4)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount3)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount2)
        Me.Controls.Add(Me.Lbl_InvalidSubCardCount1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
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
        Me.Name = "Form8"
        Me.Text = "Univers 925"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
