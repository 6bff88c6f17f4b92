' Walks the records of a Btrieve file from Get_First through Get_Next and brings five per-record
' card counts into line with each record's MAX SUB CARD value, logging every change to the sw
' writer. Update_Sub_Card_Counts drives the whole pass: it reads a field by setting which_card and
' which_factor, calling Export_Data and taking temp_export_field, stages changed values through
' Update_Live_Data, and commits a record once with Process_Update. Progress, totals and errors go
' to the form's labels and the log. SectionBusy acts as a re-entry guard and is cleared on every
' exit path that set it.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    'MAX SUB CARD item number = 13231
    'LCI item number = 3161

    Public Sub Update_Sub_Card_Counts()
        ' card_index is only the counter for zeroing the totals below; once that loop ends it
        ' holds 7.
        Dim card_index As Integer
        Dim roll_type
        Try
            If SectionBusy = True Then Exit Sub 'Ensure that this section is not still busy from the previous Timer loop
            SectionBusy = True

            Button_Do2.Enabled = False
            Me.Doing_Delete = False
            Me.fatal_error_msg = False
            Lbl_Processing.Text = "Update Sub Card Counts"
            sw.WriteLine("   ===Update Sub Card Counts")
            Lbl_Start.Text = Now
            sw.WriteLine(Space(indent) & "Start Time = " & Lbl_Start.Text)
            Lbl_Finish.Text = " "
            ' Fills Form1.rtn.card_type slots 0 through 5 with card types 1 through 6 before
            ' Get_First is called.
            Form1.rtn.card_type(0) = 1
            Form1.rtn.card_type(1) = 2
            Form1.rtn.card_type(2) = 3
            Form1.rtn.card_type(3) = 4
            Form1.rtn.card_type(4) = 5
            Form1.rtn.card_type(5) = 6
            ResParcel = 0
            ComParcel = 0
            how_many_cycled = 0
            ' Slots 1 to 6 are zeroed, but the loop uses only slots 1 to 5, each one less than the
            ' CardNum it logs, so slot 1 counts card 2 (land) and slot 5 counts card 6.
            For card_index = 1 To 6
                UpdatedSubCardCount(card_index) = 0
            Next card_index
            Parcel = 0
            DbCorrupt = 0
            MaxSubCardErr = 0
            LCIErr = 0

            SetNbr = 1
            u011_key_nr = 1

            temp_selfil_line = StrDup(305, Chr(0)) 'Create a blank string of selfil_len bytes
            ' which_card stays 1 for the whole pass, so every field comes from card 1;
            ' which_factor picks the field and must be set before each Export_Data, whose result
            ' is read from temp_export_field.
            which_card = 1
            which_factor = 1

            ' A nonzero BStat skips the loop but still runs End_of_File, so the close, the
            ' all-zero totals and the SectionBusy reset still happen.
            Get_First()
            If (Form1.rtn.BStat <> 0) Then
                MsgBox(Form1.rtn.BStat)
                GoTo End_of_File
            End If
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "  PPN     LCI  CARD  OLD  NEW")
            sw.WriteLine(Space(indent) & "--------  ---  ----  ---  ---")
            ' Leaves only by GoTo, either to End_of_File when Get_Next reports end of file or to
            ' Display_Error on bad data, or by an exception into the Catch.
            While True

                do_an_update = False
                '9008 - parcel key (PPN)
                which_factor = 1
                Export_Data()
                uscc_ppn = temp_export_field 'for error messages
                ' CLng throws on a non-numeric PPN, which lands in the Catch and ends the pass
                ' without the summary lines.
                Parcel = CLng(uscc_ppn)
                ' Refreshes the display once per max_cycle records; resetting to 1 counts the
                ' current record, so with max_cycle 100 the refresh falls on records 101, 201, 301
                ' and so on.
                how_many_cycled = how_many_cycled + 1
                If how_many_cycled > max_cycle Then
                    Update_Display()
                    how_many_cycled = 1
                End If
                '15024 - roll type indicator (LCI)
                which_factor = 2
                Export_Data()
                roll_type = temp_export_field
                '13231 - MAX SUB CARD
                which_factor = MaxSubCardItem
                Export_Data()
                ' Count fields must have type 2 or 7; both inequalities must hold for the error,
                ' so any other type stops the pass with 103.
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 103
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    ' MaxSubCard is the target for every count below; a value of 0 or 256 stops
                    ' the pass with error 104.
                    MaxSubCard = CInt(temp_export_field)
                    If ((MaxSubCard < 1) Or (MaxSubCard > 255)) Then
                        uscc_error = 104
                        GoTo Display_Error
                    End If
                End If
                '3161 - LCI
                which_factor = LCIItem
                Export_Data()
                ' LCI must be type 1, and its value must be exactly "R" or "C"; anything else,
                ' including blanks, stops the pass with error 111.
                If (Form1.nf_type(which_card - 1, which_factor - 1) <> 1) Then
                    uscc_error = 105
                    GoTo Display_Error
                Else
                    ' FactorPosition is refreshed for each factor before Update_Live_Data can be
                    ' called for it.
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    LCI = temp_export_field
                    ' This value selects the rules below: "R" keeps the residential counts equal
                    ' to MaxSubCard and zeroes the commercial ones, "C" does the reverse.
                    Select Case LCI
                        Case "R"
                            ResParcel = ResParcel + 1
                        Case "C"
                            ComParcel = ComParcel + 1
                        Case Else
                            uscc_error = 111
                            GoTo Display_Error
                    End Select
                End If

                '5061 - MAX LAND CARD
                which_factor = MaxLandCardItem
                Export_Data()
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 122
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    MaxLandCard = CInt(temp_export_field)
                    ' The land count follows MaxSubCard whatever the LCI; with MaxSubCard 3 and
                    ' MaxLandCard 2, 3 is staged, slot 1 rises by one and a line for card 2 shows
                    ' 2 then 3.
                    If (MaxLandCard <> MaxSubCard) Then
                        update_live_data_text = MaxSubCard
                        Update_Live_Data()
                        do_an_update = True
                        UpdatedSubCardCount(1) = UpdatedSubCardCount(1) + 1
                        CardNum = 2
                        OldValue = MaxLandCard
                        NewValue = MaxSubCard
                        USCC_PrintLine()
                    End If
                End If
                '6061 - MAX RES BLDG
                which_factor = MaxResBldgCardItem
                Export_Data()
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 123
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    MaxResBldgCard = CInt(temp_export_field)
                    ' With LCI "R" and MaxSubCard 4, a stored 2 becomes 4; with LCI "C", a stored
                    ' 2 becomes 0. An equal value, or 0 for "C", stages nothing.
                    If (LCI = "R") Then
                        If (MaxResBldgCard <> MaxSubCard) Then
                            update_live_data_text = MaxSubCard
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(2) = UpdatedSubCardCount(2) + 1
                            CardNum = 3
                            OldValue = MaxResBldgCard
                            NewValue = MaxSubCard
                            USCC_PrintLine()
                        End If
                    Else
                        If (MaxResBldgCard <> 0) Then
                            update_live_data_text = 0
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(2) = UpdatedSubCardCount(2) + 1
                            CardNum = 3
                            OldValue = MaxResBldgCard
                            NewValue = 0
                            USCC_PrintLine()
                        End If
                    End If
                End If
                '7061 - MAX RES OBY
                which_factor = MaxResObyCardItem
                Export_Data()
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 124
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    MaxResObyCard = CInt(temp_export_field)
                    ' Same rule as the residential building count, kept in slot 3 and logged as
                    ' card 4.
                    If (LCI = "R") Then
                        If (MaxResObyCard <> MaxSubCard) Then
                            update_live_data_text = MaxSubCard
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(3) = UpdatedSubCardCount(3) + 1
                            CardNum = 4
                            OldValue = MaxResObyCard
                            NewValue = MaxSubCard
                            USCC_PrintLine()
                        End If
                    Else
                        If (MaxResObyCard <> 0) Then
                            update_live_data_text = 0
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(3) = UpdatedSubCardCount(3) + 1
                            CardNum = 4
                            OldValue = MaxResObyCard
                            NewValue = 0
                            USCC_PrintLine()
                        End If
                    End If
                End If
                '8061 - MAX COM BLDG
                which_factor = MaxComBldgCardItem
                Export_Data()
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 125
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    MaxComBldgCard = CInt(temp_export_field)
                    ' Mirror of the residential rules: commercial counts follow MaxSubCard only
                    ' when LCI is "C" and are forced to 0 for "R".
                    If (LCI = "C") Then
                        If (MaxComBldgCard <> MaxSubCard) Then
                            update_live_data_text = MaxSubCard
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(4) = UpdatedSubCardCount(4) + 1
                            CardNum = 5
                            OldValue = MaxComBldgCard
                            NewValue = MaxSubCard
                            USCC_PrintLine()
                        End If
                    Else
                        If (MaxComBldgCard <> 0) Then
                            update_live_data_text = 0
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(4) = UpdatedSubCardCount(4) + 1
                            CardNum = 5
                            OldValue = MaxComBldgCard
                            NewValue = 0
                            USCC_PrintLine()
                        End If
                    End If
                End If
                '9061 - MAX COM OBY
                which_factor = MaxComObyCardItem
                Export_Data()
                If ((Form1.nf_type(which_card - 1, which_factor - 1) <> 2) And (Form1.nf_type(which_card - 1, which_factor - 1) <> 7)) Then
                    uscc_error = 126
                    GoTo Display_Error
                Else
                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                    MaxComObyCard = CInt(temp_export_field)
                    ' Same commercial rule, kept in slot 5 and logged as card 6.
                    If (LCI = "C") Then
                        If (MaxComObyCard <> MaxSubCard) Then
                            update_live_data_text = MaxSubCard
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(5) = UpdatedSubCardCount(5) + 1
                            CardNum = 6
                            OldValue = MaxComObyCard
                            NewValue = MaxSubCard
                            USCC_PrintLine()
                        End If
                    Else
                        If (MaxComObyCard <> 0) Then
                            update_live_data_text = 0
                            Update_Live_Data()
                            do_an_update = True
                            UpdatedSubCardCount(5) = UpdatedSubCardCount(5) + 1
                            OldValue = MaxComObyCard
                            NewValue = 0
                            CardNum = 6
                            USCC_PrintLine()
                        End If
                    End If
                End If

                ' All five checks stage their changes first, so one Process_Update writes every
                ' change for the record at once; a record with no change is not written.
                If do_an_update = True Then
                    Process_Update()
                    do_an_update = False
                End If

                ' Get_Next advances to the following record and sets EOFile, which is tested
                ' before the next pass of the loop.
                Get_Next()

                If (EOFile <> 0) Then
                    GoTo End_of_File
                End If

                ' DoEvents lets the form repaint its labels during a long pass; SectionBusy keeps
                ' a timer tick from starting the method again meanwhile.
                My.Application.DoEvents()
            End While

End_of_File:
            ' Reached on normal end of file, on a failed Get_First and after any data error, so
            ' the file is closed and totals are logged in all three cases.
            Update_Display()
            Form1.rtn.Btrieve_Close(0, 0)
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "                     Land  ResBldg   ResOby  ComBldg   ComOby")
            sw.WriteLine(Space(indent) & "                    -----  -------   ------  -------   ------")
            ' Each total is right-aligned in five characters with four spaces between columns, so
            ' 42 prints as three spaces then 42; slot 6 is not printed.
            sw.WriteLine(Space(indent) & "Updated card counts " &
                        RSet(Format(UpdatedSubCardCount(1), "####0"), 5) & Space(4) & RSet(Format(UpdatedSubCardCount(2), "####0"), 5) & Space(4) & RSet(Format(UpdatedSubCardCount(3), "####0"), 5) & Space(4) & RSet(Format(UpdatedSubCardCount(4), "####0"), 5) & Space(4) & RSet(Format(UpdatedSubCardCount(5), "####0"), 5))
            sw.WriteLine("")
            Lbl_Finish.Text = Now
            sw.WriteLine(Space(indent) & "Stop Time  = " & Lbl_Finish.Text)
            sw.WriteLine("   ===End Update Sub Card Counts")
            SectionBusy = False

            Exit Sub
' A data error stops the whole pass at the current record: changes already staged for that record
' skip Process_Update, and no later record is read.
Display_Error:
            Select Case uscc_error
                Case 101
                    print_msg = "Btrieve error" + Str(Form1.rtn.BStat) + " in operation" + Str(Me.op_code) + " for card" + Str(card_index)
                Case 102
                    print_msg = "Btrieve error" + Str(Form1.rtn.BStat) + " in operation" + Str(Me.op_code)
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case 103
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX SUB CARD"
                Case 104
                    print_msg = "Invalid value (" + LTrim(Str(MaxSubCard)) + ") for MAX SUB CARD"
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case 105
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for LCI"
                Case 106
                    print_msg = "MAX SUB CARD item number not found in system initialization file"
                Case 107
                    print_msg = "LCI item number not found in system initialization file"
                Case 108
                    print_msg = "Key" + Str(ParcelKeyNum) + " is not unique"
                Case 109
                    print_msg = "Key" + Str(ParcelKeyNum) + " is not valid"
                Case 111
                    print_msg = "Invalid value (" + LCI + ") for LCI"
                    print_msg = print_msg & " (PPN =" & Str(Parcel) & ")"
                Case 112
                    print_msg = "MAX LAND item number not found in system initialization file"
                Case 113
                    print_msg = "MAX RES BLDG item number not found in system initialization file"
                Case 114
                    print_msg = "MAX RES OBY item number not found in system initialization file"
                Case 115
                    print_msg = "MAX COM BLDG item number not found in system initialization file"
                Case 116
                    print_msg = "MAX COM OBY item number not found in system initialization file"
                Case 122
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX LAND CARD"
                Case 123
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX RES BLDG CARD"
                Case 124
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX RES OBY CARD"
                Case 125
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX COM BLDG CARD"
                Case 126
                    print_msg = "Unexpected data type" + Str(Form1.nf_type(which_card - 1, which_factor - 1)) + " for MAX COM OBY CARD"
                Case Else
                    print_msg = "unknown error"
            End Select

            ' The message is cut to its first 64 characters before it is logged and passed on
            ' through print_msg to Process_Fatal_Msg.
            print_msg = Strings.Left(print_msg, 64)
            sw.WriteLine(print_msg)
            Process_Fatal_Msg()

            ' Rejoins the normal ending so the close, totals, stop time and SectionBusy reset
            ' still run after an error.
            GoTo End_of_File
        Catch ex As Exception

            ' An exception skips End_of_File, so the close and the SectionBusy reset are repeated
            ' here; no totals or stop time are logged.
            Form1.rtn.Btrieve_Close(0, 0)
            MsgBox("Update_Sub_Card_Counts rtn failed: " & ex.ToString)
            SectionBusy = False
        End Try
    End Sub

End Class
