' Renders pages of a summary report into a print event: on first use it groups the record strings
' in data_collection by their first nine characters and stores, in the code_total arrays, a count,
' quantity and value for each group plus a category name. Each page then draws a header, column
' headings, as many group rows as fit, land and building grand totals after the last group, and a
' footer with the page number. Position is carried between events in form-level state (data_sub,
' code_total_sub, print_page_count, did_summary_detail_once), so pages must be requested in order.
' When a From page is set, earlier pages are laid out without drawing, and the loop goes on to the
' next page in the same event.
Imports System.Drawing.Printing
Imports System.Convert
Imports UniversRtns.Utilities
Imports BTRIEVE.BtrieveRtns

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e is typed as Object, so HasMorePages, MarginBounds and Graphics are resolved at run time,
    ''' and the caller must pass print-page event arguments. Each line is placed at y plus
    ''' line_counter times the printFont height.
    ''' </summary>
    Public Sub Print_Summary(ByRef sender As System.Object, ByRef e As System.Object)

        Dim line_counter As Integer
        Dim page_line_count As Single
        Dim current_y As Single
        'declare an X and Y coordinate to set position on printed paper
        Dim x, y As Single
        ' ********************************************  SUMMARY REPORT

        'temp set x to sett margin for print so much to the left.
        Dim pen As System.Drawing.Pen = Nothing
        Try

            page_line_count = 0
            current_y = 0
            line_counter = 0
            'sets the x margin at a relative position so much to the right
            x = 10
            'relative margin to top of page.
            y = 50
            pen = New System.Drawing.Pen(Color.Black, 1)
            Dim category_total As String = Nothing

SumDtl:
            ' Each pass lays out one page; the loop repeats only when pages before the requested
            ' From page have to be skipped.
            While True
                Dim gap As Single

                ' data_sub = 0 marks a fresh run. Records start at index 0 and the first class
                ' code is the first 9 characters.
                If data_sub = 0 Then
                    ' data_sub is also set back to 0 once aggregation finishes, so this block runs
                    ' again on later pages; by then the running totals are already stored, so
                    ' clearing them loses nothing.
                    current_code = Mid$(data_collection(data_sub), 1, 9)
                    tot_current_count = 0
                    tot_current_qty = 0
                    tot_current_value = 0

                End If


                e.HasMorePages = False

                'object must be reset on all pages, since the end of this sub sets this to opposite of current.
                gap = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                ' The column headings below are placed from line_counter as it stands after the
                ' header routine returns.
                Call Print_Top_Header_Summary(e, current_y, line_counter, x, y, pen)

                line = Space$(3) & "Type   Class" & Space$(26) & "Number" & Space$(17) & "Count" & Space$(8) & "Assessment"
                ' ** end print top of report
                current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                ' what_page_to_print sets do_i_print_this_page, so every draw call is guarded; on
                ' skipped pages the layout still advances but nothing is drawn.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                End If
                line_counter += 1
                current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    'changed to start at relative of the beginning of the header.
                    e.Graphics.DrawLine(pen, x, current_y, x + 775, current_y)
                End If
                line_counter += 1
                ' The once flag keeps later pages from summing the records again.
                If did_summary_detail_once = False Then
                    ' line_counter does not change inside this loop, so it ends only through the
                    ' Exit While once data_sub passes data_max.
                    While line_counter < (gap - 3)
                        'determin code break.

                        tot_current_count = tot_current_count + 1
                        ' Quantity comes from characters 70 to 79 of the record and value from 80
                        ' to 91. CSng and CInt throw on non-numeric text, and the Catch below
                        ' reports it.
                        tot_current_qty = tot_current_qty + CSng(Mid$(data_collection(data_sub), 70, 10))
                        tot_current_value = tot_current_value + CInt(Mid$(data_collection(data_sub), 80, 12))

                        data_sub = data_sub + 1

                        ' data_sub has already moved on, so the next record is compared with the
                        ' group being totalled. For codes A, A, B, reading the first B closes
                        ' group A with a count of 2.
                        If Mid$(data_collection(data_sub), 1, 9) <> current_code Then
                            code_total_code(code_total_sub) = current_code
                            code_total_count(code_total_sub) = tot_current_count
                            ' Land groups take their name from nl_name, with the row from
                            ' nf_level_seg. The column is the sixth character for L and S classes,
                            ' or characters 5 and 6 otherwise.
                            If Mid$(current_code, 1, 4) = "ALND" Then
                                Select Case Mid$(current_code, 5, 1)
                                    Case "L"
                                        category_total = nl_name(nf_level_seg(1, 11) - 1, CInt(Mid$(current_code, 6, 1)))
                                    Case "S"
                                        category_total = nl_name(nf_level_seg(1, 91) - 1, CInt(Mid$(current_code, 6, 1)))
                                    Case Else
                                        category_total = nl_name(nf_level_seg(1, 32) - 1, CInt(Mid$(current_code, 5, 2)))
                                End Select
                            Else
                                ' Other groups read the name from a data file chosen by the fifth
                                ' character. R and C use a three-character key from position 6,
                                ' and any other class uses one from position 5.
                                Select Case Mid$(current_code, 5, 1)
                                    Case "R"
                                        category_total = rtn.Get_VG_File(data_path, "vg002.dat", Mid$(current_code, 6, 3))
                                    Case "C"
                                        category_total = rtn.Get_VG_File(data_path, "vg006.dat", Mid$(current_code, 6, 3))
                                    Case Else
                                        category_total = rtn.Get_VG_File(data_path, "vg004.dat", Mid$(current_code, 5, 3))
                                End Select
                            End If
                            code_total_cat(code_total_sub) = category_total
                            code_total_qty(code_total_sub) = tot_current_qty
                            code_total_value(code_total_sub) = tot_current_value
                            ' The slot advances only on a code break. The end-of-data block stores
                            ' the final group at the current slot without advancing it.
                            code_total_sub = code_total_sub + 1
                            current_code = Mid$(data_collection(data_sub), 1, 9)
                            tot_current_count = 0
                            tot_current_qty = 0
                            tot_current_value = 0
                        End If

                        ' Past the last record, the last group is stored and named the same way.
                        ' Then line is cleared, data_sub is reset and the once flag is set.
                        If data_sub > data_max Then
                            code_total_code(code_total_sub) = current_code
                            code_total_count(code_total_sub) = tot_current_count
                            If Mid$(current_code, 1, 4) = "ALND" Then
                                Select Case Mid$(current_code, 5, 1)
                                    Case "L"
                                        category_total = nl_name(nf_level_seg(1, 11) - 1, CInt(Mid$(current_code, 6, 1)))
                                    Case "S"
                                        category_total = nl_name(nf_level_seg(1, 91) - 1, CInt(Mid$(current_code, 6, 1)))
                                    Case Else
                                        category_total = nl_name(nf_level_seg(1, 32) - 1, CInt(Mid$(current_code, 5, 2)))
                                End Select
                            Else
                                Select Case Mid$(current_code, 5, 1)
                                    Case "R"
                                        category_total = rtn.Get_VG_File(data_path, "vg002.dat", Mid$(current_code, 6, 3))
                                    Case "C"
                                        category_total = rtn.Get_VG_File(data_path, "vg006.dat", Mid$(current_code, 6, 3))
                                    Case Else
                                        category_total = rtn.Get_VG_File(data_path, "vg004.dat", Mid$(current_code, 5, 3))
                                End Select
                            End If
                            code_total_cat(code_total_sub) = category_total
                            code_total_qty(code_total_sub) = tot_current_qty
                            code_total_value(code_total_sub) = tot_current_value
                            line = Nothing
                            data_sub = 0
                            did_summary_detail_once = True
                            Exit While
                        End If

                    End While
                End If

                ' The first page reads totals from slot 0. On later pages, code_total_sub keeps
                ' its value from the previous event, so each page continues where the last one
                ' stopped.
                If print_page_count = 1 Then
                    code_total_sub = 0
                End If

SumDtl1:
                ' gap is how many printFont lines fit in the margin height. For example, 1000
                ' units over a 15-unit font gives about 66.7, so rows are drawn while line_counter
                ' is below 63.7. The three lines held back take the blank line and the two grand
                ' totals.
                While line_counter < (gap - 3)
                    Select Case Mid$(code_total_code(code_total_sub), 1, 4)
                        Case "ALND"
                            line = Space$(3) & "LAND"
                        Case Else
                            line = Space$(3) & Mid$(code_total_code(code_total_sub), 1, 4)
                    End Select
                    line = line & Space$(3) & Mid$(code_total_code(code_total_sub), 5, 5)
                    ' Columns have fixed widths: the category is padded or cut to 15 characters,
                    ' and numbers are right-aligned. For example, a count of 1234567 becomes
                    ' 1,234,567 padded to 13 characters.
                    line = line & Space$(1) & LSet(code_total_cat(code_total_sub), 15) & Space$(3) & RSet(Format$(code_total_count(code_total_sub), "#,###,###,##0"), 13) & Space$(7) & RSet(Format$(code_total_qty(code_total_sub), "#,###,###,##0.0"), 15) & Space$(5) & RSet(Format$(code_total_value(code_total_sub), "#,###,###,##0"), 13)

                    ' Slot 0 of the grand totals gathers land groups and slot 1 all others. They
                    ' grow as rows are drawn, so they are complete only after the last row.
                    If Mid$(code_total_code(code_total_sub), 1, 4) = "ALND" Then
                        grand_total_count(0) = grand_total_count(0) + code_total_count(code_total_sub)
                        grand_total_qty(0) = grand_total_qty(0) + code_total_qty(code_total_sub)
                        grand_total_value(0) = grand_total_value(0) + code_total_value(code_total_sub)
                    Else
                        grand_total_count(1) = grand_total_count(1) + code_total_count(code_total_sub)
                        grand_total_qty(1) = grand_total_qty(1) + code_total_qty(code_total_sub)
                        grand_total_value(1) = grand_total_value(1) + code_total_value(code_total_sub)
                    End If
                    code_total_sub = code_total_sub + 1
                    current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                    End If
                    line_counter += 1

                    ' An empty slot after the current one marks the end of the groups, and the
                    ' totals are then written on this same page.
                    If code_total_code(code_total_sub) = Nothing Then
                        line = " "
                        current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                        End If
                        line_counter += 1

                        line = "   Grand Total Land " & Space$(12) & Space$(2) & RSet(Format$(grand_total_count(0), "#,###,###,##0"), 13) & Space$(7) & RSet(Format$(grand_total_qty(0), "#,###,###,##0.0"), 15) & Space$(5) & RSet(Format$(grand_total_value(0), "#,###,###,##0"), 13)
                        current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                        End If
                        line_counter += 1

                        line = "   Grand Total Bldg " & Space$(12) & Space$(2) & RSet(Format$(grand_total_count(1), "#,###,###,##0"), 13) & Space$(7) & RSet(Format$(grand_total_qty(1), "#,###,###,##0.0"), 15) & Space$(5) & RSet(Format$(grand_total_value(1), "#,###,###,##0"), 13)
                        current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                        End If
                        line_counter += 1
                        line = Nothing
                        ' line is cleared before the jump so the test after the label can tell a
                        ' finished report from a full page.
                        GoTo SumDtl2
                    End If

                End While
' If the page filled before the groups ran out, line still holds the last row's text, and another
' page is requested. Nothing means the report is finished, and did_reset_once is cleared.
SumDtl2:
                ' this test has to be here, else the printing will start a new page and roll out for the exit not to occur after this statement evaluates.
                If line IsNot Nothing Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                    did_reset_once = False
                End If

                line_counter = 80
                current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(pen, x, current_y, x + 775, current_y)
                End If
                line_counter += 1
                ' The leading spaces push the page number toward the right edge, and LSet pads it
                ' to three characters.
                line = Space$(14) & Space$(32) & Space$(75) & "Page " & LSet(Format$(print_page_count, "##0"), 3)
                current_y = y + line_counter * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x, current_y, New StringFormat())
                End If
                ' Both counters advance on every page, drawn or skipped, and the range checks
                ' below compare against them.
                what_page_am_i_on += 1
                print_page_count += 1

                If e.HasMorePages = False Then
                    Exit While
                End If

                ' With no From page, each event renders one page and the print system calls back
                ' for the next.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    ' just print all pages
                    Exit While
                End If
                ' FromPage and ToPage are both bound when one of the two are set. so now check if within range.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    ' end of all prints requested
                    e.HasMorePages = False
                    Exit While
                End If
                ' Once what_page_am_i_on passes the From page, this event is done. Otherwise the
                ' positions below are reset and the next page is laid out in the same event.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    ' allready at from page and within range
                    Exit Sub
                End If

                ' need to reset everything that changes due to the opposite of some load settings.
                ' we need to reload the page until we reach the save page number at the end.
                page_line_count = 0
                current_y = 0
                line_counter = 0
                x = 10
                y = 50

            End While        ' the below statement closes the page loop

        Catch exc As Exception
            ' exc.ToString includes the stack trace in the message shown.
            MsgBox("Print_Summary rtn failed: " & exc.ToString())

        Finally
            ' Releasing the pen in Finally covers both normal exit and the error path.
            If pen IsNot Nothing Then pen.Dispose()
        End Try
    End Sub

End Class
