' Lays out the user-defined calculations table as printed pages, one page per pass of the outer
' loop, onto the Graphics of the print event. Each page gets the shared top header, a column
' heading and separator, one row per non-empty entry of Form2.univers_calc_data starting at the
' current Form2.udc, then a footer with the selected index line and page number. Form2.udc,
' print_page_count and what_page_am_i_on live outside this routine, so each call resumes where the
' previous page stopped. Every draw is gated by the do_i_print_this_page flag set by
' what_page_to_print, which lets pages before a chosen start page be laid out without being drawn.
Imports Univers

Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts as a print-page handler: e is late-bound and must expose HasMorePages, MarginBounds and
    ''' Graphics.
    ''' </summary>
    Public Sub Print_Calculations(ByRef sender As Object, ByRef e As Object)
        'print the calculations dialog

        Try

            ' Rows that fit on the page; a 1000-unit margin height with a 15-unit font line gives
            ' 66.67.
            Dim loop_counter_max As Single = 0
            Dim yPos As Single = 0
            ' Row index on the current page; every y position is topMargin plus this times the
            ' font line height.
            Dim loop_counter As Integer = 0
            Dim leftMargin As Single = 10
            Dim topMargin As Single = 50
            Dim Side_A, Side_B As String
            Dim calc_op_card As String

            'most common line separator pen
            Using lineSeparatorPen = New System.Drawing.Pen(Drawing.Color.Black, 1)

            Do
                e.HasMorePages = False

                'find max loop
                loop_counter_max = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                'print top header
                Print_Top_Header_Detail(e, yPos, loop_counter, leftMargin, topMargin, lineSeparatorPen)
                'document column headers
                line = Space(1) & "Line" & Space(2) & "Calc #" & Space(2) & "Description" & Space(2) & "Format" & Space(9) & "Card/Item" & Space(2) & "Name" & Space(18) & "Op" & Space(1) & "Card/Item" & Space(2) & "Name" & Space(17) & "Rounding"
                ' Uses whatever row loop_counter holds once the top header has been printed.
                yPos = topMargin + (loop_counter * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If

                loop_counter += 1
                'blank row
                yPos = topMargin + (loop_counter * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawLine(lineSeparatorPen, leftMargin, yPos, leftMargin + 775, yPos)
                End If

                loop_counter += 1

                ' Drives the outer loop; it is set only when the last table row has been reached.
                finished_calculations = False

                ' With a capacity of 66.67 the rows run while loop_counter < 63.67, so the last
                ' calculation row is 63, leaving rows 64 and 65 for the footer.
                Do While loop_counter < loop_counter_max - 3 'leave space at bottom
                    'print calculation lines
                    If Form2.univers_calc_data(Form2.udc) <> Nothing Then
                        ' Loads the ud_calc_* fields for the current Form2.udc row; everything
                        ' below reads those fields.
                        Form3.Update_UD_Calc_Items_From_Table()
                        ' The card type holds a character code: 67 ("C") marks a constant, "T" a
                        ' temporary result of another calculation, and any other value is a card
                        ' number.
                        If Form3.ud_calc_card_type1 = CInt(Asc("C")) Then
                            Side_A = LSet("Constant=" & Form3.ud_calc_constant1.ToString, 31)
                        ElseIf Form3.ud_calc_card_type1 = CInt(Asc("T")) Then
                            Form3.Find_Calc_Nr(Form3.ud_calc_item_nr1)
                            ' A found_calc_nr of 0 means no calculation has that number, so "???"
                            ' is shown in place of its text.
                            If Form3.found_calc_nr = 0 Then
                                Side_A = LSet("Temp=" & Form3.ud_calc_item_nr1.ToString & " ???", 31)
                            Else
                                ' Shows characters 2 to 11 of the referenced calculation's table
                                ' row, padded to 31 characters like the constant form.
                                Side_A = LSet("Temp=" & Form3.ud_calc_item_nr1.ToString & " " & Mid(Form2.univers_calc_data(Form3.found_calc_nr), 2, 10), 31)
                            End If
                        Else
                            ' Card and item numbers are one-based, so both are shifted down by one
                            ' to index nc_card_name and nf_name; a zero would give index -1 and
                            ' end in the Catch below. Unlike the other forms this one is not
                            ' padded to 31.
                            Side_A = Form3.ud_calc_card_type1 & "=" & nc_card_name(Form3.ud_calc_card_type1 - 1) & "," & Format(Form3.ud_calc_item_nr1, "000") & "=" & nf_name(Form3.ud_calc_card_type1 - 1, Form3.ud_calc_item_nr1 - 1)
                        End If
                        ' The second operand follows the same three cases as the first.
                        If Form3.ud_calc_card_type2 = CInt(Asc("C")) Then
                            Side_B = LSet("Constant=" & Form3.ud_calc_constant2.ToString, 31)
                        ElseIf Form3.ud_calc_card_type2 = CInt(Asc("T")) Then
                            Form3.Find_Calc_Nr(Form3.ud_calc_item_nr2)
                            If Form3.found_calc_nr = 0 Then
                                Side_B = LSet("Temp=" & Form3.ud_calc_item_nr2.ToString & " ???", 31)
                            Else
                                Side_B = LSet("Temp=" & Form3.ud_calc_item_nr2.ToString & " " & Mid(Form2.univers_calc_data(Form3.found_calc_nr), 2, 10), 31)
                            End If
                        Else
                            Side_B = Form3.ud_calc_card_type2 & "=" & nc_card_name(Form3.ud_calc_card_type2 - 1) & "," & Format(Form3.ud_calc_item_nr2, "000") & "=" & nf_name(Form3.ud_calc_card_type2 - 1, Form3.ud_calc_item_nr2 - 1)
                        End If
                        ' Op codes 1 to 5 are known; any other value prints "Unk".
                        Select Case Form3.ud_calc_op_code
                            Case 1
                                calc_op_card = " + "
                            Case 2
                                calc_op_card = " - "
                            Case 3
                                calc_op_card = " * "
                            Case 4
                                calc_op_card = " / "
                            Case 5
                                calc_op_card = "Sum"
                            Case Else
                                calc_op_card = "Unk"
                        End Select
                        line = "  " & Format(Form2.udc, "000") & "    " & Format(Form3.ud_calc_nr, "000") & "   " & Form3.ud_calc_desc & "   " & Form3.ud_calc_format & " " & Side_A & " " & calc_op_card & " " & Side_B & " Rounding Factor=" & CStr(Form3.ud_calc_round)
                        yPos = topMargin + (loop_counter * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                        End If
                        ' Only printed rows advance the row counter, so empty table entries take
                        ' no page space.
                        loop_counter += 1
                    End If

                    'finished printing all calculations
                    If Form2.udc = Form2.univers_calc_data_max_tables Then               'last table row
                        ' The row at the maximum index has already been printed above; setting
                        ' line to Nothing tells the check after this loop that the table is done.
                        line = Nothing                       'reached the last calc item
                        finished_calculations = True
                        Exit Do
                    Else
                        ' Advancing only after a row is printed means that when the page fills,
                        ' the next page starts at the first unprinted row.
                        Form2.udc += 1
                    End If
                Loop
                ' Both branches ask for another page; only the end-of-table case also switches
                ' which_to_print.
                If line IsNot Nothing Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = True
                    which_to_print = "o"                                'reached logical end.  go back to print menu mode
                End If

                ' The footer goes on the last two rows of the computed page capacity.
                loop_counter = CInt(Int(loop_counter_max)) - 2
                yPos = topMargin + (loop_counter * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawLine(lineSeparatorPen, leftMargin, yPos, leftMargin + 775, yPos)
                End If

                loop_counter += 1

                'line index number as page
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                ' ul comes from characters 2 to 4 of the selected list entry and indexes
                ' univers_index_line; the page number is left-aligned in 3 characters.
                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                yPos = topMargin + (loop_counter * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If

                ' Both counters advance once for every page laid out, whether or not it was drawn.
                what_page_am_i_on += 1
                print_page_count += 1
                ' With no range, each call lays out exactly one page and relies on HasMorePages
                ' for the next call.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    'print everything
                    Exit Do
                Else
                    'print ranges
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then      'past the last page you want to print so stop
                        e.HasMorePages = False                                          'not really the last page but the last page to print so print nothing else
                        Exit Do
                    Else
                        ' Before the start page, the layout values are reset and the next page is
                        ' laid out within this same call.
                        If what_page_am_i_on <= PrintDialog1.PrinterSettings.FromPage Then       'check to see if you are still before the starting page that you want to print
                            'so reset these values and go on with the next page
                            loop_counter_max = 0
                            yPos = 0
                            loop_counter = 0
                            leftMargin = 10
                            topMargin = 50
                        Else
                            ' An in-range page has been laid out; leaving returns with
                            ' HasMorePages as set above, so the next call carries on.
                            Exit Sub                                                            'starting page has been passed so leave this routine
                        End If
                    End If
                End If
            Loop While finished_calculations = False
            End Using

        Catch ex As Exception
            ' Errors are reported and no further pages are requested.
            e.HasMorePages = False
            MsgBox("Print_Calculations rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
