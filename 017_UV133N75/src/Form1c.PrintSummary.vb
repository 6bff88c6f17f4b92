' Prints a paged summary of table descriptions and creation dates. Each page gets a header, a
' column label and rule, as many index entries as fit, and a footer with the page number.
' Print_Summary keeps its place in the list in the class-level counter ul between page events, so
' each event resumes where the last page stopped. what_page_to_print runs before every draw and
' sets do_i_print_this_page from the print dialog's page range, so pages outside the range are
' laid out but not drawn.
Imports System
Imports System.data
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e is late-bound and must expose HasMorePages, MarginBounds and Graphics, as a
    ''' PrintPageEventArgs does.
    ''' </summary>
    Sub Print_Summary(ByRef sender As Object, ByRef e As Object)
        Dim buffer As System.Drawing.Pen
        Dim page_line_count As Integer
        Dim page_total_lines As Single
        Dim page_x_pos As Single
        Dim page_y_pos As Single
        Dim prefix_code As Integer
        Dim suffix_code As Integer
        Dim page_print_length As Single
        Try
            page_total_lines = 0
            page_y_pos = 0
            page_line_count = 0
            page_x_pos = 10
            page_print_length = 50

            ' A one-unit black pen for the horizontal rules, released in Finally on every exit
            ' path.
            buffer = New System.Drawing.Pen(Color.Black, 1)

            ' The loop repeats only to lay out pages before the chosen FromPage, which draw
            ' nothing, within this same page event.
            Do
                e.HasMorePages = False

                ''-----determine the number of lines per page
                page_total_lines = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                ''-----print the top header
                Print_Top_Header_Summary(e, page_y_pos, page_line_count, page_x_pos, page_print_length, buffer)


                line = "Table Description                            Creation Date"
                ''-----print the label in the above line
                page_y_pos = page_print_length + (page_line_count * printFont.GetHeight(e.Graphics))
                ' Every draw below is gated the same way, so a skipped page still advances the
                ' line and page counters.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, page_x_pos, page_y_pos, New StringFormat)
                End If
                page_line_count = page_line_count + 1
                page_y_pos = page_print_length + (page_line_count * printFont.GetHeight(e.Graphics))

                ''-----print the line       
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(buffer, page_x_pos, page_y_pos, page_x_pos + 775, page_y_pos)
                End If
                page_line_count = page_line_count + 1

                ' Stopping three lines short keeps the last two lines free for the footer. With 50
                ' lines, entries fill lines up to 46 and the footer uses 48 and 49.
                Do While page_line_count < (page_total_lines - 3)

                    ' Empty slots are skipped but still advance ul, so printed index numbers can
                    ' have gaps.
                    If univers_index_line(ul) <> Nothing Then
                        ' Characters 41 and 42 hold a packed date. For example, codes 248 and 101
                        ' give year 1900+124=2024, month 0*8+3=3 and day 101 mod 32=5, printed as
                        ' 03/05/2024. A year 128 or more before this one was stored from 2028 on,
                        ' when the 7 bits of the year started again, and gets the 128 years back.
                        prefix_code = Asc(Mid(univers_index_line(ul), 41, 1))
                        suffix_code = Asc(Mid(univers_index_line(ul), 42, 1))
                        univers_index_date_yr = 1900 + Int(prefix_code / 2)
                        If univers_index_date_yr + 128 <= CInt(Mid(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
                        univers_index_date_mo = (prefix_code Mod 2) * 8 + Int(suffix_code / 32)
                        univers_index_date_da = suffix_code Mod 32

                        ' Each row is a space, the three-digit slot number, the first 39
                        ' characters of the entry and the date as mm/dd/yyyy.
                        line = " " + Format(ul, "000").ToString + "  " + rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)) + "  " + Format(univers_index_date_mo, "00") + "/" + Format(univers_index_date_da, "00") + "/" & univers_index_date_yr

                        page_y_pos = page_print_length + (page_line_count * printFont.GetHeight(e.Graphics))

                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, page_x_pos, page_y_pos, New StringFormat)
                        End If
                        page_line_count = page_line_count + 1
                    End If

                    ul = ul + 1
                    ' Slot 1000 ends the list. Clearing line tells the check below that no pages
                    ' remain.
                    If ul = 1000 Then
                        line = Nothing
                        Exit Do
                    End If

                Loop

                ' line still holds text only when the page filled before the list ended.
                If line IsNot Nothing Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If

                ''-----put the footer on the last two lines of the page
                page_line_count = CInt(Int(page_total_lines)) - 2

                ''----print the bottom of page end of line as the last line on the page
                page_y_pos = page_print_length + (page_line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(buffer, page_x_pos, page_y_pos, page_x_pos + 775, page_y_pos)
                End If
                page_line_count = page_line_count + 1

                ' Space(83) pushes the page number toward the right edge in the fixed-width
                ' layout.
                line = "REPORT GENERATOR SUMMARY    " + Space(83) + "Page " + Format(print_page_count, "##")
                page_y_pos = page_print_length + (page_line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, page_x_pos, page_y_pos, New StringFormat)
                End If

                ' what_page_am_i_on drives the range test, while print_page_count is the number
                ' shown in the footer.
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                If e.HasMorePages = False Then
                    GoTo get_out
                End If

                ' A FromPage of 0 means no range was chosen, so each event prints one page and
                ' returns.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    GoTo get_out
                End If

                ' Once the next page number passes ToPage, the job ends even if entries remain.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    GoTo get_out

                End If

                ' If the page just laid out was inside the range, return so it is printed.
                ' Otherwise it was a blank skipped page, so lay out the next one on the same
                ' sheet.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    GoTo dont_print_any_more
                End If

                ' Resets the layout for the next page, as at the start.
                page_total_lines = 0
                page_y_pos = 0
                page_line_count = 0
                page_x_pos = 10
                page_print_length = 50

            Loop
            Exit Sub

get_out:
            Exit Sub
' Reaching here leaves HasMorePages True, so another page event follows and resumes from ul.
dont_print_any_more:
        Catch ex As Exception
            ' Errors are shown to the user instead of being raised, and Finally still releases the
            ' pen.
            MsgBox("Print_Summary rtn failed: " + ex.ToString)
        Finally
            If buffer IsNot Nothing Then buffer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A page is drawn when no range is set (FromPage 0) or when FromPage &lt;= what_page_am_i_on
    ''' &lt;= ToPage. For example, with range 2 to 3, page 1 and page 4 are not drawn.
    ''' </summary>
    Sub what_page_to_print()
        Try
            ' Defaults to drawing, so an unset range prints everything.
            do_i_print_this_page = True
            If PrintDialog1.PrinterSettings.FromPage = 0 Then
                Exit Sub
            End If

            If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
                If PrintDialog1.PrinterSettings.ToPage < what_page_am_i_on Then
                    do_i_print_this_page = False
                End If
            Else
                do_i_print_this_page = False
            End If
        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " + ex.ToString + " ABORTING")
            Exit Sub
        End Try
    End Sub
End Class
