' Reads the header of a saved comparable sales set file, builds per-factor layout tables from 48
' pre-format slots, shows a sales set summary on screen, and reports fatal errors. loadtype fills
' the factor tables and the record length TOT_LEN, calling getformat once per active slot to build
' its display mask; opensales then compares TOT_LEN with the length stored in the file, so
' loadtype has to run first. Initial_Screen optionally reads a neighborhood index file, writes
' labels through Cmd_Display, and settles WritMode from RWFLAG and the card bytes of the current
' SelFil line. The methods share state only through class-level fields, and Process_Error can
' clear RWFLAG or WritMode before Initial_Screen reads them.
Option Strict Off
Option Explicit On
Partial Public Class Form3
	Inherits System.Windows.Forms.Form
	
	
	Public Sub Process_Error()
		
        Try
            ' ErrCode selects the message, and codes 105, 106, 109 and 110 also clear RWFLAG.
            ' Initial_Screen later reads a zero RWFLAG as "do not write to the data base". Msg1
            ' must already hold the item or comparable name for codes 105, 109 and 110.
            Select Case ErrCode
                Case 100
                    Msg = "Univers not initialized"
                    'effective 4-7-05
                Case 201
                    Msg = "Initial Printer set to 80 columns"
                Case 202
                    Msg = "Please Check Printer before continuing"
                    'end of 4-7-05
                Case 101
                    Msg = "Security is corrupt"
                Case 102
                    Msg = "Chain File Missing - This module must be run from UNIVERS"
                Case 103
                    Msg = "Wrong UNIVERS version for this module"
                Case 104
                    Msg = "Insufficient Security"
                Case 105
                    Msg = Msg1 & " item number not found in SYSTEM.INI"
                    RWFLAG = 0
                Case 106
                    Msg = "Parcel ID value in table does not match value in SYSTEM.INI"
                    RWFLAG = 0
                Case 107
                    Msg = "Card 9 not found in the database"
                    WritMode = 0
                Case 108
                    Msg = "Btrieve error"
                Case 109
                    Msg = "Data type error in comparable " & Msg1
                    RWFLAG = 0
                Case 110
                    Msg = "Data size error in comparable " & Msg1
                    RWFLAG = 0
                ' Code 255 assigns nothing, so the box shows whatever Msg already held.
                Case 255
                Case Else
                    ' Str puts a leading space before a non-negative number, and Mid(...,2)
                    ' removes it, so error 53 at Erl 20 gives "53 in section 20 ...".
                    Msg = Mid(Str(Err.Number), 2) & " in section" & Str(Erl()) & " of Comparable Sales Run Module"

            End Select
            ' Cuts the message to 64 characters before it is shown.
            Msg = Mid(Msg, 1, 64)
            MsgBox("A Fatal Error has occurred." & Chr(13) & Msg & Chr(13) & "Comp Sales processing has STOPPED.  Please correct Fatal Error and try again.", MsgBoxStyle.Critical, "FATAL ERROR")
            ' This flag is how callers learn that processing must stop. The box is only
            ' informational.
            fatal_error_msg = True

        Catch ex As Exception
            MsgBox("Process_Error rtn failed: " & ex.ToString)
        End Try
	End Sub
	
	Public Sub opensales()
        Dim response As Object

        Try
            ' A missing file is not an error. The Else branch reports an empty set with zero sales
            ' and a blank date.
            If System.IO.File.Exists(univers_generate_pathfile) = True Then
                ' Channel 15 stays open until after Get_Sales_Set_Data, so anything that routine
                ' reads from channel 15 continues from the position just past the header.
                FileOpen(15, univers_generate_pathfile, OpenMode.Binary)
                ' FileGet reads as many bytes as each field's declared type needs, so the order of
                ' these reads must match the file's header layout exactly.
                FileGet(15, NO_SALES)
                FileGet(15, existing_sales_set_len)
                CreatDate = Space(10)
                FileGet(15, CreatDate)
                ' The rest of the header is sized as the stored length minus 16. A stored length
                ' below 16 makes Space throw, and the Catch then closes the file and shows the
                ' error. loadtype keeps TOT_LEN at 16 or more for the same reason.
                temp_buffer = Space(existing_sales_set_len - 16)
                FileGet(15, temp_buffer)

                Get_Sales_Set_Data()
                FileClose(15)
                ' TOT_LEN is set only by loadtype, which must run first. fatal_error_msg is set
                ' only when Ok is not pressed.
                If existing_sales_set_len <> TOT_LEN Then
                    response = MsgBox("Comparable Format has Changed, Sales Set File must be Generated Again" & Chr(13) & "To override Press Ok, Press Cancel to ABORT.", MsgBoxStyle.OkCancel)
                    If response <> MsgBoxResult.Ok Then
                        fatal_error_msg = True
                        Exit Sub
                    End If
                End If

            Else
                NO_SALES = 0
                existing_sales_set_len = 0
                CreatDate = Space(10)
            End If


        Catch ex As Exception
            ' Closes channel 15 here too, so a failed read does not leave the file number in use
            ' for the next call.
            FileClose(15)
            MsgBox("opensales rtn failed: " & ex.ToString)
        End Try

    End Sub
	
	Public Sub loadtype()

        Try
            ' NO_FAC counts only the slots that pass the test below. Initial_Screen shows it as
            ' "Factors".
            NO_FAC = 0
            Dim X As Integer = 1
            Do Until X > 48
                ' In each 13-byte slot, byte 1 is the card and byte 2 the item. Bytes 3-6 and 7-10
                ' hold the selection weight and the adjustment as Singles, and bytes 11-13 hold
                ' the screen factor, selection type and adjustment type. A first byte of 0 or 254
                ' marks the slot as unused.
                If Asc(Mid(Form2.ud_data_pre_format(X), 1, 1)) > 0 AndAlso Asc(Mid(Form2.ud_data_pre_format(X), 1, 1)) <> 254 Then
                    gen_card = Asc(Mid(Form2.ud_data_pre_format(X), 1, 1))
                    C_CARD(X) = CStr(gen_card)
                    CrdType = gen_card
                    gen_item = Asc(Mid(Form2.ud_data_pre_format(X), 2, 1))
                    C_ITEM(X) = CStr(gen_item)
                    ' Card and item numbers are 1-based, while the Form1 type, name, format and
                    ' size tables are indexed from 0, hence the -1 on each index.
                    C_TYPE(X) = Form1.nf_type(gen_card - 1, gen_item - 1)
                    Itype = Form1.nf_type(gen_card - 1, gen_item - 1)
                    C_FNAM(X) = Form1.nf_name(gen_card - 1, gen_item - 1)
                    format_nr = Form1.nf_format(gen_card - 1, gen_item - 1)
                    FMTNO = CStr(format_nr)
                    ' getformat reads Itype, CrdType and format_nr, so the three assignments above
                    ' must come before this call. The result comes back in Mask.
                    getformat()
                    C_MSK(X) = RTrim(Mask)

                    SELWGT(X) = CStr(Form1.rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(X), 3, 4)))
                    ADJUS(X) = CStr(Form1.rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(X), 7, 4)))
                    ScrnFac(X) = Asc(Mid(Form2.ud_data_pre_format(X), 11, 1))
                    SelTyp(X) = Asc(Mid(Form2.ud_data_pre_format(X), 12, 1))
                    AdjTyp(X) = Asc(Mid(Form2.ud_data_pre_format(X), 13, 1))
                    NO_FAC = NO_FAC + 1
                End If

                X = X + 1
            Loop
            ' Adds up the stored width of each active factor. Date types 6 and 8 take 10 (the
            ' width of MM/DD/YYYY), type 5 takes 15, and any other type takes its table size. For
            ' example, one date, one type 5 and one field of size 8 give 10+15+8 = 33.
            TOT_LEN = 0
            X = 1
            Do Until X > 48
                If Val(C_CARD(X)) > 0 And C_CARD(X) <> Chr(254) Then
                    If Val(C_TYPE(X)) = 6 Or Val(C_TYPE(X)) = 8 Then
                        TOT_LEN = TOT_LEN + 10
                    ElseIf Val(C_TYPE(X)) = 5 Then
                        TOT_LEN = TOT_LEN + 15
                        C_FL(X) = 15
                    Else


                        TOT_LEN = TOT_LEN + Form1.nf_size(Val(C_CARD(X)) - 1, Val(C_ITEM(X)) - 1)
                        C_FL(X) = Form1.nf_size(Val(C_CARD(X)) - 1, Val(C_ITEM(X)) - 1)
                    End If
                End If
                X = X + 1
            Loop
            'for format compatibility
            X = 1
            ' PARM(1..7) hold card numbers and PARM(8..14) the matching items. Only pairs 1-3 and
            ' 7 add to the length, and only when both the card and the item are positive.
            Do Until X > 7
                If Val(PARM(X)) > 0 And Val(PARM(X + 7)) > 0 Then
                    If X < 4 Or X = 7 Then
                        TOT_LEN = TOT_LEN + Form1.nf_size(Val(PARM(X)) - 1, Val(PARM(X + 7)) - 1)
                        C_FLP(X) = Form1.nf_size(Val(PARM(X)) - 1, Val(PARM(X + 7)) - 1)
                        P_TYPE(X) = Form1.nf_type(Val(PARM(X)) - 1, Val(PARM(X + 7)) - 1)
                    End If
                End If
                X = X + 1
            Loop
            ' The 16-byte minimum matches the header size that opensales subtracts.
            If TOT_LEN < 16 Then
                TOT_LEN = 16
            End If

        Catch ex As Exception
            MsgBox("loadtype rtn failed: " & ex.ToString)
        End Try

    End Sub
	Public Sub getformat()

        Dim tempfmt As String
        Try
            'CHANGE EFFECTIVE 8/2/96
            'CHANGE EFFECTIVE 8/12/96
            Select Case Itype
                Case 0
                    If CrdType = 1 Then
                        Mask = "########"
                    Else
                        Mask = "######## # # #"
                    End If
                    'END OF PREVIOUS CHANGE 8/16/96
                Case 1
                    Mask = Mid(Form1.nr_format(format_nr), 1, 18)

                Case 6, 8 'dates
                    Mask = "MM/DD/YYYY"
                Case Else ' alphnum, numeric, & double
                    Mask = RTrim(Mid(Form1.nr_format(format_nr), 1, 18))
                    ' Replaces the last character of the trimmed format with "0". An empty format
                    ' makes the length -1, and Mid then throws. That error is caught below and
                    ' reported under the loadtype label.
                    Mask = Mid(Mask, 1, Len(Mask) - 1) & "0"


            End Select
            ' Brings every mask to a fixed width: 21 for type 1, 22 for type 5 and 20 for the
            ' rest. For example, the date mask MM/DD/YYYY (10 characters) falls into the Case Else
            ' and gets 10 spaces. A longer mask is cut so that its length digits plus its last
            ' character still fit the width.
            Select Case Itype
                'CHANGE EFFECTIVE 8/2/96
                Case 1
                    If Len(Mask) > 21 Then
                        tempfmt = Mid(Str(Len(Mask) - 1), 2)
                        Mask = Microsoft.VisualBasic.Left(Mask, 20 - Len(tempfmt)) & tempfmt & Microsoft.VisualBasic.Right(Mask, 1)
                    Else
                        Mask = Mask & Space(21 - Len(Mask))
                    End If
                Case 5
                    If Len(Mask) > 22 Then
                        tempfmt = Mid(Str(Len(Mask) - 2), 2)
                        Mask = Microsoft.VisualBasic.Left(Mask, 21 - Len(tempfmt)) & tempfmt & Microsoft.VisualBasic.Right(Mask, 1)
                    Else
                        Mask = Mask & Space(22 - Len(Mask))
                    End If
                Case Else
                    If Len(Mask) > 20 Then
                        tempfmt = Mid(Str(Len(Mask)), 2)
                        Mask = Microsoft.VisualBasic.Left(Mask, 19 - Len(tempfmt)) & tempfmt & Microsoft.VisualBasic.Right(Mask, 1)
                    Else
                        Mask = Mask & Space(20 - Len(Mask))
                    End If
                    'end of 8/2/96 change
            End Select


        Catch ex As Exception
            MsgBox("loadtype rtn failed: " & ex.ToString)
        End Try

    End Sub
	
	Public Sub Initial_Screen()
		Dim card_three_flg As String
        Dim index As Integer

        Try
            ' The neighborhood file is opened only when card/item pair 4 is set. Otherwise
            ' CLUST_FLG stays 0 and the group count shown is whatever TOT_CLUST already held.
            If Val(PARM(4)) > 0 And Val(PARM(11)) > 0 Then
                ' The file name is a prefix from Form1.rtn, then Form1.ul as three digits (7 gives
                ' "007"), then ".NDX", looked up in Form1.data_path.
                univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDX"
                univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id


                If System.IO.File.Exists(univers_nbhd_pathfile) = True Then
                    nbhd_string = Space(2)
                    FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary)
                    FileGet(2, nbhd_string)
                    ' The first two 2-byte fields give the number of groups and the record length.
                    ' The read that follows skips the record length plus 4 bytes before the record
                    ' itself is read.
                    TOT_CLUST = Form1.rtn.Convert_String_to_Integer(nbhd_string)
                    FileGet(2, nbhd_string)
                    nbhd_rcd_lgth = Form1.rtn.Convert_String_to_Integer(nbhd_string)
                    nbhd_string = Space(nbhd_rcd_lgth + 8 - 4)
                    FileGet(2, nbhd_string)
                    nbhd_string = Space(nbhd_rcd_lgth)
                    FileGet(2, nbhd_string)
                    ' LSet pads or cuts the converted value to exactly two characters.
                    FFP(4) = LSet(Form1.rtn.Convert_String_to_Integer(nbhd_string).ToString(), 2)
                    nbhd_string = Space(4)
                    FileGet(2, nbhd_string)
                    CL_NDX = Form1.rtn.Convert_String_to_True_Integer(nbhd_string).ToString()
                    nbhd_string = Space(4)
                    FileGet(2, nbhd_string)
                    CL_NO = Form1.rtn.Convert_String_to_True_Integer(nbhd_string).ToString()
                    FileClose(2)
                    ' A CLUST_FLG of -1 marks that the neighborhood data was loaded.
                    CLUST_FLG = -1
                Else
                    CLUST_FLG = 0
                End If
            Else
                CLUST_FLG = 0
            End If
            Dim LINLEN As Integer = TOT_LEN
            ' Cmd_Display reads row_value, col_value and display_string, so all three are set
            ' before each call.
            row_value = 2
            col_value = 27
            display_string = "Sales Set File Information"
            Cmd_Display()

            row_value = 3
            col_value = 10
            display_string = "Parcels:"
            Cmd_Display()

            row_value = 3
            col_value = 19
            display_string = CStr(NO_SALES)
            Cmd_Display()

            row_value = 3
            col_value = 27
            display_string = "Neighborhood Groups:"
            Cmd_Display()

            row_value = 3
            col_value = 48
            display_string = CStr(TOT_CLUST)
            Cmd_Display()

            row_value = 3
            col_value = 58
            display_string = "Factors:"
            Cmd_Display()

            If Printer <> 0 Then
                row_value = 3
                col_value = 67
                display_string = CStr(NO_FAC)
                Cmd_Display()

            Else
                row_value = 3
                col_value = 67
                display_string = CStr(NO_FAC)
                Cmd_Display()
            End If

            row_value = 4
            col_value = 10
            display_string = "Table: "
            Cmd_Display()

            row_value = 4
            col_value = 17
            display_string = Tbl
            Cmd_Display()


            row_value = 4
            col_value = 54
            display_string = "Creation Date: "
            Cmd_Display()

            row_value = 4
            col_value = 69
            display_string = LTrim(CreatDate)
            Cmd_Display()

            If Printer <> 0 Then
                row_value = 11
                col_value = 34
                display_string = "PRINTER REPORT"
                Cmd_Display()
            Else
                row_value = 11
                col_value = 34
                display_string = "SCREEN REPORT"
                Cmd_Display()
            End If

            row_value = 12
            col_value = 36
            display_string = "(format " & Microsoft.VisualBasic.Right(PARM(18), 2)

            Cmd_Display()

            ' Clearing display_string here keeps the text of earlier labels from counting as a
            ' card-check message further down.
            display_string = ""


            If OnlineCompFlag = 0 Then
                If Printer <> 0 Then
                    row_value = 25
                    col_value = 16

                End If
            Else
                ' With online comparisons active, PauseRpt is cleared.
                PauseRpt = 0
            End If

            ' Joins the decimal codes of bytes 105-109 of the SelFil line into one string. For
            ' example, bytes 1,2,4,5,9 give "12459": no "3", so the Card 3 line is shown, and a
            ' "9" is found, so the Card 9 line is shown too.
            card_three_flg = CStr(Asc(Mid(Form1.temp_selfil_line, 105, 1)))
            card_three_flg = card_three_flg & CStr(Asc(Mid(Form1.temp_selfil_line, 106, 1)))
            card_three_flg = card_three_flg & CStr(Asc(Mid(Form1.temp_selfil_line, 107, 1)))
            card_three_flg = card_three_flg & CStr(Asc(Mid(Form1.temp_selfil_line, 108, 1)))
            card_three_flg = card_three_flg & CStr(Asc(Mid(Form1.temp_selfil_line, 109, 1)))
            If RWFLAG <> 0 Then
                WritMode = Not Not True
            Else
                WritMode = 0
            End If
440:        If WritMode <> 0 Then
                ' Reset so that only a card message written in this block can make display_string
                ' non-empty below.
                display_string = ""
                'IF ORDERED THERE WOULD BE NO CARD 3
                index = InStr(card_three_flg, "3")
                If index = 0 Then
                    row_value = 14
                    col_value = 1
                    display_string = "Card 3 not found in SelFil table -"
                    Cmd_Display()
                End If

                If InStr(card_three_flg, "9") > 0 Then
                    row_value = 15
                    col_value = 1
                    display_string = "Card 9 included in SelFil table -"
                    Cmd_Display()

                End If
                ' Either card message turns off writing by clearing RWFLAG. The next block then
                ' explains this on screen and zeroes WritMode.
                If Len(display_string) <> 0 Then RWFLAG = 0


            End If
350:        If RWFLAG = 0 Then
                ' The "not Specified Read/Write" line appears only when WritMode was already 0,
                ' that is, when RWFLAG was 0 on entry. It does not appear when RWFLAG was cleared
                ' by a card check.
                If WritMode = 0 Then
                    row_value = 16
                    col_value = 1
                    display_string = "Current SelFil Table (" & Format(Form1.u011_current_selfil, "000") & ") not Specified Read/Write"
                    Cmd_Display()

                End If

                row_value = 17
                col_value = 1
                display_string = "Market Estimates, Weighted Estimates and Comparables will not be written "
                Cmd_Display()

                row_value = 18
                col_value = 1
                display_string = "to the data base"
                Cmd_Display()

                If OnlineCompFlag = 0 Then

                End If

                ' From here WritMode alone tells later code whether estimates and comparables may
                ' be written.
                WritMode = 0
            Else
                WritMode = Not Not True
            End If

        Catch ex As Exception
            MsgBox("Initial Screen rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
