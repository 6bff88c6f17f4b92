' Lays out one page of a detail listing for a print job: a header from Print_Top_Header_Detail, a
' column heading and rule, then one line per non-empty Form2 universe data table, starting at
' Form2.ud and advancing it so the next page event resumes where this page stopped. Every draw is
' gated by what_page_to_print setting do_i_print_this_page, so pages outside the chosen range
' still advance state without being drawn. Each page ends with a footer rule and an index line
' carrying the page number.
Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    Public Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        Try
            Dim pgct, cpg As Single
            pgct = 0.0 : cpg = 0.0
            Dim ct As Integer = 0 'track lines
            Dim x, y As Single
            x = 10 : y = 50
            Using myPen As System.Drawing.Pen = New System.Drawing.Pen(Drawing.Color.Black, 1) ' Create pen.
            Do
                e.HasMorePages = False
                ' pgct is how many font-height lines fit in the margin height; for example, a
                ' height of 1000 with a font height of 20 gives 50 lines.
                pgct = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                'print top columns
                Print_Top_Header_Detail(e, cpg, ct, x, y, myPen)

                line = Space(1) & "Line" & Space(2) & "Row" & Space(2) & "Column" & Space(2) & "Type" & Space(2) & "Data"
                ' The vertical position is y plus ct line heights, so ct 0 puts this heading at y
                ' 50.
                cpg = y + (ct * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x, cpg, New StringFormat)
                End If

                ct = ct + 1
                cpg = y + (ct * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, x, cpg, x + 775, cpg)
                End If

                ct = ct + 1

                'print detail
                finished_detail = False
                ' Stopping three lines short of pgct leaves room for the footer rule at pgct-2 and
                ' the footer text at pgct-1.
                While ct < pgct - 3
                    ' Empty table entries use no line, but ud still advances below.
                    If Form2.univers_data(Form2.ud) = vbNullString Then
                    Else
                        Form2.Update_UD_Items_From_Table()
                        line = "  " & Format(Form2.ud, "000") & "  " & Format(Form2.ud_start_row, "000") & "    " & Format(Form2.ud_start_col, "000") & "     " & Form2.ud_item_type & "   " & Form2.ud_data
                        cpg = y + (ct * printFont.GetHeight(e.Graphics))

                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, x, cpg, New StringFormat)
                        End If

                        ct = ct + 1
                    End If
                    ' Reaching univers_data_max_tables ends the detail, and line is cleared so the
                    ' test after the loop can tell a finished listing from a full page.
                    If Form2.ud = Form2.univers_data_max_tables Then
                        finished_detail = True
                        line = vbNullString
                        Exit While
                    Else
                        Form2.ud = Form2.ud + 1
                    End If
                End While

                ' vbNullString is Nothing, so this branch means the detail finished; when calc
                ' tables exist, printing moves on to section "c".
                If line Is Nothing Then
                    If Form2.univers_calc_data_max_tables > 0 Then
                        e.hasmorepages = True
                        which_to_print = "c"
                    Else
                        e.HasMorePages = False
                    End If
                Else
                    e.HasMorePages = True
                End If

                ct = CInt(Int(pgct)) - 2 'position near end of page
                cpg = y + (ct * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, x, cpg, x + 775, cpg)
                End If

                ct = ct + 1

                ' Characters 2 to 4 of the selected list item give the index key for the footer.
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                cpg = y + (ct * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x, cpg, New StringFormat)
                End If

                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                ' A FromPage of zero exits after one page and leaves HasMorePages to drive the
                ' next call. Otherwise pages keep looping until what_page_am_i_on passes FromPage,
                ' and passing ToPage stops the job.
                If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        e.HasMorePages = False
                        Exit Do
                    End If
                    If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                        Exit Sub
                    End If
                Else
                    Exit Do
                End If

                ' Layout restarts for the next page produced within this same call.
                pgct = 0.0 : cpg = 0.0
                ct = 0 'track lines
                x = 10 : y = 50

            Loop Until finished_detail = True
            End Using

        Catch excep As Exception
            ' Any failure ends the whole print job.
            e.HasMorePages = False
            MsgBox("Print_Detail rtn failed: " + excep.ToString)
        End Try
    End Sub


End Class
