' Lays out one printed page of the data-item listing on each pass: a top header, a column heading,
' one row for each non-empty item in Form2's table, then a footer with the selected index entry
' and the page number. Position is kept across calls in Form2.ud and the page counters, so each
' print-page event resumes at the next item. When a From page is set, the pages before it are laid
' out again within the same call, with drawing gated by what_page_to_print, until the wanted page
' has been produced.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' sender and e are late-bound, so e must expose HasMorePages, Graphics and MarginBounds in the
    ''' way PrintPageEventArgs does.
    ''' </summary>
    Public Sub Print_Detail(ByRef sender As System.Object, ByRef e As System.Object)

        Try
            Dim total As Single = 0
            Dim depth As Single = 0
            Dim x As Integer = 0
            Dim x_pos As Single = 10
            Dim y_pos As Single = 50
            Using Pen As New System.Drawing.Pen(Color.Black, 1)

            Do
                e.HasMorePages = False
                ' This is the number of text lines that fit on the page. For example, a 900-unit
                ' margin height with a 15-unit font gives 60, so item rows run while x is below 57
                ' and the footer takes rows 58 and 59.
                total = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                ' 2/11/09 Print_Descrip
                Print_Top_Header_Detail(e, depth, x, x_pos, y_pos, Pen)

                line = Space(1) & "Line" & Space(2) & "Row" & Space(2) & "Column" & Space(2) & "Type" & Space(2) & "Data"

                ' print the header line
                depth = y_pos + (x * printFont.GetHeight(e.Graphics))
                ' Every draw is gated this same way, so a skipped page still advances x, ud and
                ' the counters exactly as a printed page would.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x_pos, depth, New StringFormat())
                End If
                x += 1

                'print a line of dashes
                depth = y_pos + (x * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(Pen, x_pos, depth, x_pos + 775, depth)
                End If
                x += 1

                finished_detail = False

                ' Form2.ud is not reset here, so each page continues from where the previous one
                ' stopped.
                While (x < total - 3)



                    ' An empty slot uses no row but still advances ud.
                    If Form2.univers_data(Form2.ud) <> Nothing Then
                        Form2.Update_UD_Items_From_Table()
                        line = "  " & Format(Form2.ud, "000") & "  " & Format(Form2.ud_start_row, "000") & "    " & Format(Form2.ud_start_col, "000") & "     " & Form2.ud_item_type & "   " & Form2.ud_data
                        depth = y_pos + (x * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, x_pos, depth, New StringFormat())
                        End If
                        x += 1
                    End If



                    ' we see if we are into the calc table yet
                    If Form2.ud = Form2.univers_data_max_tables Then
                        finished_detail = True
                        ' Clearing line tells the test after the loop that the table ended on this
                        ' page. Otherwise line still holds the last text drawn, which means the
                        ' page filled up first.
                        line = Nothing
                        Exit While
                    End If
                    Form2.ud += 1
                End While

                ' 2/17/09
                If line IsNot Nothing Then
                    e.HasMorePages = True
                ElseIf Form2.univers_calc_data_max_tables > 0 Then
                    e.hasmorepages = True
                    ' Once the detail table is done, this sends the next print-page event to the
                    ' calc tables.
                    which_to_print = "c"
                Else
                    e.HasMorePages = False
                End If


                ' put a line of dashes
                x = CInt(Int(total)) - 2
                depth = y_pos + (x * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(Pen, x_pos, depth, x_pos + 775, depth)
                End If
                x += 1

                ' Characters two to four of the selected list entry are the index key used for the
                ' footer title.
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)


                depth = y_pos + (x * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, x_pos, depth, New StringFormat())
                End If
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                ' With no page range, the method returns after one page and the print loop calls
                ' it again. With a range, it stops the job past ToPage, returns once
                ' what_page_am_i_on exceeds FromPage, and otherwise resets the layout values and
                ' lays out the next page in this same call.
                If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        ' wait for our page return
                        e.HasMorePages = False
                        Exit Sub
                    End If
                    ' 2/18/09
                    If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

                total = 0
                depth = 0
                x = 0
                x_pos = 10
                y_pos = 50


            Loop While finished_detail <> True
            End Using

        Catch ex As Exception
            ' Any failure ends the print job instead of asking for more pages.
            e.HasMorePages = False
            MsgBox("Print_Detail rtn failed: " & ex.ToString)

        End Try

    End Sub
End Class
