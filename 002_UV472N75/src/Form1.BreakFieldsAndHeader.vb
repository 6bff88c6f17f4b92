' Builds the break-field values for the sales ratio report and prints the report's top header
' block. Format_Break_Fields reads each break card entry as a file index and a field number. It
' cuts that field out of the file's record buffer using the nf_ tables, formats it, and stores it
' in the caller's array padded with nulls to 30 characters. Print_Top_Header draws three rows: a
' banner, a date/title/time line and a rule. It advances the shared count and yPos for each row,
' and draws a row only when what_page_to_print leaves do_i_print_this_page set.
#Region "Imports"

Imports Univers
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Dimension Section"

    '/ Reports Compared
    '/ tsrfm002 - Sales Ratio

#Region "   Def."

    'Sales Ratio Report (TSRFM002)

#End Region

#End Region


#Region "Subs"

    Sub Format_Break_Fields(ByRef temp_sr_break_fields As Object)

        '/ THIS RTN WILL DYNAMICALLY LOAD THE TEMP BREAK FIELDS (temp_c_fields) TABLE/STRING TO BE PASSED BACK TO  THE CALLING RTN.

        'i: sr_break_card : the key to this table which is usually defined with the OUTPUT statement.
        Dim fi As Byte
        Dim fld As Byte
        Dim i_float_to_numeric As Single
        Dim i_temp1_alt_date As String
        Dim my_integer As Short
        Dim my_temp_alt_date As String
        Dim my_double As Double
        Dim my_string As String
        Dim my_byte As Byte

        Try
            ' Rows 1 to 10 are first filled with 30 nulls, so any row not set below holds only
            ' nulls.
            For srt = 1 To 10
                temp_sr_break_fields(srt, 1) = StrDup(30, Chr(0))
            Next

            For srt = 1 To sales_ratio_break_max_tables
                ' A blank file index ends the card list, and later entries are never read.
                If Mid$(sales_ratio_break_card_item(srt), 1, 2) = "  " Then
                    Exit For
                End If
                ' Columns 1-2 hold the file index and columns 3-5 the field number, so a card
                ' beginning "2 015" gives fi = 2 and fld = 15.
                fi = CInt(RTrim(Mid$(sales_ratio_break_card_item(srt), 1, 2)))
                fld = CInt(RTrim(Mid$(sales_ratio_break_card_item(srt), 3, 3)))

                ' If a file's buffer is empty, its row keeps the nulls set above.
                If rtn.DBuf(fi) <> vbNullString Then
                    ' A single space is the value stored when the field type matches no case
                    ' below.
                    i_temp1_alt_date = " "

                    '/ convert debuf to a reporting string value , for searching.
                    Select Case nf_type(fi - 1, fld - 1)
                        Case 1 'alpha
                            i_temp1_alt_date = Mid$(rtn.DBuf(fi), nf_pos(fi - 1, fld - 1), nf_size(fi - 1, fld - 1))
                        Case 2 'short
                            my_temp_alt_date = Mid$(rtn.DBuf(fi), nf_pos(fi - 1, fld - 1), nf_size(fi - 1, fld - 1))
                            ' The raw slice is turned into a number by rtn. It is then formatted
                            ' with the nr_format entry that nf_format picks for this field, with
                            ' trailing spaces trimmed.
                            my_integer = CShort(rtn.Convert_String_to_Integer(my_temp_alt_date))
                            my_string = RTrim(nr_format(nf_format(fi - 1, fld - 1)))
                            i_temp1_alt_date = Format$(my_integer, my_string)
                        Case 3 'float
                            my_temp_alt_date = Mid$(rtn.DBuf(fi), nf_pos(fi - 1, fld - 1), nf_size(fi - 1, fld - 1))
                            i_float_to_numeric = CSng(rtn.Convert_String_to_Single(my_temp_alt_date))
                            my_string = RTrim(nr_format(nf_format(fi - 1, fld - 1)))
                            i_temp1_alt_date = Format$(i_float_to_numeric, my_string)
                        Case 4 'double
                            my_temp_alt_date = Mid$(rtn.DBuf(fi), nf_pos(fi - 1, fld - 1), nf_size(fi - 1, fld - 1))
                            my_double = CDbl(rtn.Convert_String_to_Double(my_temp_alt_date))
                            my_string = RTrim(nr_format(nf_format(fi - 1, fld - 1)))
                            i_temp1_alt_date = Format$(my_double, my_string)
                        Case 5 'byte
                            ' Asc reads only the first character of the slice, so the stored text
                            ' is that character's code in decimal.
                            my_byte = Asc(Mid$(rtn.DBuf(fi), nf_pos(fi - 1, fld - 1), nf_size(fi - 1, fld - 1)))
                            i_temp1_alt_date = CStr(my_byte)
                    End Select

                    ' The row number is the card's position, so break values line up with the card
                    ' order.
                    temp_sr_break_fields(srt, 1) = rtn.Pad_With_Nulls(i_temp1_alt_date, 30)
                End If
            Next
        Catch ex As Exception
            ' On any error the remaining cards are skipped, and rows already filled stay as they
            ' are.
            MsgBox("Format_Break_Fields rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Print_Top_Header(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)

        '   BOTH HDR1a & HDR1b were adapted from pr_top_head sub from tserm001

        '   HDR1a: Print Date, Title(Sales Ratio Report) And Page Number Line
        '   /=====================================================/
        Try

            line = Space(20)
            line = line & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-"
            line = line & rtn.end_copyright_year
            line = line & Space(8)
            line = line & "Ver " & rtn.z_rpt_version
            ' Each row's y position is the top margin plus count times the font height. With count
            ' = 2, the row sits two line heights below the top margin.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            ' count is raised whether or not the row is drawn, so row positions stay the same on
            ' pages that are skipped.
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count += 1

            line = DateString
            line = line & Space(32)
            line = line & sales_ratio_user_name
            line = line & " SALES RATIO REPORT"
            line = line & Space(36)
            line = line & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count += 1

            '/ Draw line accross page for beging details
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                ' The rule runs 775 units to the right of the left margin.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

            ' When printing multiple pages, the method refreshes the progress bar and returns
            ' before line_count is reset to 1.
            If doing_multi_pages Then
                Form2.ProgressBar1.Refresh()
                Exit Sub
            End If

            'after new page, initialization - lets print a footer on the first page of multiple pages.
            line_count = 1

        Catch ex As Exception
            ' Drawing errors are shown in a message box and are not raised to the caller.
            MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
        End Try

    End Sub

#End Region


#Region "Functions"


#End Region


End Class
