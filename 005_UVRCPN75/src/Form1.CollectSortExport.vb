' Builds a fixed-width recap file from database records, then reloads it, merges and sorts the
' lines, and saves a numbered copy. Process_Get reads a base record and its follow-on series
' records through rtn. For each record, Export_Data decodes cards 1 to 6 into export_raw_data, and
' Export_Recap turns selected fields into lines that Export_Write writes to UVRECAP.00 through the
' shared writer sw. Process_Data_Collection reads that file back into data_collection, folding
' adjacent lines with the same first 29 characters, and sets data_max. Process_Sort_Code and
' Process_Sort_Name then reorder data_collection in place, and Process_Output_Sorted_File writes
' it to the first free UVRECAP.Snn file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports btrnet

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' --- All these from GDMULTI.bas

    '--- Variable to allow decoupling of data export and data transmission


    Public Sub Process_Get()
        Try
            ' Clear the status flags so the checks after the read see only this call's outcome.
            user_abort = False
            Abort = 0
            EOFile = 0
            record_not_found = False

            ' Series card number 1 marks the base record; Export_Write counts written lines only
            ' while this is 1.
            current_series_card = 1
            ' op_code and u011_low_value for this first read come from the caller; the flags
            ' tested below and the count b_max_base_rcds are passed in, and the card buffers
            ' Export_Data decodes are read from rtn.DBuf afterwards.
            rtn.Btrieve_Normal_Read(op_code, Abort, EOFile, u011_key_nr, u011_low_value, b_max_base_rcds, record_not_found, current_series_card, b_series_card_present)
            ' Only a positive count is shown, so a read that reports no count leaves the label
            ' unchanged.
            If b_max_base_rcds > 0 Then lbl_max_records.Text = "Database Records(" & CStr(b_max_base_rcds) & ")"
            ' univers_eof is set for a user abort, a read abort and end of file, but not for a
            ' record that was not found.
            If user_abort Then
                MsgBox("User Abort")
                univers_eof = True
                Exit Sub
            End If
            If Abort <> 0 Then
                MsgBox("Btrieve Abort")
                univers_eof = True
                Exit Sub
            End If
            If EOFile <> 0 Then
                univers_eof = True
                Exit Sub
            End If
            If record_not_found Then
                Exit Sub
            End If

            ' Every card row of export_raw_data must be filled before Export_Recap runs, because
            ' it reads rows 1 to 6.
            which_card = 1
            Call Export_Data()
            which_card = 2
            Call Export_Data()
            which_card = 3
            Call Export_Data()
            which_card = 4
            Call Export_Data()
            which_card = 5
            Call Export_Data()
            which_card = 6
            Call Export_Data()

            ' Writes this record's land and building lines to UVRECAP.00.
            Call Export_Recap()

            ' Clear the decoded fields so a card that is empty in the next record does not reuse
            ' this record's values, since Export_Data exits early on an empty buffer.
            For rownbr = 0 To 9
                For colnbr = 0 To 300
                    export_raw_data(rownbr, colnbr) = Nothing
                Next colnbr
            Next rownbr

            '----- Get all series cards
            no_more_series_cards = False
            ' Each pass advances the series number and rereads with a GETEQUAL key; the loop ends
            ' when any flag is raised or when a read returns no series card.
            Do While no_more_series_cards = False
                current_series_card = current_series_card + 1

                op_code = CNST.OC.GETEQUAL
                ' The key is characters 4 through 23 of rtn.DBuf(1) as it stands after the last
                ' read.
                u011_low_value = Mid(rtn.DBuf(1), 4, 20)

                rtn.Btrieve_Normal_Read(op_code, Abort, EOFile, u011_key_nr, u011_low_value, b_max_base_rcds, record_not_found, current_series_card, b_series_card_present)
                ' These checks only set the stop flag; the b_series_card_present test below still
                ' runs on this pass.
                If user_abort Then
                    MsgBox("User Abort")
                    univers_eof = True
                    no_more_series_cards = True
                End If
                If Abort <> 0 Then
                    MsgBox("Btrieve Abort")
                    univers_eof = True
                    no_more_series_cards = True
                End If
                If EOFile <> 0 Then
                    univers_eof = True
                    no_more_series_cards = True
                End If
                If record_not_found Then
                    no_more_series_cards = True
                End If

                '---- Did we actually get a series card
                If b_series_card_present = True Then
                    ' Same six-card export and recap as for the base record, but
                    ' current_series_card is now above 1, so Export_Write does not count these
                    ' lines.
                    which_card = 1
                    Call Export_Data()
                    which_card = 2
                    Call Export_Data()
                    which_card = 3
                    Call Export_Data()
                    which_card = 4
                    Call Export_Data()
                    which_card = 5
                    Call Export_Data()
                    which_card = 6
                    Call Export_Data()
                    Call Export_Recap()
                    For rownbr = 0 To 9
                        For colnbr = 0 To 300
                            export_raw_data(rownbr, colnbr) = Nothing
                        Next colnbr
                    Next rownbr
                Else 'added 11/01/05
                    ' A read that returns a record without a series card ends the loop.
                    no_more_series_cards = True
                End If
                '---- End of loop if next card in not series card
            Loop  '---- Get all series cards

        Catch excpt As System.Exception
            MsgBox("Process_Get rtn failed: " & excpt.ToString())
        End Try

    End Sub

    Public Sub Process_Data_Collection() '10/26/05 Added for UVRCPN75
        ' Loads UVRECAP.00 into data_collection and merges each line into the kept line before it
        ' when both share characters 1 to 9 and 10 to 29, which in Export_Write's layout are type
        ' plus code and the account. The merge adds the quantity field (characters 70 to 79) and
        ' the value field (characters 80 to 91). Only adjacent lines merge, so matching lines with
        ' another line between them are both kept.
        Try
            sr = New IO.StreamReader(MyPath & "\UVRECAP.00")
            ' sr is not closed here; data_collection_opened records that it was opened.
            data_collection_opened = True
            Dim current_max As Integer
            Dim previous_account_number As String
            Dim previous_account_code As String
            Dim previous_account_acres As Single
            Dim previous_account_sq_ft As Integer
            Dim current_account_acres As Single
            Dim current_account_sq_ft As Integer

            ' current_max is the slot the next line is read into, and one past the last kept line.
            current_max = 0
            total_read = 0
            previous_account_number = Nothing
            previous_account_code = Nothing
            doevent_loop = 1
            While sr.Peek >= 0
                data_collection(current_max) = sr.ReadLine()
                ' Yield to the message loop about every ten lines so the form can repaint and a
                ' quit can set processed_quit; on quit the method returns before data_max is set.
                If doevent_loop > 10 Then
                    My.Application.DoEvents()
                    If processed_quit Then
                        Exit Sub
                    End If
                    doevent_loop = 1
                End If
                doevent_loop += 1
                total_read += 1
                ' On the first line previous_account_number is Nothing, which VB compares as an
                ' empty string, so a non-blank line starts a new entry.
                If Mid(data_collection(current_max), 1, 9) = previous_account_number Then  '---- Same Account Number
                    If Mid(data_collection(current_max), 10, 20) = previous_account_code Then  '---- Same account and code 
                        ' The matching line is folded into slot current_max - 1, and current_max
                        ' is not advanced, so the next line read overwrites it. Example: a kept
                        ' quantity of 1.0 and value of 5000, plus a line with 1.0 and 3000, leave
                        ' the kept line with 2.0 right-aligned in 10 characters and 8,000
                        ' right-aligned in 12.
                        previous_account_acres = CSng(Mid(data_collection(current_max - 1), 70, 10))
                        previous_account_sq_ft = CInt(Mid(data_collection(current_max - 1), 80, 12))
                        current_account_acres = CSng(Mid(data_collection(current_max), 70, 10))
                        current_account_sq_ft = CInt(Mid(data_collection(current_max), 80, 12))
                        previous_account_acres = previous_account_acres + current_account_acres
                        previous_account_sq_ft = previous_account_sq_ft + current_account_sq_ft
                        Mid(data_collection(current_max - 1), 70, 10) = RSet(Format(previous_account_acres, "####,##0.0").ToString, 10)
                        Mid(data_collection(current_max - 1), 80, 12) = RSet(Format(previous_account_sq_ft, "####,###,##0").ToString, 12)
                    Else
                        ' A new key: remember it and keep this line by advancing current_max.
                        previous_account_number = Mid(data_collection(current_max), 1, 9)
                        previous_account_code = Mid(data_collection(current_max), 10, 20)
                        current_max = current_max + 1
                    End If
                Else
                    previous_account_number = Mid(data_collection(current_max), 1, 9)
                    previous_account_code = Mid(data_collection(current_max), 10, 20)
                    current_max = current_max + 1
                End If
                ' One progress step per line read, capped at Maximum, which Export_Recap set from
                ' b_max_base_rcds.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                End If
            End While
            ' data_max is the index of the last kept line; an empty file leaves it at -1.
            data_max = current_max - 1
        Catch excpt As System.Exception
            MsgBox("Process_Data_Collection rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Process_Sort_Code() '10/26/05 Added for UVRCPN75
        'Sort by Account Number
        'Use Bubble Sort
        Try
            ' Bubble sort of data_collection(0..data_max) on the first nine characters (type and
            ' code in Export_Write's layout), repeated until a pass makes no swap. It starts True
            ' so the first pass runs. Pairs with equal keys are never swapped, so lines within a
            ' key keep the order Process_Data_Collection left them in.
            made_a_switch = True
            ProgressBar1.Value = 0
            Do Until made_a_switch = False
                Dim current_record As Integer
                current_record = 0
                made_a_switch = False
                ' Each pass moves the progress bar one step and wraps back to 1 at Maximum, then
                ' yields so processed_quit can stop the sort between passes.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                Else
                    ProgressBar1.Value = 1
                End If
                My.Application.DoEvents()
                If processed_quit Then
                    Exit Sub
                End If
                ' Compare neighbour pairs up to data_max, and end the pass early at an empty next
                ' slot. Example: a line starting BLDG101 followed by one starting ALND07 is
                ' swapped, because B sorts after A.
                Do Until current_record >= data_max
                    If data_collection(current_record + 1) = Nothing Then Exit Do
                    If Mid(data_collection(current_record), 1, 9) > Mid(data_collection(current_record + 1), 1, 9) Then
                        made_a_switch = True
                        Dim temp_string As String
                        temp_string = data_collection(current_record)
                        data_collection(current_record) = data_collection(current_record + 1)
                        data_collection(current_record + 1) = temp_string
                    End If
                    current_record = current_record + 1
                Loop
            Loop
        Catch excpt As System.Exception
            MsgBox("Process_Sort_Code rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Process_Sort_Name() '10/26/05 Added for UVRCPN75
        'Use Bubble Sort
        Try
            ' Sorts within each run of adjacent records that share the first nine characters,
            ' ordering them by characters 50 to 69 (the owner field in Export_Write's layout). It
            ' therefore expects Process_Sort_Code to have grouped those runs. Each run is bubble
            ' sorted from start_process until a pass makes no swap, and then start_process moves
            ' to end_process, the first record of the next run.
            Dim current_account_number As String
            Dim start_process As Integer
            Dim current_record As Integer
            Dim end_process As Integer
            Dim processed_one_block As Boolean

            ProgressBar1.Value = 0

            ' current_account_number holds the key of the run being sorted.
            current_account_number = Mid(data_collection(0), 1, 9)
            start_process = 0
            processed_one_block = False
            Do
                made_a_switch = True
                Do Until made_a_switch = False
                    current_record = start_process
                    made_a_switch = False
                    If ProgressBar1.Value < ProgressBar1.Maximum Then
                        ProgressBar1.Value = ProgressBar1.Value + 1
                    Else
                        ProgressBar1.Value = 1
                    End If
                    My.Application.DoEvents()
                    If processed_quit Then
                        Exit Sub
                    End If
                    processed_one_block = False
                    Do Until processed_one_block = True
                        ' At the run's first record, a different key on the next record means the
                        ' run has only one record: it is marked done, and end_process is set to
                        ' the next index without any comparison. If that record is data_max, the
                        ' passes stop here.
                        If current_record = start_process Then
                            If Mid(data_collection(current_record), 1, 9) = Mid(data_collection(current_record + 1), 1, 9) Then
                            Else
                                processed_one_block = True
                                If current_record = data_max Then
                                    made_a_switch = False
                                    Exit Do
                                End If
                                end_process = current_record + 1
                                Exit Do
                            End If
                        End If
                        ' A record whose characters 50 to 69 are empty is left in place and not
                        ' compared; otherwise the pair is swapped when the first name sorts after
                        ' the second.
                        If Mid(data_collection(current_record), 50, 20) = Nothing Then
                        ElseIf Mid(data_collection(current_record), 50, 20) > Mid(data_collection(current_record + 1), 50, 20) Then
                            made_a_switch = True
                            Dim temp_string As String
                            temp_string = data_collection(current_record)
                            data_collection(current_record) = data_collection(current_record + 1)
                            data_collection(current_record + 1) = temp_string
                        End If

                        '---- Get the next record
                        current_record = current_record + 1
                        ' After each step the run ends past data_max, or when the following
                        ' record's key differs from current_account_number, so comparisons never
                        ' cross into the next run; end_process then names the next run's first
                        ' record.
                        If current_record > data_max Then
                            processed_one_block = True
                            end_process = data_max
                        Else
                            If Mid(data_collection(current_record + 1), 1, 9) = current_account_number Then
                                '---- Do nothing we are still in the same account
                            Else
                                processed_one_block = True
                                end_process = current_record + 1
                            End If
                        End If
                    Loop
                Loop

                ' Stop once the next run would start at or beyond data_max.
                If end_process = data_max Or end_process > data_max Then Exit Do

                '---- Set up for next block of data
                current_account_number = Mid(data_collection(end_process), 1, 9)
                start_process = end_process
            Loop
        Catch excpt As System.Exception
            MsgBox("Process_Sort_Name rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Process_Output_Sorted_File() '10/26/05 Added for UVRCPN75
        Try
            ' Date and time are captured once, before any retry prompt, and become the header line
            ' written as date,time.
            File_DateString = DateString
            File_TimeString = TimeString
            Dim current_sequence_number As Integer
            Dim retry_open As MsgBoxResult
            Dim open_succeeded As Boolean

            ' Searches UVRECAP.S00 to UVRECAP.S99 for the first name not on disk and opens a
            ' writer on it. If all 100 exist, Yes retries after files are deleted, No skips
            ' saving, and Cancel also sets cancel_request. retry_open is assigned only by that
            ' prompt, and any value other than No or Cancel goes on to writing. When
            ' sorted_recap_opened is already True, the search is skipped and the existing sw is
            ' used.
            Do
                open_succeeded = False
                current_sequence_number = 0
                If sorted_recap_opened Then
                Else
                    Do While open_succeeded = False And current_sequence_number <= 99
                        If File.Exists(MyPath & "\UVRECAP.S" & Format(current_sequence_number, "00")) Then
                            current_sequence_number += 1
                        Else
                            open_succeeded = True
                        End If
                    Loop
                    If current_sequence_number > 99 Then
                        retry_open = MsgBox("You have 100 sorted recaps.  " & vbCr & "You must delete some in order to save this sorted recap." & vbCr & "Click Yes to Retry, when you have deleted some sorted recaps" & vbCr & "Click No to continue and this will not save the sorted recap" & vbCr & "Click Cancel to Abort this run.", MsgBoxStyle.YesNoCancel)
                    Else
                        sorted_recap_opened = True
                        ' sw is the field shared with Export_Recap and Export_Write, so this
                        ' replaces the writer they use.
                        sw = New StreamWriter(MyPath & "\UVRECAP.S" & Format(current_sequence_number, "00"))
                        Exit Do
                    End If
                End If
            Loop Until retry_open <> MsgBoxResult.Yes

            If retry_open = MsgBoxResult.No Then
                Exit Sub
            ElseIf retry_open = MsgBoxResult.Cancel Then
                cancel_request = True
                Exit Sub
            End If

            sw.Write(File_DateString)
            sw.Write(",")
            sw.WriteLine(File_TimeString)

            current_sequence_number = 0
            ' Write records 0 to data_max, one per line, stopping after a record whose next slot
            ' is empty.
            Do While current_sequence_number <= data_max
                sw.WriteLine(data_collection(current_sequence_number))
                If data_collection(current_sequence_number + 1) = Nothing Then
                    Exit Do
                End If
                current_sequence_number += 1
            Loop
            ' Clearing sorted_recap_opened lets the next call search for a new sequence number.
            sw.Close()
            sorted_recap_opened = False


        Catch excpt As System.Exception
            MsgBox("Process_Output_Sorted_File rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Btrieve_Defaults()
        Try
            ' Key number 2 is passed to both Btrieve_Normal_Read calls in Process_Get.
            u011_key_nr = 2
            ' temp_selfil_line becomes a 305-character buffer of NUL characters.
            temp_selfil_line = StrDup(305, Chr(0)) '10/26/05 Added for SelFil Btr calls
            ' card_type slots 0 to 5 hold 1 to 6, matching the six cards Process_Get exports;
            ' slots 6 to 8 are 0.
            rtn.card_type(0) = 1
            rtn.card_type(1) = 2
            rtn.card_type(2) = 3
            rtn.card_type(3) = 4
            rtn.card_type(4) = 5
            rtn.card_type(5) = 6
            rtn.card_type(6) = 0
            rtn.card_type(7) = 0
            rtn.card_type(8) = 0
        Catch excpt As System.Exception
            MsgBox("Btrieve_Defaults rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Export_Recap()
        Try
            ' The first call deletes any old UVRECAP.00 and opens a new writer;
            ' export_recap_opened keeps later calls appending to the same file for the rest of the
            ' run.
            If export_recap_opened = False Then '10/26/05 Added for export routine
                If File.Exists(MyPath & "\UVRECAP.00") Then File.Delete(MyPath & "\UVRECAP.00")
                export_recap_opened = True '10/26/05 Added for export routine
                sw = New StreamWriter(MyPath & "\UVRECAP.00")
            End If

            ' The progress bar maximum is set once, from the record count reported by the first
            ' read.
            If progress_bar_max_set = True Then
            Else
                progress_bar_max_set = True
                ProgressBar1.Maximum = b_max_base_rcds
                ProgressBar1.Value = 1
                ProgressBar1.Refresh()
                ProgressBar1.Update()
            End If

            ' Account, map-block-lot and owner come from card 1 and go on every line this record
            ' writes.
            export_account = export_raw_data(1, 2)
            export_map_block_lot = export_raw_data(1, 26)

            export_owner = export_raw_data(1, 3)
            ' Card 2 fields 33 to 38 are codes paired with values in fields 69 to 74, an offset of
            ' 36; a code of 0 or an empty code writes nothing. A one-character code is padded with
            ' 0, so code 7 at yrnbr 0 writes 07 with the value from field 69.
            For yrnbr = 0 To 5
                If export_raw_data(2, 33 + yrnbr) = "0" Or export_raw_data(2, 33 + yrnbr) = Nothing Then
                Else
                    export_type = "ALND"
                    export_code = export_raw_data(2, 33 + yrnbr)
                    If Len(export_code) = 1 Then export_code = "0" & export_code
                    export_qty = "1.0"
                    export_value = export_raw_data(2, 69 + yrnbr)
                    Call Export_Write()
                End If
            Next yrnbr

            ' Fields 92 to 95 pair with values in fields 124 to 127, an offset of 32;
            ' one-character codes get an S prefix, so 3 becomes S3.
            For yrnbr = 0 To 3
                If export_raw_data(2, 92 + yrnbr) = "0" Or export_raw_data(2, 92 + yrnbr) = Nothing Then
                Else
                    export_type = "ALND"
                    export_code = export_raw_data(2, 92 + yrnbr)
                    If Len(export_code) = 1 Then export_code = "S" & export_code
                    export_qty = "1.0"
                    export_value = export_raw_data(2, 124 + yrnbr)
                    Call Export_Write()
                End If
            Next yrnbr

            ' Fields 12 to 14 pair with values in fields 30 to 32, an offset of 18; one-character
            ' codes get an L prefix.
            For yrnbr = 0 To 2
                If export_raw_data(2, 12 + yrnbr) = "0" Or export_raw_data(2, 12 + yrnbr) = Nothing Then
                Else
                    export_type = "ALND"
                    export_code = export_raw_data(2, 12 + yrnbr)
                    If Len(export_code) = 1 Then export_code = "L" & export_code
                    export_qty = "1.0"
                    export_value = export_raw_data(2, 30 + yrnbr)
                    Call Export_Write()
                End If
            Next yrnbr

            ' Card 1 field 117 chooses the building section: R reads cards 3 and 4, C reads cards
            ' 5 and 6, and any other value writes no BLDG lines.
            If export_raw_data(1, 117) = "R" Then
                ' Card 3 field 71, when present, writes a line with the fixed code 101 and a
                ' quantity of 1.0.
                If export_raw_data(3, 71) = Nothing Then
                Else
                    export_type = "BLDG"
                    export_code = "101"
                    export_qty = "1.0"
                    export_value = export_raw_data(3, 71)
                    Call Export_Write()
                End If

                ' Card 4 fields 2 to 8 are codes prefixed with R, fields 9 to 15 are quantities
                ' and fields 86 to 92 are values; .0 is appended to the quantity, so 2 becomes
                ' 2.0.
                For yrnbr = 0 To 6
                    If Len(export_raw_data(4, 2 + yrnbr)) = 0 Or export_raw_data(4, 2 + yrnbr) = Nothing Then
                    Else
                        export_type = "BLDG"
                        export_code = "R" & export_raw_data(4, 2 + yrnbr)
                        export_qty = export_raw_data(4, 9 + yrnbr) & ".0"
                        export_value = export_raw_data(4, 86 + yrnbr)
                        Call Export_Write()
                    End If
                Next yrnbr
            End If

            If export_raw_data(1, 117) = "C" Then
                ' Card 5 field 5 is written as the code itself, with its value from field 177.
                If export_raw_data(5, 5) = Nothing Then
                Else
                    export_type = "BLDG"
                    export_code = export_raw_data(5, 5)
                    export_qty = "1.0"
                    export_value = export_raw_data(5, 177)
                    Call Export_Write()
                End If

                ' Card 6 fields 2 to 7 are codes prefixed with C, with values in fields 56 to 61
                ' and a fixed quantity of 1.0.
                For yrnbr = 0 To 5
                    If Len(export_raw_data(6, 2 + yrnbr)) = 0 Or export_raw_data(6, 2 + yrnbr) = Nothing Then
                    Else
                        export_type = "BLDG"
                        export_code = "C" & export_raw_data(6, 2 + yrnbr)
                        export_qty = "1.0"
                        export_value = export_raw_data(6, 56 + yrnbr)
                        Call Export_Write()
                    End If
                Next yrnbr
            End If

            ' One progress step per record exported, capped at Maximum.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value = ProgressBar1.Value + 1
            End If
        Catch excpt As System.Exception
            MsgBox("Export_Recap rtn failed: " & excpt.ToString())
        End Try
    End Sub

    Public Sub Export_Write()
        Try
            ' Writes one fixed-width line of 91 characters: type in columns 1-4, code 5-9, account
            ' 10-29, right-aligned map-block-lot 30-49, owner 50-69, quantity 70-79 and
            ' right-aligned value 80-91. LSet and RSet pad or cut each field to its width, which
            ' keeps the columns that Process_Data_Collection and both sorts slice by position.
            sw.Write(LSet(export_type, 4))
            sw.Write(LSet(export_code, 5))
            sw.Write(LSet(export_account, 20))
            sw.Write(RSet(export_map_block_lot, 20))
            sw.Write(LSet(export_owner, 20))
            sw.Write(RSet(export_qty, 10))
            sw.WriteLine(RSet(export_value, 12))
            ' Only lines from the base record (series card 1) are counted in total_write.
            If current_series_card = 1 Then total_write = total_write + 1 '10/26/05 Added for UVRCPN75
        Catch excpt As System.Exception
            MsgBox("Export_Write rtn failed: " & excpt.ToString())

        End Try
    End Sub

    Public Sub Export_Data()
        Dim wrk_display As String
        Try

            ' Decodes every field of card which_card from rtn.DBuf(which_card) into a display
            ' string stored at export_raw_data(which_card, fieldnbr). The layout tables
            ' nc_max_card_factors, nf_type, nf_pos, nf_size and nf_format are indexed from zero,
            ' hence which_card - 1 and fieldnbr - 1, while export_raw_data uses the one-based
            ' numbers that Export_Recap reads.
            wrk_display = Nothing
            For fieldnbr = 1 To nc_max_card_factors(which_card - 1)
                ' An empty card buffer ends the export with nothing stored, so the row stays as
                ' Process_Get last cleared it.
                If rtn.DBuf(which_card) = Nothing Then
                    Exit Sub
                End If
                Select Case nf_type(which_card - 1, fieldnbr - 1)
                    Case CNST.FT.NCHAR
                        Dim wrk_string As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        ' NCHAR fields are shown as the hex text from rtn.Convert_String_to_Hex.
                        wrk_display = rtn.Convert_String_to_Hex(wrk_string)
                        ' On card 1 the first three bytes are also reversed and padded with a NUL
                        ' to four bytes before integer conversion, so bytes b1 b2 b3 become b3 b2
                        ' b1 NUL; the result is appended in parentheses after the hex.
                        If which_card = 1 Then
                            Dim true_int_string As String
                            Dim cnvrt_int_string As Integer
                            true_int_string = Mid(wrk_string, 3, 1)
                            true_int_string = true_int_string & Mid(wrk_string, 2, 1)
                            true_int_string = true_int_string & Mid(wrk_string, 1, 1)
                            true_int_string = true_int_string & Chr(0)
                            cnvrt_int_string = rtn.Convert_String_to_True_Integer(true_int_string)
                            wrk_display = wrk_display & "(" & cnvrt_int_string.ToString & ")"
                        End If
                    Case CNST.FT.ALPHA
                        Dim wrk_string As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        ' rtn.WipeOut processes the text before it is cut to the field size; RTrim
                        ' then removes the added space and any other trailing spaces.
                        wrk_string = rtn.WipeOut(wrk_string)
                        wrk_display = Mid(wrk_string, 1, nf_size(which_card - 1, fieldnbr - 1)) & " "
                        wrk_display = RTrim(wrk_display)
                    Case CNST.FT.INTEGER
                        Dim cnvrt_integer As Short
                        Dim field_format As String
                        Dim wrk_string As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        cnvrt_integer = rtn.Convert_String_to_Integer(wrk_string)
                        ' The display format is looked up in nr_format through the field's
                        ' nf_format index and prepared by Prep_Format.
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_integer, field_format))
                    Case CNST.FT.SINGLE
                        Dim cnvrt_single As Single
                        Dim field_format As String
                        Dim wrk_string As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        cnvrt_single = rtn.Convert_String_to_Single(wrk_string)
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_single, field_format))
                    Case CNST.FT.DOUBLE
                        Dim cnvrt_double As Double
                        Dim field_format As String
                        Dim wrk_string As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        cnvrt_double = rtn.Convert_String_to_Double(wrk_string)
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_double, field_format))
                    Case CNST.FT.BYTE
                        Dim cnvrt_byte As Byte
                        Dim field_format As String
                        ' BYTE and DTE both take Asc of the slice, which is the code of its first
                        ' character only, and format it as a number.
                        cnvrt_byte = Asc(Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1)))
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_byte, field_format))
                    Case CNST.FT.DTE
                        Dim cnvrt_byte As Byte
                        Dim field_format As String
                        cnvrt_byte = Asc(Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1)))
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_byte, field_format))
                    Case CNST.FT.BI
                        Dim wrk_string As String
                        Dim cnvrt_integer As Integer
                        Dim field_format As String
                        wrk_string = Mid(rtn.DBuf(which_card), nf_pos(which_card - 1, fieldnbr - 1), nf_size(which_card - 1, fieldnbr - 1))
                        ' BI fields use the same true-integer conversion as the card 1 NCHAR
                        ' value, but without reordering the bytes.
                        cnvrt_integer = rtn.Convert_String_to_True_Integer(wrk_string)
                        field_format = Prep_Format(nr_format(nf_format(which_card - 1, fieldnbr - 1)))
                        wrk_display = RTrim(Format(cnvrt_integer, field_format))
                End Select
                export_raw_data(which_card, fieldnbr) = wrk_display
            Next fieldnbr
        Catch excpt As System.Exception
            MsgBox("Export_Data rtn failed: " & excpt.ToString())
        End Try


    End Sub
End Class
