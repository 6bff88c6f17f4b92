' Turns fields of the raw record buffers held by Form1 into export values, and supplies small
' helpers for report printing. Export_Data looks up a field's type, position and length in Form1's
' per-card tables, cuts those characters out of the card's buffer, converts them through Form1.rtn
' and leaves the result in the shared temp_export_field rather than returning it. Prep_Format
' changes the '#' digits after the decimal point of a format pattern to '0'. The header helpers
' write into the shared line variable, and what_page_to_print sets do_i_print_this_page from the
' print dialog's page range and what_page_am_i_on, which must be updated before each call. Each
' routine catches its own exceptions and shows them in a message box.
Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

    Sub Export_Data(ByVal which_card As Object, ByVal which_item As Object)
        Try

            ' Cleared first so that a field type with no matching case leaves the result as
            ' Nothing.
            temp_export_field = Nothing
            Dim nt As Integer
            ' A card with no buffer yields placeholder text instead of a value, and none of the
            ' field tables are read.
            If Form1.rtn.DBuf(which_card) = Nothing Then
                temp_export_field = "No Data Available"
                Return
            End If
            ' The type, position and size tables are indexed from zero, so card and item are
            ' shifted down by one. Each case then cuts nf_size characters starting at the 1-based
            ' position nf_pos.
            Select Case Form1.nf_type(which_card - 1, which_item - 1)
                Case 0
                    Dim temp_Age_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))

                    ' Cards other than card 1 export this field as hex text.
                    temp_export_field = Form1.rtn.Convert_String_to_Hex(temp_Age_digitz)

                    ' For card 1 the hex text is replaced. The first three characters are reversed
                    ' and a Chr(0) is appended, giving four characters for the integer conversion.
                    ' For example, "ABC" becomes "CBA" followed by Chr(0).
                    If which_card = 1 Then
                        Dim nonhexz As String = Mid(temp_Age_digitz, 3, 1)
                        nonhexz = String.Concat(nonhexz, Mid(temp_Age_digitz, 2, 1))
                        nonhexz = String.Concat(nonhexz, Mid(temp_Age_digitz, 1, 1))
                        nonhexz = nonhexz + Chr(0)
                        nt = Form1.rtn.Convert_String_to_True_Integer(nonhexz)
                        temp_export_field = nt
                    End If

                Case 1
                    Dim temp_tobacco_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
                    temp_tobacco_digitz = Form1.rtn.WipeOut(temp_tobacco_digitz)
                    ' Appending a space and then trimming removes all trailing spaces, leaving at
                    ' most nf_size characters.
                    temp_export_field = Mid(temp_tobacco_digitz, 1, Form1.nf_size(which_card - 1, which_item - 1)) & " "
                    temp_export_field = RTrim(temp_export_field)
                Case 2
                    Dim temp_black_lung_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
                    ' Cases 2, 3 and 4 read the same kind of slice as a Short, a Single and a
                    ' Double respectively.
                    Dim bl As Short = Form1.rtn.Convert_String_to_Integer(temp_black_lung_digitz)
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = bl
                Case 3
                    Dim temp_hours_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
                    Dim hours As Single = Form1.rtn.Convert_String_to_Single(temp_hours_digitz)
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = hours
                Case 4
                    Dim temp_FEV_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
                    Dim FEV As Double = Form1.rtn.Convert_String_to_Double(temp_FEV_digitz)
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = FEV
                Case 5
                    ' Only the code of the first character of the slice is kept. An empty slice
                    ' makes Asc throw, which ends in the message box below and leaves
                    ' temp_export_field as Nothing.
                    Dim temp_quit_digitz As Byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)))
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = temp_quit_digitz

                Case 7
                    Dim temp_one_byte As Byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)))
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = temp_one_byte
                Case 9
                    Dim temp_timer_digitz As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
                    nt = Form1.rtn.Convert_String_to_True_Integer(temp_timer_digitz)
                    Dim formatz As String = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
                    temp_export_field = nt


            End Select
        Catch ex As Exception
            ' The error is reported but not rethrown, so the caller sees whatever
            ' temp_export_field held when the failure occurred.
            MsgBox("Export_Data rtn failed: " & ex.ToString)

        End Try

    End Sub

    Function Prep_Format(ByVal temp_data_format As Object) As Object

        Dim whereisperiod As Integer, new_format As String
        Try
            ' InStr is 1-based and returns 0 when there is no period.
            whereisperiod = InStr(temp_data_format, ".")

            If whereisperiod = 0 Then
                Prep_Format = RTrim(temp_data_format)

            Else
                ' Replace with a start position returns only the text from that position on, so
                ' the part before the period is prepended unchanged. For example, "##.##" has its
                ' period at 3 and becomes "##" & ".00" = "##.00".
                new_format = Mid(temp_data_format, 1, whereisperiod - 1) & Replace(temp_data_format, "#", "0", whereisperiod)
                Prep_Format = RTrim(new_format)
            End If
        Catch ex As Exception
            MsgBox("Prep_Format rtn failed: " & ex.ToString)
            ' On failure, callers receive the literal "err" as the format.
            Prep_Format = "err"
        End Try

    End Function

    Sub Prep_Name_Headers()
        Try
            ' Appends to the shared line, so line must already hold the start of the header row.
            line = line + "Breaks  Valid  % Diff.  Breaks  Valid"

        Catch ex As Exception
            MsgBox("Prep_Name_Headers rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub Prep_Dash_Headers()
        Try
            ' Overwrites line rather than appending to it, discarding any pending text.
            line = StrDup(129, "-")

        Catch ex As Exception
            MsgBox("Prep_Dash_Headers rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub what_page_to_print()

        Try
            ' The default is to print. A FromPage of 0 means no range was chosen, so every page
            ' prints.
            do_i_print_this_page = True
            If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                ' Pages inside FromPage through ToPage inclusive are printed. For example, with a
                ' range of 2 to 4, page 5 sets the flag to False.
                If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
                    If PrintDialog1.PrinterSettings.ToPage >= what_page_am_i_on Then

                    Else
                        do_i_print_this_page = False
                    End If
                Else
                    do_i_print_this_page = False
                End If
            End If
        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " & ex.ToString & " ABORTING")
        End Try

    End Sub

End Class
