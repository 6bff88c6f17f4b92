' Scans every parcel number between the first and last keys of the base file and inserts each card
' record whose read returns Btrieve status 4 (key not found), logging each insertion and a
' per-card summary. For each parcel, card 1 is read first: if it is absent the parcel is skipped;
' otherwise its MAX SUB CARD and LCI fields set how many series records cards 2 to 6 need and
' whether residential cards 3 and 4 or commercial cards 5 and 6 apply. The method talks to its
' helpers only through shared fields: it sets which_card, which_factor and the key fields before
' ReadBRecord or Export_Data, and reads temp_export_field after Get_First, Get_Last and
' Export_Data. Data errors jump to a labelled handler that logs a message and then rejoins the
' normal close and summary path.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' SectionBusy guards against a second run; every exit through Err0 or the Catch clears it so
    ''' the routine can run again.
    ''' </summary>
    Public Sub Create_Missing_Cards()
        ' first_time becomes True once any record is inserted and triggers the 'ODBC Key Updates'
        ' reminder at the end.
        Dim first_time As Boolean
        Dim whichItem As Integer

        Try


            ' A call made while a run is in progress returns at once without touching any state.
            If SectionBusy Then
                Exit Sub
            End If
            SectionBusy = True
            Button_Do3.Enabled = False
            Doing_Delete = False
            fatal_error_msg = False
            Lbl_Processing.Text = "Create Missing Cards"
            sw.WriteLine("   ===Create Missing Cards")
            Lbl_Start.Text = Now()
            sw.WriteLine(Space(indent) & "Start Time = " & Lbl_Start.Text)
            Lbl_Finish.Text = " "
            ' Card type codes 1 to 9 are stored in positions 0 to 8 of the shared table.
            My.Forms.Form1.rtn.card_type(0) = 1
            My.Forms.Form1.rtn.card_type(1) = 2
            My.Forms.Form1.rtn.card_type(2) = 3
            My.Forms.Form1.rtn.card_type(3) = 4
            My.Forms.Form1.rtn.card_type(4) = 5
            My.Forms.Form1.rtn.card_type(5) = 6
            My.Forms.Form1.rtn.card_type(6) = 7
            My.Forms.Form1.rtn.card_type(7) = 8
            My.Forms.Form1.rtn.card_type(8) = 9
            ' Counters and tallies are reset so the summary reflects only this pass; Missing(1) to
            ' Missing(9) count cards 1 to 9 and Missing(10) counts any card number of 10 or more.
            first_time = 0
            ResParcel = 0
            ComParcel = 0
            how_many_cycled = 0
            For whichItem = 1 To 10
                Missing(whichItem) = 0
            Next
            DbCorrupt = 0
            MaxSubCardErr = 0
            LCIErr = 0
            ' SetNbr stays 1 for the whole run and becomes the first character of every compound
            ' key.
            SetNbr = 1
            u011_key_nr = 1
            temp_selfil_line = StrDup(305, Chr(0))
            which_card = 1
            which_factor = 1
            ' Get_First and Get_Last return their value in temp_export_field, so it must be read
            ' back right after each call; the two values bound the parcel loop.
            Get_First()
            Lbl_First_PPN_Used.Text = temp_export_field
            StartPPN = temp_export_field
            Lbl_Max_Base_Rcds.Text = b_max_base_rcds


            which_card = 1
            which_factor = 1
            Get_Last()
            Lbl_Last_PPN_Used.Text = temp_export_field
            EndPPN = temp_export_field
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "  PPN     LCI  CARD  SERIES")
            sw.WriteLine(Space(indent) & "--------  ---  ----  ------")
90:         For Parcel = StartPPN To EndPPN
                PPN = GetPPNStr(Parcel)
                ' The display refreshes every max_cycle parcels and the counter restarts at 1;
                ' with max_cycle = 50 the refresh falls on the 51st, 101st, 151st parcel of the
                ' run.
                how_many_cycled = how_many_cycled + 1
                If how_many_cycled > max_cycle Then
                    Update_Display()
                    how_many_cycled = 1
                End If
95:             For which_card = 1 To My.Forms.Form1.nc_total_card_types_created
                    ' ExitParcelFlag is set only when card 1 is missing; it breaks out of the card
                    ' loop so no other card is created for a parcel without a base record.
                    ExitParcelFlag = 0
                    ' Cards 2 to 6 repeat once per series up to MaxSubCard from this parcel's card
                    ' 1, and all other cards have one series. Because which_card starts at 1, card
                    ' 1 is always read before MaxSubCard and LCI are used.
                    If which_card < 2 Or which_card > 6 Then
                        LastSeriesCard = 1
                    Else
                        LastSeriesCard = MaxSubCard
                    End If
100:                For Serieswhich_card = 1 To LastSeriesCard
                        ProcessCard = True
                        ' Cards 3 and 4 apply only to residential parcels and cards 5 and 6 only
                        ' to commercial ones, using the LCI read from card 1.
                        If which_card = 3 Or which_card = 4 Then
                            If LCI <> "R" Then
                                ProcessCard = False
                            End If
                        End If
                        If which_card = 5 Or which_card = 6 Then
                            If LCI <> "C" Then
                                ProcessCard = False
                            End If
                        End If
110:                    If ProcessCard <> False Then
                            ' Card 1 is keyed by PPN alone; other cards use set number, PPN,
                            ' series and card number, with cards 7 to 9 fixed at series 1. For
                            ' example SetNbr 1, series 2, card 3 gives Chr(1) & PPN & Chr(2) &
                            ' Chr(3).
                            If which_card = 1 Then
                                '2 should be max_sub_cardflag
                                ParcelKeyValue = PPN
                            ElseIf which_card = 7 Or which_card = 8 Or which_card = 9 Then
                                ParcelKeyNum = 1
                                ParcelKeyValue = Chr(SetNbr) & PPN & Chr(1) & Chr(which_card)
                            Else
                                ParcelKeyNum = 1
                                ParcelKeyValue = Chr(SetNbr) & PPN & Chr(Serieswhich_card) & Chr(which_card)
                            End If
                            '2 should be max_sub_cardflag
120:                        ReadBRecord()
                            ' Status 4 means the key was not found, the case this routine repairs;
                            ' any other non-zero status ends the run with error 102, and status 0
                            ' means the record exists.
                            If My.Forms.Form1.rtn.BStat = 4 Then
                                If which_card < 10 Then
                                    Missing(which_card) = Missing(which_card) + 1
                                Else
                                    Missing(10) = Missing(10) + 1
                                End If
                                ' A missing card 1 is counted but not created; leaving the series
                                ' loop here, with ExitParcelFlag, skips the rest of the parcel.
                                If which_card = 1 Then
                                    ExitParcelFlag = True
                                    Exit For
                                Else
                                    ' Each created record is inserted and then logged on its own
                                    ' line under the PPN/LCI/CARD/SERIES header.
                                    Process_Insert()
                                    CMC_PrintLine()
                                    first_time = True
                                End If
                            ElseIf My.Forms.Form1.rtn.BStat <> 0 Then
                                cmc_error = 102
                                GoTo Err1
                            Else
130:                            If which_card = 1 Then
140:                                which_factor = MaxSubCardItem
                                    Export_Data()
                                    ' When card 1 exists, MAX SUB CARD must be a type 2 or 7 field
                                    ' holding 1 to 255, since it drives the series loop for cards
                                    ' 2 to 6 and each series number becomes one key character.
                                    If My.Forms.Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And My.Forms.Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then
                                        cmc_error = 103
                                        GoTo Err1
                                    End If
                                    FactorPosition = My.Forms.Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxSubCard = temp_export_field
                                    If MaxSubCard < 1 Or MaxSubCard > 255 Then
                                        cmc_error = 104
                                        GoTo Err1
                                    End If
150:                                which_factor = LCIItem
                                    Export_Data()
                                    ' LCI must be a type 1 field holding R or C; any other value
                                    ' ends the run with error 111.
                                    If My.Forms.Form1.nf_type(which_card - 1, which_factor - 1) <> 1 Then
                                        cmc_error = 105
                                        GoTo Err1
                                    End If
                                    FactorPosition = My.Forms.Form1.nf_pos(which_card - 1, which_factor - 1)
                                    ' 7       Local Context Indicator (LCI) (must be one of following values)
                                    ' R - Residential 
                                    ' C - Commercial 
                                    ' (Assessor's Roll Characteristics)
                                    LCI = temp_export_field
                                    Select Case LCI
                                        Case "R"
                                            ResParcel = ResParcel + 1
                                        Case "C"
                                            ComParcel = ComParcel + 1
                                        Case Else
                                            cmc_error = 111
                                            GoTo Err1
                                    End Select
                                End If
                            End If
                        End If
900:                Next
                    ' Carries the card 1 exit from the series loop out to the card loop.
                    If ExitParcelFlag Then Exit For
                Next
                ' Lets the form repaint and handle input once per parcel during the long scan.
                My.Application.DoEvents()
            Next
' Err0 is reached after a normal finish and from Err1, so the display update, reminder, Btrieve
' close, summary and SectionBusy reset happen on every path without an exception.
Err0:
            Update_Display()
            If first_time Then
                MsgBox("You have created missing records.  You must run an 'ODBC Key Updates' routine.")
                first_time = False
            End If
            'For Creation Process
            My.Forms.Form1.rtn.Btrieve_Close(0, 0)
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "                          ----------------------- CARD ------------------------")
            sw.WriteLine(Space(indent) & "                            2     3     4     5     6     7     8     9    10+")
            sw.WriteLine(Space(indent) & "                          ----- ----- ----- ----- ----- ----- ----- ----- -----")
            ' Cards 2 to 10+ print right-aligned in five-character columns; Missing(1), the count
            ' of parcels without card 1, is not printed.
            sw.WriteLine(Space(indent) & "Records created           " & RSet(Format(Missing(2), "####0"), 5) & Space(1) & RSet(Format(Missing(3), "####0"), 5) & Space(1) & RSet(Format(Missing(4), "####0"), 5) & Space(1) & RSet(Format(Missing(5), "####0"), 5) & Space(1) & RSet(Format(Missing(6), "####0"), 5) & Space(1) & RSet(Format(Missing(7), "####0"), 5) & Space(1) & RSet(Format(Missing(8), "####0"), 5) & Space(1) & RSet(Format(Missing(9), "####0"), 5) & Space(1) & RSet(Format(Missing(10), "####0"), 5))
            sw.WriteLine("")
            Lbl_Finish.Text = Now()
            sw.WriteLine(Space(indent) & "Stop Time  = " & Lbl_Finish.Text)
            sw.WriteLine("   ===End Create Missing Cards")
            SectionBusy = False
            Exit Sub

Err1:
            ' Each error code builds its message from the state left at the failure point, such as
            ' BStat, Parcel or MaxSubCard.
            Select Case cmc_error
                Case 101
                    print_msg = "Btrieve error" & Str(My.Forms.Form1.rtn.BStat) & " in operation" & Str(op_code) & " for card" & Str(whichItem)
                Case 102
                    print_msg = "Btrieve error" & Str(My.Forms.Form1.rtn.BStat) & " in operation" & Str(op_code) & " for card" & Str(CardNum)
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case 103
                    print_msg = "Unexpected data type" & Str(My.Forms.Form1.nf_type(which_card - 1, which_factor - 1)) & " for MAX SUB CARD"
                Case 104
                    print_msg = "Invalid value (" & Microsoft.VisualBasic.LTrim(Str(MaxSubCard)) & ") for MAX SUB CARD"
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case 105
                    print_msg = "Unexpected data type" & Str(My.Forms.Form1.nf_type(which_card - 1, which_factor - 1)) & " for LCI"
                Case 106
                    print_msg = "MAX SUB CARD item number not found in system initialization file"
                Case 107
                    print_msg = "LCI item number not found in system initialization file"
                Case 108
                    print_msg = "Key" & Str(ParcelKeyNum) & " is not unique"
                Case 109
                    print_msg = "Key" & Str(ParcelKeyNum) & " is not valid"
                Case 111
                    print_msg = "Invalid value (" & LCI & ") for LCI"
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case Else
                    print_msg = "unknown error"
            End Select


            ' Messages are cut to 64 characters before logging.
            print_msg = Strings.Left(print_msg, 64)
            sw.WriteLine(print_msg)

            Process_Fatal_Msg()
            ' After the fatal message the run still finishes through Err0, so records already
            ' inserted remain and the summary is written.
            GoTo Err0

        Catch ex As Exception
            ' An unexpected exception skips the summary but still closes Btrieve and clears
            ' SectionBusy.
            MsgBox("Create_Missing_Cards rtn failed: " & ex.ToString)
            'For Creation Process
            My.Forms.Form1.rtn.Btrieve_Close(0, 0)
            SectionBusy = False
        End Try

    End Sub
End Class
