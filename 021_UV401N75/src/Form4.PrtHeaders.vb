' Draws the header block of a two-factor report page through e.Graphics. Prt_Headers first hands
' off to Print_Top_Header. It then builds each text row in the form's shared line field and places
' it from count and the font height. Before drawing, it calls what_page_to_print, which decides
' whether the current page is output. Because count is passed by reference, the caller continues
' below the last header row. Summary rows come first, and the horizontal factor's break-value
' column headings follow unless StatisticsSW is "yes".
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The parameters are untyped and ByRef, so they bind late. count is the running row index on
    ''' the page and advances by one per row, or by two where a blank row follows.
    ''' </summary>
    Sub Prt_Headers(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)

        Try

            Print_Top_Header(e, yPos, count, leftMargin, topMargin, blackPen)

            line = (Space(44) + "Report Name: " + Rename)
            ' Row position is topMargin plus count line heights; for example, count 4 with a
            ' 15-unit font height gives topMargin + 60. what_page_to_print sets
            ' do_i_print_this_page, so rows on pages that are not selected still advance count
            ' without drawing.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1

            line = Nothing
            line = line + Space(51) + "Report Run with SELFIL TABLE: " + Tnum
            If ContinuedSW = "yes" Then
                ' The marker is padded to start at column 120. A line already longer than that
                ' would make Space raise an error, which ends in the Catch below.
                line = line + Space(120 - Len(line)) + "- continued -"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                count = count + 1
                line = Nothing
            Else
                line = line + Space(120 - Len(line)) + "             "
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                count = count + 1
                line = Nothing
            End If

            line = line + Space(51) + "Report Contains " + Str(Cases) + " Records"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing
            ' The difference is the count of records left out of the report; for example, Recount
            ' 250 and Cases 240 prints 10.
            line = line + Space(51) + Str(Recount - Cases) + " Record(s) out of Range"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            ' Advancing by two leaves one blank row before the factor lines.
            count = count + 2
            line = Nothing


            ' A zero card number for the third factor means its aggregate line is not printed.
            If CrdNum(3) <> 0 Then
                line = line + Space(17) + "AGGREGATE STATISTICS INCLUDED for Third Factor:"
                line = line + "     Card: " + Str(CrdNum(3)) + "     Item: " + Str(ItmNum(3))
                line = line + Space(96 - Len(line)) + "Name:  " + ItmNam(3)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                count = count + 2
                line = Nothing
            End If

            ' In statistics mode the header ends here, with count just past the summary rows and
            ' no column headings drawn.
            If StatisticsSW = "yes" Then
                Exit Sub
            Else
                line = line + Space(10)
            End If

            line = line + "Vertical Factor                     Horizontal Factor:"
            line = line + "     Card: " + Str(CrdNum(2)) + "     Item: " + Str(ItmNum(2))
            line = line + Space(96 - Len(line)) + "Name:  " + ItmNam(2)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing
            ' The rule width follows the column grid of 34 label characters plus 16 per column;
            ' for example, Swj11(2) = 3 gives 82 dashes.
            line = line & StrDup(34 + (16 * Swj11(2)), "-"c)

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing

            line = line + "Card: " + Str(CrdNum(1)) + "    Item: " + Str(ItmNum(1))
            line = line + Space(30 - Len(line)) + "Type"
            For L = 1 To Swj11(2) - 1
                ' The first empty upper break value ends the columns, and L then marks where the Row
                ' heading goes.
                If Brks(2, L + 1) = Nothing Then Exit For
                ' Each column is a bar plus a 15-character field, so cell L starts at column 34 +
                ' 16 * (L - 1).
                line = line + Space((34 + (16 * (L - 1))) - Len(line))
                line = line + "|"
                ' Typ(2) picks how the break value is laid out. Any other type adds only the bar,
                ' and the next padding fills the cell.
                Select Case Typ(2)
                    Case 1
                        line = line + Format(Brks(2, L), "\              \")
                    Case 2, 5, 7, 9 ' integer
                        line = line + Format(Val(Brks(2, L)), "###########    ")
                    Case 3, 4 ' double
                        line = line + Format(Val(Brks(2, L)), "############.##")
                End Select
            Next L
            ' After two filled breaks L is 2, so "Row" starts at column 34 + 16 * 1 = 50.
            line = line + Space((34 + (16 * (L - 1))) - Len(line)) + "|      Row      |"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing
            line = line + "Name:  " + ItmNam(1)
            ' This second heading row repeats the loop but shows Brks(2, L + 1), so each column is
            ' labelled by two consecutive break values.
            For L = 1 To Swj11(2) - 1
                If Brks(2, L + 1) = Nothing Then Exit For
                line = line + Space((34 + (16 * (L - 1))) - Len(line))
                line = line + "|"
                Select Case Typ(2)
                    Case 1
                        line = line + Format(Brks(2, L + 1), "\               \")
                    Case 2, 5, 7, 9 ' integer
                        line = line + Format(Val(Brks(2, L + 1)), "###########    ")
                    Case 3, 4 ' double
                        line = line + Format(Val(Brks(2, L + 1)), "############.##")
                End Select
            Next L
            line = line + Space((34 + (16 * (L - 1))) - Len(line)) + "|     Total     |"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing
            line = line + StrDup(34, "-"c)
            ' Swj11(2) cells are drawn, matching the break columns plus the Row/Total column; with
            ' 3 cells the rule is 34 + 48 + 1 = 83 characters.
            For I = 1 To Swj11(2) : line = line + "|---------------" : Next I
            line = line + "|"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            count = count + 1
            line = Nothing

        Catch ex As Exception
            ' Any failure, including a negative Space width, is shown in a message box. The method
            ' then returns with count at the rows already placed.
            MsgBox("Prt_Headers rtn failed: " + ex.ToString)
        End Try

    End Sub

End Class
