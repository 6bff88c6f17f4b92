' Checks and removes ghost records across a set of card files that are read in step by parcel
' number (PPN). Card 1 is the control file. For each control record, records on cards 2 and up are
' deleted when no control record has their PPN, when their series number is 0, or when their
' series number is above the limit set by the control record's max-sub-card and
' residential/commercial factors. Get_First, Export_LData, GetNextDataRecord and DeleteBRecord
' share form-level state with this routine, chiefly which_card, which_factor, temp_export_field,
' PPN_Delete, SeriesCard and BFileEnd. Any data error jumps to report_error, logs a message and
' then falls through to finish_up, which writes the per-card deletion totals.
Imports System.IO

Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    Public Sub Delete_Ghost_Records()
        Dim ctr As Integer

        Try
            ' Guards against re-entry. If another section is running, the routine returns without
            ' touching any state. SectionBusy is cleared on both the normal exit and the Catch
            ' path.
            If SectionBusy Then Exit Sub
            SectionBusy = True
            Button_Do4.Enabled = False
            Doing_Delete = True
            fatal_error_msg = False
            Lbl_Processing.Text = "Delete Ghost Records"
            sw.WriteLine("   ===Delete Ghost Records")

            Lbl_Start.Text = CType(Now(), String)
            sw.WriteLine(Space(indent) & "Start Time = " & Lbl_Start.Text)
            Lbl_Finish.Text = " "

            'set the cycling factor for displaying info during the process
            Form1.rtn.card_type(0) = 1
            Form1.rtn.card_type(1) = 2
            Form1.rtn.card_type(2) = 3
            Form1.rtn.card_type(3) = 4
            Form1.rtn.card_type(4) = 5
            Form1.rtn.card_type(5) = 6
            Form1.rtn.card_type(6) = 7
            Form1.rtn.card_type(7) = 8
            Form1.rtn.card_type(8) = 9

            ' Counters and per-card arrays are reset for each run. The arrays are used from index
            ' 1 so that each index equals a card number.
            ResParcel = 0
            ComParcel = 0
            how_many_cycled = 0
            For ctr = 1 To 10
                Deleted(ctr) = 0
                BFileEnd(ctr) = 0
            Next ctr

            For ctr = 1 To 50
                PPN_Delete(ctr) = 0
                SeriesCard(ctr) = 0
                PPN_Key(ctr) = " "
            Next ctr

            DbCorrupt = 0
            MaxSubCardErr = 0
            LCIErr = 0
            SetNbr = 1
            u011_key_nr = 1
            temp_selfil_line = StrDup(305, Chr(0))
            ' which_card and which_factor pick the file and factor that Get_First, Get_Last and
            ' Export_LData work on, so they must be set before each of those calls.
            which_card = 1
            which_factor = 1

            'get the first base ppn 
            Get_First()
            Lbl_First_PPN_Used.Text = temp_export_field
            StartPPN = temp_export_field

            Lbl_Max_Base_Rcds.Text = CStr(b_max_base_rcds)

            'get last base ppn
            which_card = 1
            which_factor = 1
            Get_Last()
            Lbl_Last_PPN_Used.Text = temp_export_field
            EndPPN = temp_export_field

            sw.WriteLine("")

            sw.WriteLine(Space(indent) & "  PPN     CARD  SERIES  MESSAGE")
            sw.WriteLine(Space(indent) & "--------  ----  ------  -------")

            ' Primes every card file. Each file is positioned on its first record, that record's
            ' buffer is copied to LBuf, and its PPN is kept in PPN_Delete. Card 1 takes a
            ' 3-character key and has no series number, so SeriesCard(1) stays 0. Other cards take
            ' a 6-character key and a series number.
            For CardNum = 1 To Form1.nc_total_card_types_created
                which_card = CardNum
                Get_First()
                LBuf(which_card) = Form1.rtn.DBuf(which_card)
                PPN_Delete(CardNum) = temp_export_field
                If CardNum = 1 Then
                    PPN_Key(CardNum) = Mid(Form1.rtn.DBuf(1), 1, 3)
                Else
                    PPN_Key(CardNum) = Mid(Form1.rtn.DBuf(CardNum), 1, 6) 'key 0 of data file
                    SeriesCard(CardNum) = temp_series_card
                End If
            Next CardNum

49:         'bypass for bfile key inconsistancy
            'make sure they have the same number of cards
            Do While BFileEnd(1) = 0
                ' Each pass handles one parcel, the one whose PPN is PPN_Delete(1), and ends by
                ' reading the next control record.
                Parcel = PPN_Delete(1)
                how_many_cycled += 1
                ' Throttles display updates. With max_cycle = 100, the display refreshes on the
                ' 101st parcel and then on every 100th parcel after that, because the counter
                ' restarts at 1.
                If how_many_cycled > max_cycle Then
                    Update_Display()
                    how_many_cycled = 1
                End If

                'get the maximum number of subsequent cards
                which_card = 1 'the control card
                which_factor = MaxSubCardItem
                Export_LData()
                ' The max-sub-card factor must be of type 2 or 7. nf_type and nf_pos are indexed
                ' from zero, hence the -1 on both indices.
                If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then
                    dg_error = 103
                    GoTo report_error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                End If
                MaxSubCard = temp_export_field
                ' Only 1 to 255 is accepted. A value such as 0 or 300 stops the whole run through
                ' error 104, not just this parcel.
                If MaxSubCard < 1 Or MaxSubCard > 255 Then
                    dg_error = 104
                    GoTo report_error
                End If

                'get resi/comm indicator
                which_factor = LCIItem
                Export_LData()
                If Form1.nf_type(which_card - 1, which_factor - 1) <> 1 Then
                    dg_error = 105
                    GoTo report_error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                End If
                LCI = temp_export_field
                ' Only R and C are counted. Any other indicator ends the run with error 111.
                Select Case LCI
                    Case "R"
                        ResParcel += 1
                    Case "C"
                        ComParcel += 1
                    Case Else
                        dg_error = 111
                        GoTo report_error
                End Select

70:             '       *** CHECK THE REST OF THE CARDS ***
                ' The four loops below rely on each file returning records in ascending PPN order,
                ' then series order. Records with lower PPNs are removed first, then series 0,
                ' then valid records are stepped over, then the excess ones are removed.
                For CardNum = 2 To Form1.nc_total_card_types_created
                    ' Sets the highest allowed series per card. Card 2 always uses MaxSubCard.
                    ' Cards 3 and 4 allow series only for residential parcels, and cards 5 and 6
                    ' only for commercial ones. Card 7 and above allow series 1 only. For example,
                    ' a commercial parcel with MaxSubCard 3 gets limit 0 on card 3, so all its
                    ' card 3 records are deleted, and limit 3 on card 5.
                    Select Case CardNum
                        Case 2
                            HighestSeriesCard = MaxSubCard
                        Case 3, 4
                            If LCI = "R" Then
                                HighestSeriesCard = MaxSubCard
                            Else
                                HighestSeriesCard = 0
                            End If
                        Case 5, 6
                            If LCI = "C" Then
                                HighestSeriesCard = MaxSubCard
                            Else
                                HighestSeriesCard = 0
                            End If
                        Case Else
                            HighestSeriesCard = 1
                    End Select

80:                 '     ** CHECK FOR LOST CARD WITH LOWER PPN **
                    ' A card record whose PPN is below the current control PPN has no control
                    ' record. Each loop here ends only through the values DeleteBRecord leaves in
                    ' PPN_Delete, SeriesCard and BFileEnd for this card.
                    Do While PPN_Delete(CardNum) < PPN_Delete(1) And BFileEnd(CardNum) = 0
                        print_msg = "No corresponding base card entry for PPN =" & Str(PPN_Delete(CardNum))
                        DG_PrintLine()
                        Deleted(CardNum) = Deleted(CardNum) + 1
                        DeleteBRecord()
                    Loop

85:                 '       *** CHECK FOR PPN'S < MAX SUB CARD ***
                    Do While PPN_Delete(CardNum) = PPN_Delete(1) And SeriesCard(CardNum) = 0 And BFileEnd(CardNum) = 0
                        print_msg = "Series card number 0 not allowed"
                        DG_PrintLine()
                        Deleted(CardNum) = Deleted(CardNum) + 1
                        DeleteBRecord()
                    Loop

90:                 '       *** GET RECORDS < = HighestSeriesCard ***
                    ' Records within the limit are kept. The file simply advances past them, and
                    ' LBuf takes each new buffer.
                    Do While PPN_Delete(CardNum) = PPN_Delete(1) And SeriesCard(CardNum) <= HighestSeriesCard And BFileEnd(CardNum) = 0
                        GetNextDataRecord()
                        LBuf(CardNum) = Form1.rtn.DBuf(CardNum)
                    Loop

100:                '     ** EXCESS CARDS AT END OF SERIES **
                    ' Example: with a limit of 2, series 1 and 2 were stepped over above, so
                    ' series 3 and 4 for the same PPN are deleted here.
                    Do While PPN_Delete(CardNum) = PPN_Delete(1) And SeriesCard(CardNum) > HighestSeriesCard And BFileEnd(CardNum) = 0
                        print_msg = "Series card number higher than allowed"
                        DG_PrintLine()
                        Deleted(CardNum) = Deleted(CardNum) + 1
                        DeleteBRecord()
                    Loop
                Next CardNum
110:            'read next record
                ' CardNum is reset to 1 so that the read and the LBuf copy below target the
                ' control card once every other card has caught up with this PPN.
                CardNum = 1
                GetNextDataRecord()
                LBuf(CardNum) = Form1.rtn.DBuf(CardNum)
                ' Lets the form handle pending events between parcels so the UI stays responsive
                ' during a long run.
                My.Application.DoEvents()
            Loop

200:        '     **  CHECK FOR LOST CARD AT END-OF-FILE **
            ' Once the control file is exhausted, every remaining record on cards 2 and up has no
            ' control record, so all are deleted. BFileEnd(1) is treated as a Boolean, so any
            ' nonzero value counts as end of file. The sweep is skipped when Abort is True.
            If BFileEnd(1) And Abort = False Then
                For CardNum = 2 To Form1.nc_total_card_types_created
                    Do While BFileEnd(CardNum) = 0
                        print_msg = "No corresponding base card entry for PPN =" & Str(PPN_Delete(CardNum))
                        DG_PrintLine()
                        Deleted(CardNum) = Deleted(CardNum) + 1
                        DeleteBRecord()
                    Loop
                Next CardNum
            End If


finish_up:  '       FINISH UP
            ' Runs after both normal completion and a reported error, so partial results are still
            ' shown and logged.
            Update_Display()
            Form1.rtn.Btrieve_Close(0, 0) 'close all files

            sw.WriteLine("")

            sw.WriteLine(Space(indent) & "                          ----------------------- CARD ------------------------")
            sw.WriteLine(Space(indent) & "                            2     3     4     5     6     7     8     9    10+")
            sw.WriteLine(Space(indent) & "                          ----- ----- ----- ----- ----- ----- ----- ----- -----")
            ' Card 1 gets no column because this routine never deletes control records. Each count
            ' is right-aligned in a 5-character field.
            sw.WriteLine(Space(indent) & "Records deleted           " & RSet(Format(Deleted(2), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(3), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(4), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(5), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(6), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(7), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(8), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(9), "####0"), 5) & Space(1) & _
                                        RSet(Format(Deleted(10), "####0"), 5))
            sw.WriteLine("")
            Lbl_Finish.Text = CType(Now(), String)
            sw.WriteLine(Space(indent) & "Stop Time  = " & Lbl_Finish.Text)
            sw.WriteLine("   ===End Delete Ghost Records")
            Doing_Delete = False
            SectionBusy = False
            Exit Sub

report_error:
            ' Turns the numeric error code into a log message. The message is cut to 64 characters
            ' before it is written.
            Select Case dg_error
                Case 102
                    print_msg = "Btrieve error" & Str(Form1.rtn.BStat) & " in operation" & Str(op_code) & " for card" & Str(CardNum)
                    print_msg = print_msg & " (PPN =" & Str(PPN_Delete(1)) & ")"
                Case 103
                    print_msg = "Unexpected data type" & Str(Form1.nf_type(which_card - 1, which_factor - 1)) & _
                                " for MAX SUB CARD"
                Case 104
                    print_msg = "Invalid value (" & LTrim(Str(MaxSubCard)) & ") for MAX SUB CARD"
                    print_msg = print_msg & " (PPN =" & Str(PPN_Delete(1)) & ")"
                Case 105
                    print_msg = "Unexpected data type" & Str(Form1.nf_type(which_card - 1, which_factor - 1)) & " for LCI"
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
                    print_msg = print_msg & " (PPN =" & Str(PPN_Delete(1)) & ")"
                Case Else
                    print_msg = "Unknown error"
            End Select
            print_msg = Microsoft.VisualBasic.Left(print_msg, 64)

            sw.WriteLine(Space(indent) & print_msg)
            Process_Fatal_Msg()
            ' After an error, control returns to finish_up, so deletions already made still appear
            ' in the totals.
            GoTo finish_up

        Catch ex As Exception
            ' On an unexpected exception, the routine closes the files and clears both flags so
            ' that a later run is not blocked. The totals section is skipped.
            MsgBox("Delete_Ghost_Records rtn failed: " & ex.ToString())
            Form1.rtn.Btrieve_Close(0, 0) 'close all files
            Doing_Delete = False
            SectionBusy = False
        End Try
    End Sub

End Class
