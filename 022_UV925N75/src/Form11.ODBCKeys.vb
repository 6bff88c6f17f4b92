' Walks every record of each card type in a Btrieve file, recomputes the PPN_2, series-card and
' card-2 sequence-number key fields from the record's own bytes, and rewrites any field whose
' stored value differs. ODBC_Keys drives the pass: ReadBRecord_ODBC steps to each record through
' Process_Get, Export_Data reads a stored field into temp_export_field, and Update_Live_Data plus
' Process_Update write the new value. Form-level state carries the selection between calls, so
' which_card and which_factor must be set before each Export_Data or Update_Live_Data call. Each
' change is logged to the sw writer as a fixed-width row, and per-card totals are printed at the
' end. Failures jump to one handler that logs the cause, raises a fatal dialog through
' Process_Fatal_Msg and still closes the file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports btrnet

Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks field types first, then scans cards 1 through nc_total_card_types_created in order;
    ''' card 1 takes its PPN from Export_Data of field 1, while every later card decodes it from the
    ''' raw record bytes.
    ''' </summary>
    Sub ODBC_Keys()

        Dim card_num_err_type As Integer
        Dim ws As String, CardCount As Integer
        Dim PPN2 As String
        Dim ppn_nbr As Integer
        Dim old_ppn2 As Long
        Dim old_ser_crd As Integer
        Dim old_seq_no As Integer

        Try
            ' SectionBusy blocks re-entry, which matters because DoEvents inside the record loop
            ' lets button clicks and other UI events run while this pass is still working.
            If SectionBusy = True Then
                Exit Sub
            End If
            SectionBusy = True
            Button_Do5.Enabled = False
            Doing_Delete = False
            fatal_error_msg = False
            Lbl_Processing.Text = "ODBC Key Updates"
            sw.WriteLine("   ===ODBC Key Updates")
            Lbl_Start.Text = Now
            sw.WriteLine(Space(indent) & "Start Time = " & Lbl_Start.Text)
            Lbl_Finish.Text = " "
            ' Fills card_type slots 0 through 8 with 1 through 9, each slot holding its index plus
            ' one.
            Form1.rtn.card_type(0) = 1
            Form1.rtn.card_type(1) = 2
            Form1.rtn.card_type(2) = 3
            Form1.rtn.card_type(3) = 4
            Form1.rtn.card_type(4) = 5
            Form1.rtn.card_type(5) = 6
            Form1.rtn.card_type(6) = 7
            Form1.rtn.card_type(7) = 8
            Form1.rtn.card_type(8) = 9
            ResParcel = 0
            ComParcel = 0
            how_many_cycled = 0
            ' Clears counters for slots 1 to 10 whatever the number of card types; the per-card
            ' loop clears them again for each card actually scanned.
            For CardCount = 1 To 10
                RecordCount(CardCount) = 0
                PPN2Count(CardCount) = 0
                SeriesCardCount(CardCount) = 0
                SeqNoCount(CardCount) = 0
            Next
            Parcel = 0
            DbCorrupt = 0
            MaxSubCardErr = 0
            LCIErr = 0
            SetNbr = 1
            u011_key_nr = 1
            temp_selfil_line = StrDup(305, Chr(0))
            which_card = 1
            which_factor = 1
            ' The SEQUENCE_NUMBER columns appear only when a sequence item is configured, matching
            ' the extra columns written in each change row.
            If SeqNoItem Then
                sw.WriteLine(Space(indent) & "                        PPN_2        SERIES_CARD   SEQUENCE_NUMBER")
                sw.WriteLine(Space(indent) & "     PPN  CARD       OLD     NEW       OLD  NEW        OLD  NEW")
                sw.WriteLine(Space(indent) & "     ---  ----       ---     ---       ---  ---        ---  ---")
            Else
                sw.WriteLine(Space(indent) & "                        PPN_2        SERIES_CARD")
                sw.WriteLine(Space(indent) & "     PPN  CARD       OLD     NEW       OLD  NEW")
                sw.WriteLine(Space(indent) & "     ---  ----       ---     ---       ---  ---")
            End If


            'get PPN_2 item cfd positions
110:
            ' The PPN_2 item of every card must have field type code 9, or processing stops with
            ' error 103; the field position is kept in PPN2Pos.
            For CardCount = 1 To Form1.nc_total_card_types_created
                which_card = CardCount
                which_factor = PPN2Item(CardCount)
                If Form1.nf_type(which_card - 1, which_factor - 1) <> 9 Then
                    odbc_error = 103
                    GoTo ErrHandler
                End If
                PPN2Pos(CardCount) = Form1.nf_pos(which_card - 1, which_factor - 1)
            Next
120:
            ' Card 1 has no series-card item, so this check starts at card 2; each series item
            ' must be type code 2 or error 105 is raised.
            For CardCount = 2 To Form1.nc_total_card_types_created
                which_card = CardCount
                which_factor = SeriesCardItem(CardCount)
                If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 Then
                    odbc_error = 105
                    GoTo ErrHandler
                End If
                SeriesCardPos(CardCount) = Form1.nf_pos(which_card - 1, which_factor - 1)
            Next
130:
            ' The sequence number exists only on card 2 and is checked only when SeqNoItem is set.
            If SeqNoItem > 0 Then 'card 2's seq_no item cfd position
                which_card = 2
                which_factor = SeqNoItem
                If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 Then
                    odbc_error = 108
                    GoTo ErrHandler
                End If
                SeqNoPos = Form1.nf_pos(which_card - 1, which_factor - 1)
            End If
200:
            ' The read status must be 0 or 9; Btrieve status 9 (end of file) on the very first
            ' step means the card has no records and the loop below is skipped.
            For CardNum = 1 To Form1.nc_total_card_types_created
                RecordCount(CardNum) = 0
                PPN2Count(CardNum) = 0
                SeriesCardCount(CardNum) = 0
                SeqNoCount(CardNum) = 0
                which_card = CardNum
                ReadBRecord_ODBC()
                card_num_err_type = Form1.rtn.BStat
                If card_num_err_type <> 0 And card_num_err_type <> 9 Then
                    odbc_error = 102
                    GoTo ErrHandler
                End If
                DataChange = 0
210:
                Do While (Form1.rtn.BStat <> 9)
                    RecordCount(CardNum) = RecordCount(CardNum) + 1
                    how_many_cycled = how_many_cycled + 1
                    ' With max_cycle at 100 the display refreshes at record 101, then 201, 301 and
                    ' so on, because the counter restarts at 1 rather than 0.
                    If how_many_cycled > max_cycle Then
                        Update_Display()
                        how_many_cycled = 1
                    End If
220:
                    If CardNum = 1 Then
                        which_factor = 1
                        which_card = CardNum
                        Export_Data()
                        CardxPPN = temp_export_field
                    Else
                        If Form1.rtn.DBuf(which_card) = vbNullString Then
                            MsgBox("empty rcd")
                        End If
                        which_card = CardNum
                        which_factor = 1
                        ' Field 1 of a record on card 2 or later holds the raw PPN bytes;
                        ' characters 4, 3 and 2 are taken in reverse order and a NUL appended, so
                        ' bytes A B C D become D C B NUL before integer conversion.
                        PPN2 = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1))
                        temp_export_field = Form1.rtn.Convert_String_to_Hex(PPN2)
                        ws = Mid(PPN2, 4, 1)
                        ws = ws & Mid(PPN2, 3, 1)
                        ws = ws & Mid(PPN2, 2, 1)
                        ws = ws & Chr(0)
                        ppn_nbr = Form1.rtn.Convert_String_to_True_Integer(ws)
                        temp_export_field = ppn_nbr.ToString()
                        CardxPPN = temp_export_field
                        ' The series-card value is the character code of byte 5 of the raw record
                        ' buffer.
                        CardxSeriesCard = Asc(Mid(Form1.rtn.DBuf(CardNum), 5, 1))
                    End If

                    ' Parcel takes the PPN so that DG_PrintLine and CMC_PrintLine, which format
                    ' Parcel, show this record's PPN.
                    Parcel = CardxPPN
230:
240:
250:
                    'key update for ppn_2
                    which_factor = PPN2Item(CardNum)
                    ' The stored PPN_2 is read back through Export_Data and compared with the PPN
                    ' just derived; a mismatch records old and new values, bumps the card's count
                    ' and writes the new value.
                    which_card = CardNum
                    Export_Data()
                    old_ppn2 = temp_export_field
                    If old_ppn2 <> CardxPPN Then
                        ChgPPN2 = -1
                        OldPPN2 = old_ppn2
                        NewPPN2 = CardxPPN
                        PPN2Count(CardNum) = PPN2Count(CardNum) + 1
                        DataChange = -1
                        which_factor = PPN2Item(CardNum)
                        which_card = CardNum
                        update_live_data_text = CardxPPN
                        Update_Live_Data()
                    Else
                        ChgPPN2 = 0
                    End If
                    'key update for series_card UP925I
260:
                    ' Series card is compared only for cards after card 1, since card 1 has no
                    ' series-card item.
                    If CardNum > 1 Then
                        which_factor = SeriesCardItem(CardNum)
                        which_card = CardNum
                        Export_Data()
                        old_ser_crd = temp_export_field
                        If old_ser_crd <> CardxSeriesCard Then
                            ChgSerCrd = -1
                            OldSerCrd = old_ser_crd
                            NewSerCrd = CardxSeriesCard
                            SeriesCardCount(CardNum) = SeriesCardCount(CardNum) + 1
                            DataChange = -1
                            which_factor = SeriesCardItem(CardNum)
                            which_card = CardNum
                            update_live_data_text = CardxSeriesCard
                            Update_Live_Data()
                        Else
                            ChgSerCrd = 0
                        End If
                    Else
                        ChgSerCrd = 0
                    End If
                    'key update for card 2 seq_no
270:
                    ' The sequence number is filled only when its stored value is 0 and the record
                    ' has a nonzero series card; stored 0 with series card 3 becomes 3, while
                    ' stored 5 stays 5 even if the series card is 3.
                    If CardNum = 2 And SeqNoItem > 0 And CardxSeriesCard > 0 Then
                        which_factor = SeqNoItem
                        which_card = 2
                        Export_Data()
                        old_seq_no = temp_export_field
                        If old_seq_no = 0 Then
                            ChgSeqNo = -1
                            OldSeqNo = old_seq_no
                            NewSeqNo = CardxSeriesCard
                            SeqNoCount(CardNum) = SeqNoCount(CardNum) + 1
                            DataChange = -1
                            which_factor = SeqNoItem
                            which_card = 2
                            update_live_data_text = CardxSeriesCard
                            Update_Live_Data()
                        Else
                            ChgSeqNo = 0
                        End If
                    Else
                        ChgSeqNo = 0
                    End If




280:
                    ' DataChange is -1 when any of the three fields changed; one log row is
                    ' written and Process_Update is called once per changed record, however many
                    ' of its fields changed.
                    If DataChange Then
                        which_card = CardNum
                        ' Columns for unchanged fields are left out and only the fixed Space runs
                        ' remain, so a row with just a series change has PPN and card, then eight
                        ' spaces, then the old and new series values.
                        ws = RSet(Format(CardxPPN, "#######0"), 8) & Space(3)
                        ws = ws & RSet(Format(CardNum, "#0"), 2)
                        ws = ws & Space(3)
                        If ChgPPN2 Then
                            ws = ws & RSet(Format(OldPPN2, "#######0"), 8)
                            ws = ws & Space(2)
                            ws = ws & Format(NewPPN2, "#######0").PadLeft(6)
                        End If
                        ws = ws & Space(5)
                        If ChgSerCrd Then
                            ws = ws & RSet(Format(OldSerCrd, "####0"), 5)
                            ws = ws & Space(2)
                            ws = ws & RSet(Format(NewSerCrd, "##0"), 3)
                        End If
                        ws = ws & Space(6)
                        If ChgSeqNo Then
                            ws = ws & RSet(Format(OldSeqNo, "####0"), 5)
                            ws = ws & Space(2)
                            ws = ws & RSet(Format(NewSeqNo, "##0"), 3)
                        End If
                        sw.WriteLine(Space(indent) & ws)
                        Process_Update()
                    End If


                    ' The next record is fetched at the loop's end so that status 9 from this read
                    ' ends the loop; DataChange is cleared for that record.
                    ReadBRecord_ODBC()
                    card_num_err_type = Form1.rtn.BStat
                    If card_num_err_type <> 0 And card_num_err_type <> 9 Then
                        odbc_error = 102
                        GoTo ErrHandler
                    End If
                    DataChange = 0
                    My.Application.DoEvents()
                Loop
290:
                ' Builds this card's summary row in fixed widths; Str adds a leading space to
                ' positive numbers, so card 3 gives " 3" padded to 15 characters and a record
                ' count of 1200 gives " 1200" padded to 9.
                ODBC_PrintLine(CardNum) = Microsoft.VisualBasic.Right(Space(13) & Str(CardNum), 15)
                ODBC_PrintLine(CardNum) = ODBC_PrintLine(CardNum) & Microsoft.VisualBasic.Right(Space(7) & Str(RecordCount(CardNum)), 9)
                ODBC_PrintLine(CardNum) = ODBC_PrintLine(CardNum) & Microsoft.VisualBasic.Right(Space(6) & Str(PPN2Count(CardNum)), 8)
                ODBC_PrintLine(CardNum) = ODBC_PrintLine(CardNum) & Microsoft.VisualBasic.Right(Space(8) & Str(SeriesCardCount(CardNum)), 10)
                ' The sequence count column is added only for card 2, the only card that carries a
                ' sequence number.
                If CardNum = 2 And SeqNoItem > 0 Then
                    ODBC_PrintLine(CardNum) = ODBC_PrintLine(CardNum) & Microsoft.VisualBasic.Right(Space(12) & Str(SeqNoCount(CardNum)), 14)
                End If
            Next

' Both the normal end and the error handler reach this label, so the display is refreshed, the
' Btrieve file closed and the summary printed in either case.
display_line:
            Update_Display()
            Form1.rtn.Btrieve_Close(0, 0)
            sw.WriteLine("")
            If SeqNoItem Then
                sw.WriteLine(Space(indent) & Space(28) & "------------- Changes -------------")
                sw.WriteLine(Space(indent) & "Processing: Card  Record   PPN_2  SERIES_CARD  SEQUENCE_NUMBER")
                sw.WriteLine(Space(indent) & "            ----  ------   -----  -----------  ---------------")
            Else
                sw.WriteLine(Space(indent) & Space(28) & "---- Changes ----")
                sw.WriteLine(Space(indent) & "Processing: Card  Record   PPN_2  SERIES_CARD")
                sw.WriteLine(Space(indent) & "            ----  ------   -----  -----------")
            End If
            For CardCount = 1 To Form1.nc_total_card_types_created
                sw.WriteLine(Space(indent) & ODBC_PrintLine(CardCount))
            Next
            sw.WriteLine("")

            Lbl_Finish.Text = Now
            sw.WriteLine(Space(indent) & "Stop Time  = " & Lbl_Finish.Text)
            sw.WriteLine("   ===End ODBC Key Updates")

            SectionBusy = False
            Exit Sub

ErrHandler:
            ' Each error code maps to a message naming the Btrieve status and operation, or the
            ' unexpected field type code; the message is cut to 64 characters for the log before
            ' the fatal dialog.
            Select Case odbc_error
                Case 102
                    print_msg = "Btrieve error" & Str(Form1.rtn.BStat) & " in operation" & Str(op_code) & " for card" & Str(CardNum)
                Case 103
                    print_msg = "Unexpected data type" & Str(Form1.nf_type(which_card - 1, which_factor - 1)) & " for PPN_2 for card" & Str(CardCount)
                Case 105
                    print_msg = "Unexpected data type" & Str(Form1.nf_type(which_card - 1, which_factor - 1)) & " for SERIES_CARD for card" & Str(CardCount)
                Case 108
                    print_msg = "Unexpected data type" & Str(Form1.nf_type(which_card - 1, which_factor - 1)) & " for SEQUENCE_NUMBER for card 2"
                Case Else
                    print_msg = "unknown error"
            End Select
            sw.WriteLine(Space(indent) & Microsoft.VisualBasic.Left(print_msg, 64))
            Process_Fatal_Msg()
            ' Jumping back to display_line still prints the totals lines, stamps the stop time and
            ' clears SectionBusy before leaving.
            GoTo display_line

        Catch ex As Exception
            ' Exceptions close the file and clear SectionBusy without printing totals, so a later
            ' run can start.
            MsgBox("ODBC_Keys rtn failed: " & ex.ToString)
            Form1.rtn.Btrieve_Close(0, 0)
            SectionBusy = False
        End Try
    End Sub

    'CREATE A FATAL ERROR MESSAGE
    Sub Process_Fatal_Msg()
        ' Shows print_msg in a critical dialog, then overwrites print_msg with three fixed lines
        ' written to the log, so a caller must log its own message before calling; fatal_error_msg
        ' is set to True at the end.
        Try
            MsgBox("A Fatal Error has occurred." & vbCr & print_msg & vbCr & "Repair processing has STOPPED.  Please correct Fatal Error and try again.", vbCritical + vbOKOnly, "FATAL ERROR")
            print_msg = "A Fatal Error has occurred."
            sw.WriteLine(Space(indent) & Microsoft.VisualBasic.Left(print_msg, 64))
            print_msg = "Repair processing has STOPPED."
            sw.WriteLine(Space(indent) & Microsoft.VisualBasic.Left(print_msg, 64))
            print_msg = "Please correct Fatal Error and try again."
            sw.WriteLine(Space(indent) & Microsoft.VisualBasic.Left(print_msg, 64))
            fatal_error_msg = True
        Catch ex As Exception
            MsgBox("Process_Fatal_Msg rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub DG_PrintLine()
        Try
            ' Card 1 rows have no series column, so 11 spaces stand in for the 4 + 3 + 4
            ' characters of the series field and its gaps, keeping print_msg in the same column
            ' for every card.
            If which_card = 1 Then
                sw.WriteLine(Space(indent) & RSet(Format(Parcel, "#######0"), 8) & Space(3) & RSet(Format(which_card, "#0"), 2) & Space(11) & print_msg)
            Else
                sw.WriteLine(Space(indent) & RSet(Format(Parcel, "#######0"), 8) & Space(3) & RSet(Format(which_card, "#0"), 2) & Space(4) & RSet(Format(Serieswhich_card, "##0"), 3) & Space(4) & print_msg)
            End If
        Catch ex As Exception
            MsgBox("DG_PrintLine rtn failed: " & ex.ToString)
        End Try

    End Sub
    Sub USCC_PrintLine()
        Dim lcpn As Long
        Try
            ' Copies uscc_ppn into a Long before formatting it into the eight-character PPN
            ' column, followed by LCI, the card number and the old and new values.
            lcpn = uscc_ppn
            sw.WriteLine(Space(indent) & RSet(Format(lcpn, "#######0"), 8) & Space(3) & LCI & Space(4) & RSet(Format(CardNum, "#0"), 2) & Space(3) & RSet(Format(OldValue, "##0"), 3) & Space(2) & RSet(Format(NewValue, "##0"), 3))
        Catch ex As Exception
            MsgBox("USCC_PrintLine rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub CMC_PrintLine()
        Try
            ' Lays out the same parcel, card and series columns as DG_PrintLine, with LCI between
            ' parcel and card and no trailing message.
            sw.WriteLine(Space(indent) & RSet(Format(Parcel, "#######0"), 8) & Space(3) & LCI & Space(3) & RSet(Format(which_card, "#0"), 2) & Space(4) & RSet(Format(Serieswhich_card, "##0"), 3) & Space(4))
        Catch ex As Exception
            MsgBox("CMC_PrintLine rtn failed: " & ex.ToString)
        End Try
    End Sub
    Function GetPPNStr(ByVal which_PPN) As Object
        'converts PPN in integer format to string
        Try
            Dim temp_PPN As String
            Dim temp1_PPN As String
            temp_PPN = Form1.rtn.Convert_True_Integer_to_String((which_PPN))
            ' Takes the first three characters of the converted integer string in reverse order,
            ' so X Y Z becomes Z Y X, the same kind of byte reversal ODBC_Keys applies when
            ' decoding a PPN.
            temp1_PPN = Mid(temp_PPN, 3, 1)
            temp1_PPN = temp1_PPN & Mid(temp_PPN, 2, 1)
            temp1_PPN = temp1_PPN & Mid(temp_PPN, 1, 1)
            Return temp1_PPN
        Catch ex As Exception
            MsgBox("GetPPNStr Function failed: " & ex.ToString)
            ' On failure the function returns 0 rather than a string.
            Return 0
        End Try
    End Function
    Function GetPPNbr(ByVal which_PPN) As Object
        Try
            Return 0
        Catch ex As Exception
            MsgBox("GetPPNStr Function failed: " & ex.ToString)
            Return 0
        End Try
    End Function
    Sub ReadBRecord()
        Try
            ' Sets up a keyed GETEQUAL lookup on the current card using ParcelKeyValue and
            ' Serieswhich_card, and Process_Get performs the read.
            num_series_card = Serieswhich_card
            b_which_card = which_card
            u011_low_value = ParcelKeyValue
            op_code = btrnet.Cnst.OC.GETEQUAL
            Process_Get()
        Catch ex As Exception
            MsgBox("ReadBRecord rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub ReadBRecord_ODBC()
        Try
            ' Same setup as ReadBRecord but with a low key of 20 NUL characters and the STEPNEXT
            ' operation code offset by 100; ODBC_Keys calls it repeatedly to step through a card's
            ' records, and op_code stays set so the error 102 message can report it.
            b_which_card = which_card
            u011_low_value = StrDup(20, Chr(0))
            op_code = btrnet.Cnst.OC.STEPNEXT + 100
            Process_Get()
        Catch ex As Exception
            MsgBox("ReadBRecord rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub WriteBRecord()
        Try
            num_series_card = Serieswhich_card
            b_which_card = which_card
            u011_low_value = ParcelKeyValue
            op_code = btrnet.Cnst.OC.GETEQUAL
        Catch ex As Exception
            MsgBox("WriteBRecord rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
