' Prints the block of report header lines for one page through the print event's Graphics, then
' the column heading rows of a cross-tabulation. Each line follows the same steps: build the text
' in the shared line field, place it at topMargin plus count font heights, let what_page_to_print
' set do_i_print_this_page, draw only when that flag is True, then advance count and clear line.
' Because yPos and count are passed ByRef, the caller continues printing below the last header
' row. The column layout, 35 label characters and then 16-character cells, comes from Swj11(2),
' the Brks(2, ...) break values and Typ(2).
Partial Public Class Form4x
	Inherits System.Windows.Forms.Form

    Public Sub Prt_Headers(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        'prints headers
        Try

            ' The top header goes first and advances count, so the lines below start after it.
            Call Print_Top_Header(e, yPos, count, leftMargin, topMargin, blackPen)
            '**************************
            line = Space(44) & "Report Name: " & Rename
            ' A line's position comes only from its counter: with count = 5 and a font height of
            ' 14, yPos is topMargin + 70.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' count still advances when the flag is False, so skipped pages keep the same line
            ' positions as printed ones.
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            ' Clearing line lets the next concatenation start from an empty string.
            line = Nothing
            '****************************
            line = line & Space(51) & "Report Run with SELFIL TABLE: " & Tnum
            If ContinuedSW = "yes" Then
                ' The padding puts the marker at column 121. For example, an 85-character line
                ' gets 35 spaces. The line must stay under 120 characters, or Space fails and the
                ' Catch below ends the header.
                line = line & Space(120 - Len(line)) & "- continued -"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 1
                line = Nothing
            Else
                ' Padding with blanks keeps this row the same width whether or not the report is
                ' continued.
                line = line & Space(120 - Len(line)) & "             "
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 1
                line = Nothing
            End If
            '****************************
            line = line & Space(51) & "Report Contains " & Str(Cases) & " Records"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            '****************************
            line = line & Space(51) & Str(Recount - Cases) & " Record(s) out of Range"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            ' Adding 2 leaves a blank line before the factor section.
            count = count + 2
            line = Nothing
            ' The third-factor line appears only when its card number is non-zero.
            If CrdNum(3) <> 0 Then
                line = line & Space(17) & "AGGREGATE STATISTICS INCLUDED for Third Factor:" & "     Card: " & Str(CrdNum(3)) & "     Item: " & Str(ItmNum(3))
                ' Padding to column 96 lines this Name up with the Name on the horizontal factor
                ' line.
                line = line & Space(96 - Len(line)) & "Name:  " & ItmNam(3)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 2
                line = Nothing
            End If
            ' A statistics-only report stops here, without the cross-tab column headings.
            If StatisticsSW = "yes" Then Exit Sub
            line = line & Space(10)
            line = line & "Vertical Factor" & "                     Horizontal Factor:" & "     Card: " & Str(CrdNum(2)) & "     Item: " & Str(ItmNum(2))
            line = line & Space(96 - Len(line)) & "Name:  " & ItmNam(2)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            ' The rule spans the 35-character label area plus 16 characters for each cell. With
            ' Swj11(2) = 4 it is 99 dashes.
            line = line & StrDup(35 + (16 * Swj11(2)), "-"c)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            line = line & "Card: " & Str(CrdNum(1)) & "    Item: " & Str(ItmNum(1))
            ' "Type" starts at column 31, before the first cell boundary at column 35.
            line = line & Space(30 - Len(line)) & "Type"
            For L = 1 To Swj11(2) - 1
                ' An empty upper break ends the columns early, so this row shows only breaks that
                ' have a following break.
                If Brks(2, L + 1) = Nothing Then Exit For
                ' Each cell boundary is 16 characters after the previous one: columns 35, 51, 67
                ' and so on.
                line = line & Space((35 + (16 * (L - 1))) - Len(line)) & "|"
                ' Typ(2) chooses the format. Text breaks keep their width, while numeric breaks
                ' are right-aligned in 15 characters, with two decimals for Real and Double.
                Select Case Typ(2)
                    Case 1 'Line(s) variable
                        line = line & Format$(Brks(2, L), "\              \")
                    Case 2, 5, 7, 9 'Byte, Integer, Word, 3-Button variables
                        line = line & Format$(Val(Brks(2, L)), "###########    ")
                    Case 3, 4 'Real, Double variables
                        line = line & Format$(Val(Brks(2, L)), "############.##")
                End Select
            Next L
            ' After the loop, L is Swj11(2) if every break was printed, or one less than the
            ' index of the first empty upper break, so "Row" lands right after the last printed
            ' column; e.g. Swj11(2) = 4 with all breaks gives Space up to column 35 + 48 = 83.
            line = line & Space((35 + (16 * (L - 1))) - Len(line)) & "|      Row      |"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            ' This second heading row names the vertical item and gives the upper bound of each
            ' column, under the lower bound printed above.
            line = line & "Name:  " & ItmNam(1)
            For L = 1 To Swj11(2) - 1
                ' This row shows Brks(2, L + 1), the next break, under the one printed above it,
                ' and stops at the same column as the first heading row.
                If Brks(2, L + 1) = Nothing Then Exit For
                line = line & Space((35 + (16 * (L - 1))) - Len(line)) & "|"
                Select Case Typ(2)
                    Case 1 'Line(s) variable
                        line = line & Format$(Brks(2, L + 1), "\               \")
                    Case 2, 5, 7, 9 'Byte, Integer, Word, 3-Button variables
                        line = line & Format$(Val(Brks(2, L + 1)), "###########    ")
                    Case 3, 4 'Real, Double variables
                        line = line & Format$(Val(Brks(2, L + 1)), "############.##")
                End Select
            Next L
            ' "Total" takes the same cell as "Row" on the row above.
            line = line & Space((35 + (16 * (L - 1))) - Len(line)) & "|     Total     |"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            line = line & StrDup(35, "-"c)
            ' This loop runs through Swj11(2), one more cell than the break loops, so it also
            ' covers the Row/Total cell. With Swj11(2) = 4 the line is 35 + 64 + 1 = 100
            ' characters, the same end as the heading rows.
            For I = 1 To Swj11(2)
                line = line & "|---------------"
            Next I
            line = line & "|"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            '****************************
        Catch ex As Exception
            ' Any error, such as a negative Space count, is shown in a message box. The remaining
            ' header lines are then skipped, and count keeps the value it had reached.
            MsgBox("Prt_Headers rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
