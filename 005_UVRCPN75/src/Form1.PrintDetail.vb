' Lays out one page of a grouped detail report for each print-page call, walking the form's
' data_collection records from data_sub onward. Each page gets the shared header, a group heading
' with a looked-up category name, column titles and a rule. Detail rows follow until the page
' fills or the group code changes; a change prints a total line, stores the group totals in the
' code_total arrays and ends the page. data_sub, current_code, the running totals and the page
' counters live on the form and carry across calls, so data_sub must be 0 when a print run starts.
' Pages before the dialog's FromPage are laid out in a loop within a single call.
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sender and e are late-bound; e is used as print-page event arguments through HasMorePages,
    ''' MarginBounds and Graphics.
    ''' </summary>
    Sub Print_Detail(ByRef sender As Object, ByRef e As Object)

        Try

            Dim lines_per_page As Single = 0
            Dim y_pos As Single = 0
            Dim line_counter As Integer = 0
            Dim left_margin As Single = 10
            Dim date_line As Single = 50
            Using my_pen As Pen = New Pen(Color.Black, 1)

            Dim my_cat As String = Nothing

            Do

                ' data_sub is 0 only at the start of a run, since it is rewound to 0 whenever the
                ' data runs out; the first record's code then seeds the group and the totals are
                ' cleared.
                If data_sub = 0 Then

                    ' Records are read from index 0 upward. Within a record, chars 1-9 are the
                    ' group code, 70-79 the count and 80-91 the value.
                    current_code = Mid(data_collection(data_sub), 1, 9)
                    tot_current_count = 0
                    tot_current_qty = 0
                    tot_current_value = 0

                End If

                ' This is cleared on each pass and set again after the detail loop, depending on
                ' whether line ends up Nothing.
                e.HasMorePages = False

                ' Calculate the number of lines per page.
                lines_per_page = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                Call Print_Top_Header_Detail(e, y_pos, line_counter, left_margin, date_line, my_pen)

                ' The group heading shows characters 5 to 9 of the current record, followed by the
                ' category name chosen below.
                line = Space(2) & Mid(data_collection(data_sub), 5, 5)

                ' ALND codes take the name from nl_name. A fifth character of L or S uses segment
                ' 11 or 91 and keys on character 6, and any other uses segment 32 and keys on
                ' characters 5 and 6. Other codes read a vg file: R uses vg002 and C uses vg006
                ' with characters 6 to 8, and anything else uses vg004 with characters 5 to 7.
                Select Case Mid(current_code, 1, 4)

                    Case "ALND"

                        Select Case Mid(current_code, 5, 1)

                            Case "L"

                                my_cat = nl_name(nf_level_seg(1, 11) - 1, Mid(current_code, 6, 1))

                            Case "S"

                                my_cat = nl_name(nf_level_seg(1, 91) - 1, Mid(current_code, 6, 1))

                            Case Else

                                my_cat = nl_name(nf_level_seg(1, 32) - 1, Mid(current_code, 5, 2))

                        End Select

                    Case Else

                        Select Case Mid(current_code, 5, 1)

                            Case "R"

                                my_cat = rtn.Get_VG_File(data_path, "vg002.dat", Mid(current_code, 6, 3))

                            Case "C"

                                my_cat = rtn.Get_VG_File(data_path, "vg006.dat", Mid(current_code, 6, 3))

                            Case Else

                                my_cat = rtn.Get_VG_File(data_path, "vg004.dat", Mid(current_code, 5, 3))

                        End Select

                End Select

                line = line & " " & my_cat

                ' With date_line 50 and a font height of 16, row 3 sits at 50 + 48 = 98.
                y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                ' Each draw is gated by do_i_print_this_page after this call, but line_counter
                ' advances either way, so row positions match whether or not the page is drawn.
                Call what_page_to_print()

                If do_i_print_this_page = True Then

                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                End If

                line_counter += 1

                line = "Property" & Space(29) & "Owner  Name" & Space(23) & "Count    Assessment"

                y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                Call what_page_to_print()

                If do_i_print_this_page = True Then

                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                End If

                line_counter += 1

                y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                Call what_page_to_print()

                If do_i_print_this_page = True Then

                    e.Graphics.DrawLine(my_pen, left_margin, y_pos, left_margin + 775, y_pos)

                End If

                line_counter += 1

Primary_Loop:

                ' A MarginBounds height of 1000 and a font height of 16 give 62.5 lines, so rows
                ' stop once line_counter reaches 60.
                Do While line_counter < lines_per_page - 3

                    ' Running past data_max sets line to Nothing, which later signals that no
                    ' pages remain, and rewinds data_sub for the next run.
                    If data_sub > data_max Then

                        line = Nothing
                        data_sub = 0
                        Exit Do

                    Else

                        ' Five fixed-width fields are printed, each padded with two spaces.
                        line = Mid(data_collection(data_sub), 10, 20) & Space(2) & Mid(data_collection(data_sub), 30, 20) & Space(2) & Mid(data_collection(data_sub), 50, 20) & Space(2) & Mid(data_collection(data_sub), 70, 10) & Space(2) & Mid(data_collection(data_sub), 80, 12) & Space(2)

                        y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                        Call what_page_to_print()

                        If do_i_print_this_page = True Then

                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                        End If

                        line_counter += 1

                        tot_current_count += 1
                        ' The qty total sums the count field as a Single. The value field goes
                        ' through CInt, so a figure outside the Integer range throws and lands in
                        ' the Catch.
                        tot_current_qty += CSng(Mid(data_collection(data_sub), 70, 10))
                        tot_current_value += CInt(Mid(data_collection(data_sub), 80, 12))

                        data_sub += 1

                        ' The empty Then branch means that a record with the same code keeps
                        ' filling the page.
                        If Mid(data_collection(data_sub), 1, 9) = current_code Then

                        Else

                            line = " "

                            y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                            Call what_page_to_print()

                            If do_i_print_this_page = True Then

                                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                            End If

                            line_counter += 1

                            line = Space(3) & RSet(Format(tot_current_count, "#,###,###,##0"), 13) & " Values" & Space(7) & "Total  " & LSet(my_cat, 15) & Space(9) & RSet(Format(tot_current_qty, "#,###,###,##0.0"), 15) & Space(1) & RSet(Format(tot_current_value, "#,###,###,##0"), 13)

                            y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                            ' code_total_sub points at the next free slot, so each finished group
                            ' takes one slot in print order.
                            code_total_code(code_total_sub) = current_code
                            code_total_count(code_total_sub) = tot_current_count
                            code_total_cat(code_total_sub) = my_cat
                            code_total_qty(code_total_sub) = tot_current_qty
                            code_total_value(code_total_sub) = tot_current_value
                            code_total_sub += 1

                            Call what_page_to_print()

                            If do_i_print_this_page = True Then

                                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                            End If

                            line_counter += 1

                            ' The next group is seeded from the record that broke the run.
                            current_code = Mid(data_collection(data_sub), 1, 9)

                            tot_current_count = 0
                            tot_current_qty = 0
                            tot_current_value = 0

                            ' A blank code after a group ends the whole report, just as running
                            ' out of records does.
                            If Mid(data_collection(data_sub), 1, 9) = Nothing Then

                                line = Nothing
                                data_sub = 0
                                Exit Do

                            End If

                            ' A group change always ends the page; line still holds the total
                            ' text, so HasMorePages becomes True below.
                            Exit Do

                        End If

                        If data_sub > data_max Then

                            line = Nothing
                            data_sub = 0
                            Exit Do

                        End If

                    End If

                Loop

                If line IsNot Nothing Then

                    e.HasMorePages = True

                Else

                    e.HasMorePages = False

                    did_reset_once = False

                End If

                ' The footer rule and page number always sit at row 80, wherever the detail rows
                ' stopped.
                line_counter = 80

                y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                Call what_page_to_print()

                If do_i_print_this_page = True Then

                    e.Graphics.DrawLine(my_pen, left_margin, y_pos, left_margin + 775, y_pos)

                End If

                line_counter += 1

                line = Space(14) & Space(32) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)

                y_pos = date_line + (line_counter * printFont.GetHeight(e.Graphics))

                Call what_page_to_print()

                If do_i_print_this_page = True Then

                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat)

                End If

                ' Both counters advance even for pages that were not drawn.
                what_page_am_i_on += 1
                print_page_count += 1

                ' With FromPage 0, each call lays out exactly one page and leaves it to the
                ' printing framework to call again while HasMorePages is True.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then ' user selected ALL

                    Exit Do

                End If

                ' With ToPage 3, finishing page 3 makes print_page_count 4, which exceeds 3, so
                ' printing stops.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then ' hit last page they asked for

                    e.HasMorePages = False
                    Exit Do

                End If

                If e.HasMorePages = False Then ' no data left to lay out

                    Exit Do

                End If

                ' Past FromPage, the page just laid out falls in the requested range, so the call
                ' returns; earlier pages keep looping within this call.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then

                    Exit Sub

                End If

                ' Layout values are reset so that the next page laid out in this same call starts
                ' from the top.
                lines_per_page = 0
                y_pos = 0
                line_counter = 0
                left_margin = 10
                date_line = 50

            Loop

            End Using

        Catch ex As Exception

            ' Any exception, including the CInt overflow above, ends the page with a message, and
            ' HasMorePages keeps whatever value was last assigned.
            MsgBox("Print_Detail rtn failed: " & ex.ToString)

        End Try

    End Sub

End Class
