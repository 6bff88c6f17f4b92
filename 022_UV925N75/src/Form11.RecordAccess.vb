' Reads, deletes, updates and inserts records through the Btrieve wrapper on Form1.rtn and turns
' one field of a read record into display text. The Get_ routines, GetNextDataRecord and
' DeleteBRecord put the card number, key and op code into shared form fields, reset the abort,
' end-of-file and not-found flags, and make the call. A successful read goes to Export_Data, which
' uses field 1 of the record for that card. Export_Data looks up the field's type, position, size
' and format in Form1's tables and leaves the text in temp_export_field. DeleteBRecord then relies
' on GetNextDataRecord to move PPN_Key on after a delete.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing.Color
Imports Microsoft.VisualBasic
Imports btrnet
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    '**********************************************************
    'B-FILE DATABASE RECORD
    '**********************************************************

    Private Sub Get_First()
        Try
            num_series_card = 1 'ALWAYS USE SERIES CARD
            b_which_card = which_card

            If which_card = 1 Then
                ' The key is 20 characters long in both branches. Card 1 uses all NUL bytes.
                u011_low_value = StrDup(20, Chr(0))
            Else
                ' For other cards the card number is the sixth character. For example, which_card
                ' = 3 gives five NULs, Chr(3) and then fourteen NULs, so GETGREATER looks for the
                ' first key above that value.
                u011_low_value = StrDup(5, Chr(0))
                u011_low_value = u011_low_value & Chr(which_card)
                u011_low_value = u011_low_value & StrDup(14, Chr(0))
            End If

            op_code = Cnst.OC.GETGREATER
            Process_Get()

        Catch ex As Exception
            MsgBox("Get_First rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Get_Last and Get_Next always switch the shared card state back to card 1, whatever card was
    ''' in use before.
    ''' </summary>
    Private Sub Get_Last()
        Try
            num_series_card = 1 'ALWAYS USE SERIES CARD
            b_which_card = 1
            which_card = 1
            ' A key of 20 Chr(255) bytes is the highest value this key length can hold.
            u011_low_value = StrDup(20, Chr(255))
            op_code = Cnst.OC.GETLAST
            Process_Get()

        Catch ex As Exception
            MsgBox("Get_Last rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Get_Next()
        Try
            num_series_card = 1 'ALWAYS USE SERIES CARD
            b_which_card = 1
            which_card = 1
            ' The key is only zeroed here. The GETNEXT op code moves on from the position left by
            ' the last read.
            u011_low_value = StrDup(20, Chr(0))
            op_code = Cnst.OC.GETNEXT
            Process_Get()

        Catch ex As Exception
            MsgBox("Get_First rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub GetNextDataRecord()

        Try
            b_which_card = CardNum
            which_card = CardNum
            ' Each card keeps its own position in PPN_Key, so this call goes on from the key saved
            ' at the end of the last successful call.
            u011_low_value = PPN_Key(CardNum)
            ' The GETNEXT code plus 100 is sent to the DG read routine, not to
            ' Btrieve_Direct_Read.
            op_code = Cnst.OC.GETNEXT + 100
            user_abort = False
            Abort = False
            EOFile = False
            record_not_found = False
            Call Form1.rtn.Btrieve_DG_Direct_Read(op_code, Abort, EOFile, u011_key_nr, u011_low_value, _
            b_max_base_rcds, record_not_found, b_which_card)
            temp_stat = Form1.rtn.BStat
            If b_max_base_rcds > 0 Then
            End If
            If user_abort Then
                MsgBox("User Abort")
            ElseIf Abort Then
                MsgBox("Btrieve Abort")
            ElseIf EOFile Then

                ' End of file is stored as -1 here. Process_Get and DeleteBRecord store the EOFile
                ' Boolean itself.
                BFileEnd(which_card) = -1
            ElseIf record_not_found Then
            Else
                which_factor = 1
                ' Export_Data reads field 1 of the record for which_card, which was set to CardNum
                ' above.
                Export_Data()
                PPN_Delete(CardNum) = temp_export_field
                If CardNum = 1 Then 'could be series card
                    ' The saved key prefix is 3 characters for card 1 and 6 for the other cards.
                    ' The next call reads on from this key.
                    PPN_Key(CardNum) = Mid(Form1.rtn.DBuf(1), 1, 3)
                Else
                    PPN_Key(CardNum) = Mid(Form1.rtn.DBuf(CardNum), 1, 6)
                    ' temp_series_card is only refreshed when field 1 of this card is type 0.
                    ' Otherwise the value left from an earlier export is stored.
                    SeriesCard(CardNum) = temp_series_card
                End If
            End If

        Catch ex As Exception
            MsgBox("GetNextDataRecord rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub DeleteBRecord()

        Try
            ' The record is first read by exact key so that the delete acts on the current
            ' PPN_Key(CardNum) record.
            num_series_card = SeriesCard(CardNum)
            b_which_card = CardNum
            u011_low_value = PPN_Key(CardNum)
            op_code = Cnst.OC.GETEQUAL
            ' Process_Get marks end of file and calls Export_Data using which_card, which this
            ' routine does not set. CardNum is used only for the key and b_which_card.
            Process_Get()

            If Abort Then
                MsgBox("Btrieve Abort")
            ElseIf EOFile Then

                BFileEnd(CardNum) = EOFile
                Exit Sub
            ElseIf record_not_found Then

                Exit Sub
            Else

                ' A nonzero status after the read means nothing is deleted, and no message is
                ' shown.
                If Form1.rtn.BStat Then

                Else
                    op_code = Cnst.OC.DELETE
                    user_abort = False
                    Abort = False
                    EOFile = False
                    record_not_found = False
                    Call Form1.rtn.Btrieve_Delete(op_code, Abort, EOFile, u011_key_nr, _
                     u011_low_value, b_max_base_rcds, record_not_found, b_which_card)
                    If Abort Then
                        MsgBox("Btrieve Abort")

                    ElseIf EOFile Then
                        BFileEnd(CardNum) = EOFile
                        Exit Sub
                    ElseIf record_not_found Then

                        Exit Sub
                    Else

                        If Form1.rtn.BStat Then
                        Else
                            ' After a delete with zero status, the cursor and PPN_Key(CardNum)
                            ' move to the following record.
                            GetNextDataRecord() 'DO NOT CHANGE TO PREVIOUS

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("DeleteBRecord rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Process_Get()
        Try

            ' All four flags are cleared before the call, so the checks below only see what this
            ' read reported.
            user_abort = False
            Abort = False
            EOFile = False
            record_not_found = False
            Call Form1.rtn.Btrieve_Direct_Read(op_code, Abort, EOFile, u011_key_nr, u011_low_value, _
            b_max_base_rcds, record_not_found, b_which_card)

            ' temp_stat keeps the read status before the end-of-file branch changes BStat.
            temp_stat = Form1.rtn.BStat
            If b_max_base_rcds > 0 Then
            End If
            If user_abort Then
                MsgBox("User Abort")
            ElseIf Abort Then
                MsgBox("Btrieve Abort")
            ElseIf EOFile Then

                BFileEnd(which_card) = EOFile
                ' Setting BStat to 9 makes callers that test BStat treat end of file as a failed
                ' read.
                Form1.rtn.BStat = 9
                Exit Sub
            ElseIf record_not_found Then

                Exit Sub
            Else
                which_factor = 1
                ' Only a successful read reaches Export_Data, so temp_export_field is refreshed
                ' just for found records.
                Export_Data()
            End If

        Catch ex As Exception
            MsgBox("Process_Get rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Process_Update()

        Try
            user_abort = False
            Abort = False
            EOFile = False
            ' A 305-character all-NUL line is passed each time. For card 1 only character 123 is
            ' set.
            temp_selfil_line = StrDup(305, Chr(0))

            If which_card = 1 Then
                ' Assigning the Integer 1 through Mid writes the character "1" at position 123.
                Mid(temp_selfil_line, 123, 1) = 1
            End If
            b_series_card_present = False

            Call Form1.rtn.Btrieve_Update(Abort, EOFile, u011_key_nr, u011_low_value, _
             temp_selfil_line, 1, b_series_card_present)

            If Abort Then
                MsgBox("Btrieve Abort")

            ElseIf EOFile Then

                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Process_Update rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Process_Insert()

        Try
            user_abort = False
            Abort = False
            EOFile = False
            ' The insert also starts from a blank 305-character line and sends Parcel in nine
            ' argument slots along with PPN.
            temp_selfil_line = StrDup(305, Chr(0))
            b_series_card_present = False

            Call Form1.rtn.Btrieve_Special_Insert(Abort, EOFile, u011_key_nr, u011_low_value, _
             temp_selfil_line, Serieswhich_card, b_series_card_present, which_card, _
             Parcel, Parcel, Parcel, _
             Parcel, Parcel, Parcel, _
             Parcel, Parcel, _
             Parcel, PPN)

            If Abort Then
                MsgBox("Btrieve Abort")

            ElseIf EOFile Then


                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Process_Insert rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Export_Data()

        Try
            Dim b_rec_str As String
            Dim income As Double
            Dim temp_inc As Byte

            Dim LongDate As String
            Dim work_int16 As Int16
            Dim work_int As Integer
            Dim work_single As Single
            Dim temp_str, fmt_str As String
            Dim num As Integer

            ' temp_export_field starts as Nothing. An empty buffer, or a type with no branch such
            ' as 6 or 8, leaves it Nothing.
            temp_export_field = Nothing
            ' The card and field numbers start at 1, and both take off 1 to index Form1's
            ' zero-based field tables.
            num = which_factor

            If Form1.rtn.DBuf(which_card) = Nothing Then
                GoTo Export_Data_Exit
            End If

            'extract the field from the record and convert to proper format
            Select Case Form1.nf_type(which_card - 1, num - 1)
                Case 0
                    b_rec_str = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))

                    ' The hex text is replaced in both branches below, so it is only the result if
                    ' a conversion throws.
                    temp_export_field = Form1.rtn.Convert_String_to_Hex(b_rec_str)

                    If which_card = 1 Then
                        ' For card 1, bytes 1 to 3 are put in reverse order with a NUL after them.
                        ' Bytes A B C become C B A NUL, and that 4-byte string is converted to an
                        ' Integer.
                        LongDate = Mid(b_rec_str, 3, 1)
                        LongDate = LongDate & Mid(b_rec_str, 2, 1)
                        LongDate = LongDate & Mid(b_rec_str, 1, 1)
                        LongDate = LongDate & Chr(0)
                        work_int = Form1.rtn.Convert_String_to_True_Integer(LongDate)
                        temp_export_field = work_int.ToString
                    Else
                        ' For other cards, byte 5 gives the series-card number and bytes 4, 3 and
                        ' 2 are reversed with a NUL after them. Byte 1 is not used.
                        temp_series_card = Asc(Mid(b_rec_str, 5, 1))
                        LongDate = Mid(b_rec_str, 4, 1)
                        LongDate = LongDate & Mid(b_rec_str, 3, 1)
                        LongDate = LongDate & Mid(b_rec_str, 2, 1)
                        LongDate = LongDate & Chr(0)
                        work_int = Form1.rtn.Convert_String_to_True_Integer(LongDate)
                        temp_export_field = work_int.ToString
                    End If

                Case 1
                    b_rec_str = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))
                    b_rec_str = Form1.rtn.WipeOut(b_rec_str)

                    ' Adding a space and then calling RTrim removes trailing blanks. An empty or
                    ' Nothing field becomes "" instead of Nothing.
                    temp_export_field = Mid(b_rec_str, 1, Form1.nf_size(which_card - 1, num - 1)) & " "
                    temp_export_field = RTrim(temp_export_field)

                Case 2
                    '**********SIGNED SHORT TYPE
                    temp_str = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))
                    work_int16 = Form1.rtn.Convert_String_to_Integer(temp_str)
                    ' nf_format gives the index into nr_format, and Prep_Format turns that entry
                    ' into the pattern that Format uses.
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(work_int16, fmt_str))

                Case 3
                    '**********SINGLE FLOATING POINT NUMBER,4 BYTES
                    temp_str = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))
                    work_single = Form1.rtn.Convert_String_to_Single(temp_str)
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(work_single, fmt_str))

                Case 4
                    '**********DOUBLE FLOATING POINT NUMBER, 8 BYTES
                    temp_str = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))
                    income = Form1.rtn.Convert_String_to_Double(temp_str)
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(income, fmt_str))

                Case 5
                    '*********UNSIGNED CHARACTER TYPE
                    temp_inc = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1)))
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(temp_inc, fmt_str))

                Case 6

                Case 7
                    '**********UNSIGNED CHARACTER TYPE
                    temp_inc = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1)))
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(temp_inc, fmt_str))

                Case 8

                Case 9

                    'BASE 256STRING
                    LongDate = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, num - 1), Form1.nf_size(which_card - 1, num - 1))
                    ' Type 9 passes the field bytes to the Integer converter as they are, without
                    ' the reordering and NUL padding done for type 0.
                    work_int = Form1.rtn.Convert_String_to_True_Integer(LongDate)
                    fmt_str = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, num - 1)))
                    temp_export_field = RTrim(Format(work_int, fmt_str))

            End Select
Export_Data_Exit:

            Exit Sub

        Catch ex As Exception
            MsgBox("Export_Data rtn failed: " & ex.ToString)
        End Try

    End Sub


End Class
