' Runs a comparable-sales search for one subject, reports it, and then fetches the next subject
' record. Do_While scans either the subject's neighborhood group or every sale record. When the
' group yields a CL_COMP under ten, it widens to the other groups in wrap-around order. It passes
' each sale that SubjectCheck keeps to compdist and sortdist, shows or prints the result,
' optionally writes estimates back through Process_Update, and calls SelFil for the next subject.
' Cmd_Display maintains the 80-by-24 text image in disp_line that every status message goes
' through, while Load_Parms and Minkowski turn a packed parameter record into the PARM strings the
' search reads. The methods share form-level fields such as FFP, PARM, the cluster counters and
' the Abort, EOFile and Exitrun flags, which end the run.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Collection
Imports Microsoft.VisualBasic.FileSystem
Imports System.Drawing
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'live_database_updates
   
#End Region 'Do not update the form editor's generated code after this line Declarations

#Region "Do_While"

    ''' <summary>
    ''' Handles one subject per call and sets Exitrun to -1 when Abort or EOFile is raised or the
    ''' user cancels. sender and e are passed to the print routines, and e.HasMorePages is set
    ''' late-bound, so when printing, e must be a print-page event argument.
    ''' </summary>
    Public Sub Do_While(ByVal sender As Object, ByVal e As Object)
        Dim n As Integer, N2 As Long
        Dim Key As String

        Try

            MoveData()

            For n = 1 To 10
                ' Each of the ten distance slots starts at 1e10 before any sale is measured, so no
                ' value from the previous subject remains in S_DIST(1..10).
                S_DIST(n) = 10000000000.0
            Next
600:
            ' Looks for the group whose NbhdGrp(0), after Get_Nbhd_Group, equals FFP(4). If none
            ' matches, CUR_CLUST stays 0 and the whole-file search below runs instead.
            If CLUST_FLG <> 0 Then
                CUR_CLUST = 0
                For n = 1 To TOT_CLUST
                    Get_Nbhd_Group(n)
                    If FFP(4) = NbhdGrp(0) Then
                        CUR_CLUST = n
                        Exit For
                    End If

                    SAV_CSR = CSRLIN
                    ACTIV_FLG = Not ACTIV_FLG
                Next n
            End If
            SingleNbhdGrp = 0
            ' Comparison binds tighter than And, so this reads CLUST_FLG And (CUR_CLUST > 0),
            ' which holds only when clustering is on and a group was found.
            If CLUST_FLG And CUR_CLUST > 0 Then
                If Not Printer Then
                    row_value = 24
                    col_value = 37
                    display_string = "Searching NG\" & VB.Str(CUR_CLUST) & "\"
                    Cmd_Display()
                End If
                ' No new Get_Nbhd_Group call is made here. The search loop exits right after the
                ' call for CUR_CLUST, so CL_NDX and CL_NO are read as that call left them.
                CL_START = Val(CL_NDX)
                CL_ITER = Val(CL_NO)
                CL_COMP = 0
620:
                For N2 = 1 To CL_ITER
                    SAV_CSR = CSRLIN
                    ACTIV_FLG = Not ACTIV_FLG
                    row_value = SAV_CSR
                    col_value = 1
                    ' Seek positions are 1-based, and the N2-th member entry sits at zero-based
                    ' slot CL_START + N2 - 2 past a nbhd_rcd_lgth-byte lead-in. With
                    ' file14_rcd_len 4, nbhd_rcd_lgth 100, CL_START 3 and N2 1, the position is
                    ' 4*2+100+1 = 109.
                    VB.FileSystem.Seek(14, file14_rcd_len * (CL_START + N2 - 2) + nbhd_rcd_lgth + 1)
                    ' FileGet reads as many characters as the string already holds, so the four
                    ' spaces set the key's width.
                    Key = Space(4)
                    VB.FileSystem.FileGet(14, Key)

                    If VB.Len(Key) <> 0 Then
                        SALE_REC = Form1.rtn.Convert_String_to_True_Integer(Key)
                        ' The key is a 1-based sale record number in file 15, so record 7 starts
                        ' at byte 6*file15_rcd_len + 1.
                        VB.FileSystem.Seek(15, file15_rcd_len * (Val(SALE_REC) - 1) + 1)
                        Get_Sales_Set_Data()
                        If SubjectCheck(FFP) <> 0 Then
                            compdist()
                            sortdist()
                        End If
                    End If
                Next N2

630:
                ' CL_COMP is zeroed before the group scan and read only here. At 10 or more the
                ' search stays in the subject's own group, and SingleNbhdGrp records that for the
                ' header and status text.
                If CL_COMP >= 10 Then
                    SingleNbhdGrp = -1
                Else
                    ' Visits the other groups in wrap-around order and stops on returning to the
                    ' starting group. With TOT_CLUST 5 and CUR_CLUST 4 the order is 5, 1, 2, 3;
                    ' with a single group the loop body never runs.
                    CL_STOP = CUR_CLUST
                    CUR_CLUST = CUR_CLUST + 1
                    If CUR_CLUST > TOT_CLUST Then
                        CUR_CLUST = 1
                    End If
                    If CUR_CLUST <> CL_STOP And Printer = -1 Then
                        display_string = "Searching Outside of Neighborhood Group..."
                        Cmd_Display()
                    End If
640:
                    Do While CUR_CLUST <> CL_STOP
                        If Printer Then
                        Else
                            row_value = 24
                            col_value = 46
                            display_string = "\    \" & VB.Str(CUR_CLUST)
                            Cmd_Display()
                        End If

                        Get_Nbhd_Group(CUR_CLUST)
                        CL_START = Val(CL_NDX)
                        CL_ITER = Val(CL_NO)
650:
                        ' Every other group is scanned in full, and CL_COMP is not tested between
                        ' groups.
                        For N2 = 1 To CL_ITER
651:
                            SAV_CSR = CSRLIN
652:
                            SAV_COL = POS(0)
654:
                            ACTIV_FLG = Not ACTIV_FLG
                            row_value = SAV_CSR
                            col_value = SAV_COL
                            VB.FileSystem.Seek(14, file14_rcd_len * (CL_START + N2 - 2) + nbhd_rcd_lgth + 1)
                            Key = Space(4)
                            VB.FileSystem.FileGet(14, Key)
                            SALE_REC = Form1.rtn.Convert_String_to_True_Integer(Key)
                            VB.FileSystem.Seek(15, file15_rcd_len * (Val(SALE_REC) - 1) + 1)
                            Get_Sales_Set_Data()
658:

659:
641:
                            If SubjectCheck(FFP) <> 0 Then
642:
                                compdist()
643:
                                sortdist()
                            End If
                        Next N2
644:
                        CUR_CLUST = CUR_CLUST + 1
                        If CUR_CLUST > TOT_CLUST Then
                            CUR_CLUST = 1
                        End If
645:
                    Loop
                    If Printer Then
                        Cmd_Display()
                    End If
                End If
            Else
                If Printer Then
                Else
                    row_value = 24
                    col_value = 37
                    display_string = "Searching File"
                    Cmd_Display()
                End If
                ' Record 1 is the header, which the count includes, so the sales are records 2 on.
                For N2 = 2 To NO_SALES
                    SAV_CSR = CSRLIN
                    ACTIV_FLG = Not ACTIV_FLG
                    row_value = SAV_CSR
                    col_value = 1
                    VB.FileSystem.Seek(15, file15_rcd_len * (N2 - 1) + 1)
                    Get_Sales_Set_Data()

                    If SubjectCheck(FFP) <> 0 Then
                        compdist()
                        sortdist()
                    End If
                Next
            End If

            SAV_CSR = CSRLIN
            row_value = 25
            col_value = 1
            display_string = " "
            Cmd_Display()
            row_value = SAV_CSR
            col_value = 1
700:

            ' NO_COMP comes from PARM(15), which Load_Parms fills from byte 14 of the parameter
            ' record.
            NO_COMP = Val(PARM(15))
            If Printer Then
                If SingleNbhdGrp Then
                    ' CL_ITER here is the member count of the subject's own group, because the
                    ' outside search does not run when SingleNbhdGrp is set.
                    Hdr(2) = Hdr2temp & VB.Str(CL_ITER) & " sales in the neighborhood group were searched"
                Else
                    Hdr(2) = Hdr2temp & Space(11) & "All" & VB.Str(NO_SALES) & " sales were searched"
                End If

                ' Device 6 produces no output, and devices 5 and 7 share printdata2.
                Select Case Form4.ud_parm_output_device
                    Case 4
                        printdata1(sender, e)
                    Case 5
                        printdata2(sender, e)
                    Case 7
                        printdata2(sender, e)
                    Case 6

                End Select
            Else
                Select Case Form4.ud_parm_output_device
                    Case 0
                        dispdata1()
                    Case 1
                        dispdata2()
                    Case 2
                        dispdata3()
                End Select
            End If

            If WritMode Then

                ' PARM(5) with PARM(12) pick the card and factor that receive MKT_ESTIM, and
                ' PARM(6) with PARM(13) do the same for WGT_ESTIM. A zero in either value of a
                ' pair skips that write. Each value is rounded to two places, and WritFlg makes
                ' Process_Update run once after both writes.
                If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                    which_card = Val(PARM(5))
                    which_factor = Val(PARM(12))
                    update_live_data_text = RND100(MKT_ESTIM, 2).ToString
                    Update_Live_Data()
                    WritFlg = -1
                End If
                If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                    which_card = Val(PARM(6))
                    which_factor = Val(PARM(13))
                    update_live_data_text = RND100(WGT_ESTIM, 2).ToString
                    Update_Live_Data()
                    WritFlg = -1
                End If
                If WritFlg Then
                    Process_Update()
                End If
            End If

            ' NO_REC counts the subjects handled and appears in the end-of-run message.
            NO_REC = NO_REC + 1
            If PRT_ID And Printer Then
                display_string = "Rec:" & NO_REC & Space(17) & "Parcel: "
                Cmd_Display()
                display_string = Space(69)
                Cmd_Display()
            End If

800:
            ' At end of input or on abort, the top two screen rows are blanked before the record
            ' count is written at row 1, and Exitrun stops further fetching.
            If Abort Or EOFile Then
                If Not Printer Then
                    row_value = 1
                    col_value = 1
                    display_string = Space(80)
                    Cmd_Display()
                    row_value = 2
                    col_value = 1
                    display_string = Space(80)
                    Cmd_Display()
                    row_value = 1
                    col_value = 1
                End If
                display_string = "No. of Records:" & NO_REC & "  Start: "
                Cmd_Display()
                Exitrun = -1
            End If

900:
            If Not Exitrun Then
901:
                If WritFlg Then
903:
                    If Printer Then
904:
905:
                    Else
908:
                    End If
910:
                End If
913:

                ' Clears the card-1 flag byte of the selection line before SelFil fetches the next
                ' subject. Abort and EOFile are tested right after the call.
                Mid(temp_selfil_line, 123, 1) = Chr(0)
                Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)
                If EOFile = -1 Or Abort = -1 Then
                    If Printer Then
                        ' e is declared Object, so this assignment is late-bound. Any other
                        ' argument type throws here, and the Catch then shows the message.
                        e.HasMorePages = False
                    End If
                End If
916:
                ' WritFlg is reset on every pass, so a later subject writes back only if its own
                ' PARM pairs call for it.
                WritFlg = 0
                If WritMode Then
                End If
917:
            End If

918:

919:

920:

            If Not Printer And Not Exitrun Then
                row_value = 24
                col_value = 52
923:
                If SingleNbhdGrp Then
924:
                    display_string = "Searched NbhdGrp  "
                    Cmd_Display()
925:
                Else
926:
                    display_string = "Searched File     "
                    Cmd_Display()
927:
                End If

                ' Lets pending interface events, such as button clicks, run before PauseRpt is
                ' read.
                My.Application.DoEvents()

928:

                If PauseRpt Then
                    lbl_status.Text = "Status = PAUSED"
                    Button_Pause.Text = "Run"

                    ' Yes clears PauseRpt for continuous running. No keeps PauseRpt at -1, so this
                    ' prompt returns after the next subject. Cancel sets Exitrun and leaves at
                    ' once.
                    response = MsgBox("Press 'Yes' for Continuous mode, 'No' for Pause mode, or 'Cancel' to return to menu", MsgBoxStyle.YesNoCancel, "Select Mode")

                    If response = MsgBoxResult.Yes Then     'user pressed Yes button
                        PauseRpt = 0
                        paused = False
                        lbl_status.Text = "Status = RUNNING"
                        Button_Pause.Text = "Pause"
                        Me.Refresh()
                    ElseIf response = MsgBoxResult.No Then   'user pressed No button
                        PauseRpt = -1
                        paused = True
                        lbl_status.Text = "Status = RUNNING"
                        Button_Pause.Text = "Pause"
                    Else
                        'MsgBoxResult.Cancel is default case
                        processed_quit = True
                        lbl_status.Text = "Status = CANCELED"
                        Button_Pause.Text = "Cancel"
                        Button_Pause.Enabled = False
                        Exitrun = -1
                        Exit Sub

                    End If

945:
                End If
946:
            End If
947:
        Catch ex As Exception
            MsgBox("Do_While rtn failed: " & ex.ToString)
        End Try

    End Sub

#End Region 'Do not update the form editor's generated code after this line Do_While

#Region "Process_Update"

    ''' <summary>
    ''' Sends the pending live-data changes through Btrieve_Update, using the current selection's
    ''' key number and low value. An abort shows "Btrieve Abort", and any exception shows its text;
    ''' neither changes Do_While's own Abort or EOFile.
    ''' </summary>
    Public Sub Process_Update()
        Try
            ' The update reports into its own flags, so an abort or end of file from the last fetch
            ' still ends the run at Do_While's check after this.
            Dim update_abort As Integer = 0
            Dim update_eofile As Integer = 0


            ' The update buffer is 305 NUL characters. Only byte 123 carries the card-1 flag. It is
            ' its own line, so the run's selfil line keeps its criteria for the next fetch.
            Dim update_line As String = StrDup(305, Chr(0))

            ' Only card 1 sets the flag; any other which_card leaves every byte of the buffer NUL.
            If which_card = 1 Then
                Mid(update_line, 123, 1) = Chr(1)
            End If
            ' special for multicard update
            b_series_card_present = False

            Form1.rtn.Btrieve_Update(update_abort, update_eofile, Form1.u011_key_nr, Form1.u011_low_value, update_line, 1, b_series_card_present)

            If update_abort <> 0 Then
                MsgBox("Btrieve Abort")
                Exit Sub
            End If
            If update_eofile <> 0 Then
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Process_Update rtn failed: " & ex.ToString)

        End Try

    End Sub

#End Region 'Do not update the form editor's generated code after this line Process_Update

#Region "SubjectCheck"

    ''' <summary>
    ''' Returns 0 to reject a sale as the subject itself and -1 to keep it. When
    ''' Form4.ud_parm_reject_subject is n &gt; 0, the first n characters of PCL_ID(0) and FFP(1) are
    ''' compared without regard to case. With n = 6, "ab1234X" and "AB1234Y" match, so that sale is
    ''' rejected. A zero or negative setting keeps every sale, and the parameter hides the form
    ''' field of the same name.
    ''' </summary>
    Public Function SubjectCheck(ByVal FFP() As String) As Integer

        Dim n As Integer


        If Form4.ud_parm_reject_subject > 0 Then
            n = Form4.ud_parm_reject_subject
            If UCase(VB.Left(PCL_ID(0), n)) = UCase(VB.Left(FFP(1), n)) Then
                SubjectCheck = 0

            Else
                SubjectCheck = -1
            End If
            Exit Function
        Else

            SubjectCheck = -1
            Exit Function
        End If

    End Function


#End Region 'Do not update the form editor's generated code after this line SubjectCheck

#Region "UpdateCard9"

    Public Sub UpdateCard9()
        Try


        Catch ex As Exception
            MsgBox("UpdateCard9 rtn failed: " & ex.ToString)

        End Try
    End Sub

#End Region 'Do not update the form editor's generated code after this line UpdateCard9

#Region "Load_Parms"

    ''' <summary>
    ''' Decodes the parameter record Form2.univers_data(4) into PARM(1..25) display strings, one
    ''' byte or byte pair per field, overwriting the defaults set first. A Temp_Data shorter than 28
    ''' characters makes Mid return an empty string and Asc throw, so the Catch reports it and the
    ''' PARM values set so far remain.
    ''' </summary>
    Public Sub Load_Parms()
        Dim Temp_Data As String
        Dim n As Integer

        Try

            Temp_Data = Form2.univers_data(4) 'get screen image associates with this

            For n = 1 To 14
                PARM(n) = ""
            Next
            PARM(15) = "  4"
            PARM(16) = "No "
            PARM(17) = "999"
            PARM(18) = "Screen  (report format 1)"
            PARM(19) = "No "
            PARM(20) = "No "
            PARM(21) = "No "
            PARM(22) = "  2"
            PARM(23) = ""
            PARM(24) = "MKT Estimate"
            For n = 1 To 6
                ' Str puts a leading space before a positive number, so a byte value of 7 gives "
                ' 7" and 12 gives "12". The three-wide fields below work the same way, so 5
                ' becomes "  5".
                PARM(n) = VB.Right(" " & VB.Str(Asc(Mid(Temp_Data, n, 1))), 2)
            Next
            PARM(7) = VB.Right(" " & VB.Str(Asc(Mid(Temp_Data, 20, 1))), 2)
            For n = 7 To 12
                ' Bytes 7 to 12 go one slot higher, into PARM(8) to PARM(13), because PARM(7)
                ' comes from byte 20.
                PARM(n + 1) = VB.Right("  " & VB.Str(Asc(Mid(Temp_Data, n, 1))), 3)
            Next
            PARM(14) = VB.Right("  " & VB.Str(Asc(Mid(Temp_Data, 21, 1))), 3)
            PARM(15) = VB.Right("  " & VB.Str(Asc(Mid(Temp_Data, 14, 1))), 3)
            ' A zero in bytes 22-23 blanks PARM(23) and sets PARM(16) to "No "; any other value
            ' keeps the number and sets PARM(16) to "Yes".
            PARM(23) = VB.Right("  " & VB.Str(Form1.rtn.Convert_String_to_Integer(Mid(Temp_Data, 22, 2))).ToString, 3)
            If PARM(23) = "  0" Then
                PARM(16) = "No "
                PARM(23) = ""
            Else
                PARM(16) = "Yes"
            End If
            PARM(17) = LTrim(VB.Str(Form1.rtn.Convert_String_to_Integer(Mid(Temp_Data, 15, 2)).ToString))
            ' Byte 13 values 0 to 3 mean screen formats 1 to 4, and values from 4 up mean printer
            ' formats from 1. For example, 5 gives "Printer (report format 2)".
            n = Asc(Mid(Temp_Data, 13, 1))
            If n < 4 Then
                PARM(18) = "Screen  (report format" & VB.Str(n + 1) & ")"
            Else
                PARM(18) = "Printer (report format" & VB.Str(n - 3) & ")"
            End If
            If Asc(Mid(Temp_Data, 17, 1)) = 0 Then
                PARM(19) = "No "
            Else
                PARM(19) = "Yes"
            End If
            If Asc(Mid(Temp_Data, 18, 1)) = 0 Then
                PARM(20) = "No "
            Else
                PARM(20) = "Yes"
            End If
            If Asc(Mid(Temp_Data, 19, 1)) = 0 Then
                PARM(21) = "No "
            Else
                PARM(21) = "Yes"
            End If
            ' The raw three characters are passed to Minkowski, which labels them only when they
            ' are exactly "  1" or "  2".
            PARM(22) = Mid(Temp_Data, 24, 3)
            Minkowski()
            If Asc(Mid(Temp_Data, 27, 1)) = 0 Then
                PARM(24) = "MKT Estimate"
            Else
                PARM(24) = "MRA Estimate"
            End If
            ' Maps the byte into 1 to 12, with 0 becoming 12: 0 gives 12, 1 gives 1, 12 gives 12
            ' and 13 gives 1.
            PARM(25) = VB.Right(" " & VB.Str(((((Asc(Mid(Temp_Data, 28, 1))) + 11) Mod 12) + 1)), 2)

        Catch ex As Exception
            MsgBox("Load_Parms rtn failed: " & ex.ToString)

        End Try
    End Sub

#End Region 'Do not update the form editor's generated code after this line Load_Parms

#Region "Minkowski"

    ''' <summary>
    ''' Labels the distance exponent in PARM(22) from its first three characters and pads every
    ''' result to 16 characters, so the field width stays the same in each case.
    ''' </summary>
    Public Sub Minkowski()
        Dim Z As String

        Try
            Z = VB.Left(PARM(22), 3)

            Select Case Z
                Case "  1"
                    PARM(22) = "  1 (city block)"
                Case "  2"
                    PARM(22) = "  2 (Euclidean) "
                Case Else
                    PARM(22) = VB.Left(PARM(22), 3) & Space(13)
            End Select


        Catch ex As Exception
            MsgBox("Minkowski rtn failed: " & ex.ToString)

        End Try
    End Sub

#End Region 'Do not update the form editor's generated code after this line Minkowski

#Region "CMD_Display"

    ''' <summary>
    ''' Overwrites display_string into the 80-column line disp_line(row_value) from col_value onward
    ''' and then repaints through Display_Lines. Row is clamped to 1..24 and column to 1..80, and
    ''' the clamped values stay in row_value and col_value. Text past column 80 is dropped, and an
    ''' error shows a message and calls Quit_Valgen.
    ''' </summary>
    Public Sub Cmd_Display()
        Try
            Dim temp_right_disp_line As String
            Dim temp_left_disp_line As String
            Dim temp_disp_line As String

            If row_value < 1 Then
                row_value = 1
            End If
            If row_value > 24 Then
                row_value = 24
            End If
            If col_value < 1 Then
                col_value = 1
            End If
            If col_value > 80 Then
                col_value = 80
            End If

            ' The text replaces exactly its own length: on line "ABCDEFGH", column 3 with "xy"
            ' keeps "AB" on the left and "EFGH" from position 5, giving "ABxyEFGH".
            temp_left_disp_line = Mid(disp_line(row_value), 1, col_value - 1)

            temp_right_disp_line = Mid(disp_line(row_value), col_value + Len(display_string))

            'line up the temp disp line
            temp_disp_line = temp_left_disp_line & display_string & temp_right_disp_line

            'paste the line back into the display line
            disp_line(row_value) = Mid(temp_disp_line, 1, 80)

            Display_Lines()

        Catch ex As Exception
            MsgBox("Cmd_Display rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

#End Region 'Do not update the form editor's generated code after this line CMD_Display

#Region "Prep_Format"


    ''' <summary>
    ''' Changes every "#" after the decimal point of a format pattern to "0". For "##,###.##", the
    ''' point is at 7, the part before it is "##,###", and Replace with start 7 returns only ".00",
    ''' giving "##,###.00". A pattern without a point comes back only right-trimmed, and any error
    ''' returns "err".
    ''' </summary>
    Public Function Prep_Format(ByVal temp_data_format) As Object
        Dim n As Integer, z As String

        Try


            n = InStr(temp_data_format, ".")
            If n = 0 Then
                Prep_Format = RTrim(temp_data_format)
                Exit Function
            Else
                z = Mid(temp_data_format, 1, n - 1) & Replace(temp_data_format, "#", "0", n)
                Prep_Format = RTrim(z)
            End If

        Catch ex As Exception
            MsgBox("Prep_Format rtn failed: " & ex.ToString)
            Return "err"
        End Try

    End Function


#End Region 'Do not update the form editor's generated code after this line Prep_Format
End Class
