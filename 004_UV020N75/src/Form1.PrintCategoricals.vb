' Prints a categoricals report page by page from the two-dimensional nl_name and nl_value tables.
' Each page gets a header, a column heading and a rule. Then one row is printed per level, and a
' page footer follows. The current segment and level are kept in print_nl_segment and
' print_nl_level, so each call picks up where the last page stopped. Every draw and HasMorePages
' update is gated by do_i_print_this_page, which is read after what_page_to_print. When a page
' range is chosen, the method can lay out several pages in one call until it reaches the first
' requested page.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Print_Categoricals(ByRef sender, ByRef e)
        Dim max_row, current_row, x, y As Single
        Dim segment_nr As Integer
        Dim thin_black_pen As Pen

        Try
            max_row = 0
            current_row = 0
            segment_nr = 0
            x = 10
            y = 50
            thin_black_pen = New Pen(Color.Black, 1)

Set_up_next_page:
            e.HasMorePages = False
            ' This is the number of text lines that fit inside the margins. For example, a
            ' 1000-unit margin height with a 12.5 font height gives 80 rows.
            max_row = (e.MarginBounds.Height / printFont.GetHeight(e.Graphics))
            Print_Top_Header(e, current_row, segment_nr, x, y, thin_black_pen)
            line = "Segment Nr.  Level Nr.   Level Name             Value"
            ' segment_nr works as a row index, not a segment count. Row n is drawn at 50 + n ×
            ' font height, so row 2 with a 15 font height lands at y = 80.
            current_row = y + ((segment_nr) * (printFont.GetHeight(e.Graphics)))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_row, New StringFormat())
            End If
            segment_nr += 1
            current_row = y + ((segment_nr) * (printFont.GetHeight(e.Graphics)))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(thin_black_pen, x, current_row, x + 775, current_row)
            End If
            segment_nr += 1
            Do
                'This line checks the end of this loop to see if there is another Category if so then
                'do it, if not get out of loop
                If nl_name(print_nl_segment, 0) = Nothing Then
                    GoTo quit_printing_this_report
                End If

                ' An empty level name ends the current segment. The code moves to level 0 of the
                ' next segment and skips one row, which leaves a blank line between segments.
                If nl_name(print_nl_segment, print_nl_level) = Nothing Then
                    print_nl_segment = print_nl_segment + 1
                    print_nl_level = 0
                    segment_nr += 1
                Else
                    ' The segment number is printed on a segment's first level and also whenever
                    ' the row index is 5, even in the middle of a segment.
                    If print_nl_level = 0 Or segment_nr = 5 Then
                        line = Space(4) & RSet(Format(print_nl_segment + 1, "#0"), 2) & Space(10)
                    Else
                        line = Space(16)
                    End If
                    ' RSet pads each field on the left to a fixed width (2, 12 and 6 characters),
                    ' so the columns line up under the heading.
                    line = line & RSet(Format(print_nl_level, "#0"), 2) & Space(7) & _
                    RSet(nl_name(print_nl_segment, print_nl_level), 12) & Space(10) & _
                    RSet(Format(nl_value(print_nl_segment, print_nl_level), "##,##0"), 6)

                    current_row = y + ((segment_nr) * (printFont.GetHeight(e.Graphics)))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_row, New StringFormat())
                    End If
                    segment_nr += 1

                    print_nl_level += 1
                    ' The page is treated as full six rows before max_row, which leaves room for
                    ' the footer.
                    If segment_nr > max_row - 6 Then
                        Exit Do
                    End If
                End If
            Loop

            what_page_to_print()

            If do_i_print_this_page = True Then
                e.HasMorePages = True
            End If
            GoTo continue_printing

quit_printing_this_report:

            what_page_to_print()
            If do_i_print_this_page = True Then
                e.HasMorePages = False
            End If
continue_printing:
            ' The footer rule and page label always sit at fixed rows 80 and 81, whatever max_row
            ' was computed to be.
            segment_nr = 80
            current_row = y + ((segment_nr) * (printFont.GetHeight(e.Graphics)))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(thin_black_pen, x, current_row, x + 775, current_row)
            End If
            segment_nr += 1
            line = "CATEGORICALS            " & Space(87) & "Page " & Format(print_page_count, "##")
            current_row = y + ((segment_nr) * (printFont.GetHeight(e.Graphics)))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_row, New StringFormat())
            End If

            what_page_am_i_on += 1
            print_page_count += 1

            ' With no range chosen (FromPage = 0), each call prints exactly one page and returns.
            ' With a range, printing stops once the page count passes ToPage.
            If Me.PrintDialog1.PrinterSettings.FromPage <> 0 Then ' only if user limited the page range.
                If Me.PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' Until the counter passes FromPage, the layout restarts on this same event for the
            ' next page. This walks through the pages that come before the requested range.
            If what_page_am_i_on > Me.PrintDialog1.PrinterSettings.FromPage Then
                Exit Sub
            End If

            max_row = 0
            current_row = 0
            segment_nr = 0
            x = 10
            y = 50

            GoTo Set_up_next_page

        Catch ex As Exception
            MsgBox("Print_Categoricals rtn failed: " & ex.ToString)
        Finally
            ' The pen is disposed even when printing fails partway through.
            If thin_black_pen IsNot Nothing Then
                thin_black_pen.Dispose()
            End If
        End Try
    End Sub

End Class
