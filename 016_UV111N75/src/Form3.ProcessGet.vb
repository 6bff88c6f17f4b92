' Fetches a record through Form1.rtn.SelFil and shows it on the form. Process_Get makes the call
' and checks the user-abort, database-abort and end-of-file outcomes in that order. Only when a
' record was fetched does it call Populate_Key_Area and then Populate_Live_Data. Populate_Key_Area
' cuts fixed positions of the record string in Form1.rtn.DBuf(1) into the key boxes.
' Populate_Live_Data walks 38 slots set by Form2's ud_card_type and ud_item_nr arrays, gets each
' value from Export_Data through temp_export_field, and writes it to a Panel1 text box and its
' hold_textbox field. Each method catches its own exceptions and shows them in a message box
' instead of passing them on.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form



    Public Sub Process_Get()
        Try
            ' The flags are reset before SelFil so that a value left by an earlier get is not read
            ' as this get's outcome.
            user_abort = False
            Abort = 0
            EOFile = 0
            record_not_found = False
            Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, u011_key_nr, u011_low_value, u011_high_value, u011_find_nr, u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)

            ' The label is rewritten only when the count is positive, so a zero count leaves the
            ' earlier label text in place.
            If b_max_base_rcds > 0 Then
                lbl_max_records.Text = "Database Records(" & CStr(b_max_base_rcds) & ")"
            End If

            ' A user abort is tested first, then a database abort, then end of file, so only one
            ' outcome is shown for each get.
            If user_abort Then
                MsgBox("User Abort")
            Else
                If Abort <> 0 Then
                    MsgBox("Btrieve Abort")
                Else
                    ' At end of file only the key boxes are overwritten, with a single space
                    ' rather than an empty string. txt_series_card and the Panel1 boxes keep what
                    ' the last record put there.
                    If EOFile <> 0 Then
                        txt_parcel_id.Text = "End of File"
                        txt_ppn.Text = " "
                        txt_owners_name_1.Text = " "
                        txt_routing_nr.Text = " "
                        txt_map_block_lot_nr.Text = " "
                        txt_sort_property_loc.Text = " "
                        txt_side_card_nr.Text = " "
                        txt_gis_plan_code.Text = " "

                    Else
                        ' Populate_Key_Area catches its own errors, so a bad key field still lets
                        ' the live data load after it.
                        Populate_Key_Area()
                        Populate_Live_Data()
                    End If

                End If
            End If

        Catch ex As Exception
            ' ex.ToString includes the stack trace. Nothing is rethrown, so the caller carries on
            ' as if the get had finished.
            MsgBox("Process_Get rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Mid is 1-based and returns a shorter or empty string instead of failing when the record ends
    ''' before a field's start or length. A short record therefore gives blank or cut-off boxes
    ''' rather than an exception.
    ''' </summary>
    Public Sub Populate_Key_Area()
        Try

            Dim hold_year As String
            Dim integer_year As Integer
            Dim work_value As String

            ' No record is held before the first Next of a Run or after end of file: leaving a key
            ' box (the Run puts the focus in the first one) then has nothing to split.
            If Form1.rtn.DBuf(1) = Nothing Then Exit Sub

            ' The first three characters hold the value for txt_ppn. They are reversed and padded
            ' with Chr(0) to four characters before conversion, so characters A, B, C become C, B,
            ' A, Chr(0).
            hold_year = Mid(Form1.rtn.DBuf(1), 1, 3)
            work_value = Mid(hold_year, 3, 1)
            work_value = work_value & Mid(hold_year, 2, 1)
            work_value = work_value & Mid(hold_year, 1, 1)
            work_value = work_value & Chr(0)
            ' If CInt cannot make an Integer of the converted value, it throws. The Catch then
            ' ends the method before any box below is set, so those boxes keep the previous
            ' record's values.
            integer_year = CInt(Form1.rtn.Convert_String_to_True_Integer(work_value))

            txt_ppn.Text = integer_year.ToString
            ' The series card box is always set to 1 here, whatever the record holds.
            txt_series_card.Text = CStr(1)
            ' The parcel id spans positions 4 to 23 and the owner's name spans 24 to 63, so both
            ' follow the three-character number with no gap.
            txt_parcel_id.Text = Mid(Form1.rtn.DBuf(1), 4, 20)
            txt_owners_name_1.Text = Mid(Form1.rtn.DBuf(1), 24, 40)
            ' The remaining fields sit at fixed positions with gaps between them: routing 262 to
            ' 281, map/block/lot 302 to 321, sort location 400 to 439, side card 457 to 476, and
            ' plan code 712 to 751.
            txt_routing_nr.Text = Mid(Form1.rtn.DBuf(1), 262, 20)
            txt_map_block_lot_nr.Text = Mid(Form1.rtn.DBuf(1), 302, 20)
            txt_sort_property_loc.Text = Mid(Form1.rtn.DBuf(1), 400, 40)
            txt_side_card_nr.Text = Mid(Form1.rtn.DBuf(1), 457, 20)
            txt_gis_plan_code.Text = Mid(Form1.rtn.DBuf(1), 712, 40)

        Catch ex As Exception
            MsgBox("Populate_Key_Area rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Which value goes into each of the 38 boxes is decided by Form2.ud_card_type and
    ''' Form2.ud_item_nr at the same index.
    ''' </summary>
    Public Sub Populate_Live_Data()
        Try
            ' All hold fields are cleared first. A slot skipped below then ends with Nothing
            ' rather than the previous record's value, while its text box keeps its old text.
            hold_textbox1 = Nothing
            hold_textbox2 = Nothing
            hold_textbox3 = Nothing
            hold_textbox4 = Nothing
            hold_textbox5 = Nothing
            hold_textbox6 = Nothing
            hold_textbox7 = Nothing
            hold_textbox8 = Nothing
            hold_textbox9 = Nothing
            hold_textbox10 = Nothing
            hold_textbox11 = Nothing
            hold_textbox12 = Nothing
            hold_textbox13 = Nothing
            hold_textbox14 = Nothing
            hold_textbox15 = Nothing
            hold_textbox16 = Nothing
            hold_textbox17 = Nothing
            hold_textbox18 = Nothing
            hold_textbox19 = Nothing
            hold_textbox20 = Nothing
            hold_textbox21 = Nothing
            hold_textbox22 = Nothing
            hold_textbox23 = Nothing
            hold_textbox24 = Nothing
            hold_textbox25 = Nothing
            hold_textbox26 = Nothing
            hold_textbox27 = Nothing
            hold_textbox28 = Nothing
            hold_textbox29 = Nothing
            hold_textbox30 = Nothing
            hold_textbox31 = Nothing
            hold_textbox32 = Nothing
            hold_textbox33 = Nothing
            hold_textbox34 = Nothing
            hold_textbox35 = Nothing
            hold_textbox36 = Nothing
            hold_textbox37 = Nothing
            hold_textbox38 = Nothing

            ' The index runs from 1 to 38, matching the box numbers, so index 0 of the Form2
            ' arrays is never read here.
            For text_array_c As Integer = 1 To 38
                ' A card type of 0 marks an unused slot, and no export is made for it.
                If Form2.ud_card_type(text_array_c) <> 0 Then

                    ' temp_export_field is read straight after this call, so Export_Data must
                    ' leave the slot's value there. Each slot's value overwrites the one before.
                    Export_Data(Form2.ud_card_type(text_array_c), Form2.ud_item_nr(text_array_c))
                    ' The boxes and hold fields are named fields rather than an array, so each
                    ' slot number needs its own case. Adding a slot means adding a box, a hold
                    ' field and a case here.
                    Select Case text_array_c
                        Case 1
                            Panel1_Textbox1.Text = temp_export_field
                            hold_textbox1 = temp_export_field
                        Case 2
                            Panel1_Textbox2.Text = temp_export_field
                            hold_textbox2 = temp_export_field
                        Case 3
                            Panel1_Textbox3.Text = temp_export_field
                            hold_textbox3 = temp_export_field
                        Case 4
                            Panel1_Textbox4.Text = temp_export_field
                            hold_textbox4 = temp_export_field
                        Case 5
                            Panel1_Textbox5.Text = temp_export_field
                            hold_textbox5 = temp_export_field
                        Case 6
                            Panel1_Textbox6.Text = temp_export_field
                            hold_textbox6 = temp_export_field
                        Case 7
                            Panel1_Textbox7.Text = temp_export_field
                            hold_textbox7 = temp_export_field
                        Case 8
                            Panel1_Textbox8.Text = temp_export_field
                            hold_textbox8 = temp_export_field
                        Case 9
                            Panel1_Textbox9.Text = temp_export_field
                            hold_textbox9 = temp_export_field
                        Case 10
                            Panel1_Textbox10.Text = temp_export_field
                            hold_textbox10 = temp_export_field
                        Case 11
                            Panel1_Textbox11.Text = temp_export_field
                            hold_textbox11 = temp_export_field
                        Case 12
                            Panel1_Textbox12.Text = temp_export_field
                            hold_textbox12 = temp_export_field
                        Case 13
                            Panel1_Textbox13.Text = temp_export_field
                            hold_textbox13 = temp_export_field
                        Case 14
                            Panel1_Textbox14.Text = temp_export_field
                            hold_textbox14 = temp_export_field
                        Case 15
                            Panel1_Textbox15.Text = temp_export_field
                            hold_textbox15 = temp_export_field
                        Case 16
                            Panel1_Textbox16.Text = temp_export_field
                            hold_textbox16 = temp_export_field
                        Case 17
                            Panel1_Textbox17.Text = temp_export_field
                            hold_textbox17 = temp_export_field
                        Case 18
                            Panel1_Textbox18.Text = temp_export_field
                            hold_textbox18 = temp_export_field
                        Case 19
                            Panel1_Textbox19.Text = temp_export_field
                            hold_textbox19 = temp_export_field
                        Case 20
                            Panel1_Textbox20.Text = temp_export_field
                            hold_textbox20 = temp_export_field
                        Case 21
                            Panel1_Textbox21.Text = temp_export_field
                            hold_textbox21 = temp_export_field
                        Case 22
                            Panel1_Textbox22.Text = temp_export_field
                            hold_textbox22 = temp_export_field
                        Case 23
                            Panel1_Textbox23.Text = temp_export_field
                            hold_textbox23 = temp_export_field
                        Case 24
                            Panel1_Textbox24.Text = temp_export_field
                            hold_textbox24 = temp_export_field
                        Case 25
                            Panel1_Textbox25.Text = temp_export_field
                            hold_textbox25 = temp_export_field
                        Case 26
                            Panel1_Textbox26.Text = temp_export_field
                            hold_textbox26 = temp_export_field
                        Case 27
                            Panel1_Textbox27.Text = temp_export_field
                            hold_textbox27 = temp_export_field
                        Case 28
                            Panel1_Textbox28.Text = temp_export_field
                            hold_textbox28 = temp_export_field
                        Case 29
                            Panel1_Textbox29.Text = temp_export_field
                            hold_textbox29 = temp_export_field
                        Case 30
                            Panel1_Textbox30.Text = temp_export_field
                            hold_textbox30 = temp_export_field
                        Case 31
                            Panel1_Textbox31.Text = temp_export_field
                            hold_textbox31 = temp_export_field
                        Case 32
                            Panel1_Textbox32.Text = temp_export_field
                            hold_textbox32 = temp_export_field
                        Case 33
                            Panel1_Textbox33.Text = temp_export_field
                            hold_textbox33 = temp_export_field
                        Case 34
                            Panel1_Textbox34.Text = temp_export_field
                            hold_textbox34 = temp_export_field
                        Case 35
                            Panel1_Textbox35.Text = temp_export_field
                            hold_textbox35 = temp_export_field
                        Case 36
                            Panel1_Textbox36.Text = temp_export_field
                            hold_textbox36 = temp_export_field
                        Case 37
                            Panel1_Textbox37.Text = temp_export_field
                            hold_textbox37 = temp_export_field
                        Case 38
                            Panel1_Textbox38.Text = temp_export_field
                            hold_textbox38 = temp_export_field
                    End Select
                End If

            Next
        Catch ex As Exception
            ' An exception from Export_Data ends the whole loop. Later slots keep their old box
            ' text, but their hold fields have already been set to Nothing.
            MsgBox("Populate_Live_Data rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
