' Prints one or more pages of a parameter and line detail report from the print page handler and
' walks a list of fixed-layout records held on Form2. Each page gets a header, a parameter
' section, a column heading, as many record rows as fit, a footer rule and a page-number line.
' Form2.ud is the record cursor and lasts between calls, so the next page resumes where the last
' one stopped. When the dialog gives a start page, earlier pages are still laid out so the cursor
' and page counters advance, and only pages passed by what_page_to_print are drawn.
Imports System.IO.Ports
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The arguments are late-bound: e is used through the members of a print page event argument.
    ''' Each pass of the outer loop lays out one page. The loop repeats only to skip through pages
    ''' before the requested start page.
    ''' </summary>
    Sub Print_Detail(ByRef sender As Object, ByRef e As Object)

        Try

            Dim ln_limit As Single
            Dim count As Integer
            Dim x As Single
            Dim y As Single
            Dim y_top As Single
            Dim myPen As Pen
            Dim ud_card_type, ud_nf, ud_item_nr As Integer

            Dim card_string As String
            Dim item_nr_string As String
            Dim screen_string As String
            Dim screen_factor_string As String
            Dim selwgt_string As String
            Dim adj_string As String
            Dim selwgt_type_string As String
            Dim adj_type_string As String

            ln_limit = 0.0
            y = 0.0
            count = 0
            x = 10
            y_top = 50

            myPen = New Pen(Drawing.Color.Black, 1)


            Do

                ' This is cleared on each pass so that only the decision made after the record
                ' loop counts for the page.
                e.HasMorePages = False

                ' ln_limit is the number of text rows in the margin area. For example, a margin
                ' height of 1000 with a font height of 12.5 gives 80 rows, and record rows then
                ' stop once count reaches 77.
                ln_limit = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                Print_Top_Header_Detail(e, y, count, x, y_top, myPen)

                line = Space(1) & "Parameter Detail"
                ' Rows are placed by count. With a font height of 15, count 4 gives y = 50 + 4 ×
                ' 15 = 110.
                y = y_top + count * printFont.GetHeight(e.Graphics)
                ' Each draw is gated by what_page_to_print. The layout and counters still advance
                ' on pages that are not drawn, so later pages land at the same place.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, y, New StringFormat)
                End If
                count += 1
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, x, y, x + 775, y)
                End If
                count += 1

                ' Print_Parm_Detail is given count and y, and it advances them, so the sections
                ' that follow start below its output.
                Print_Parm_Detail(e, y, count, x, y_top, myPen)

                line = Space(1) & "Line Detail"
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, y, New StringFormat)
                End If
                count += 1
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, x, y, x + 775, y)
                End If
                count += 1

                line = Space(5) & "Line" & Space(2) & "Card" & Space(2) & "Item" & Space(2) & "Screen" & Space(2) & "Factor" & Space(5) & Space(10) & "Format" & Space(21) & "SelWgt" & Space(2) & "Type" & Space(11) & "Adj" & Space(2) & "Type"
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, y, New StringFormat)
                End If
                count += 1

                finished_detail = False

                'print the card details
                Do While count < ln_limit - 3
                    ' A record is read by position. Char 1 is the card type, char 2 the item
                    ' number, chars 3 to 6 and 7 to 10 are singles, char 11 is the screen flag,
                    ' and chars 12 and 13 are the two type codes.
                    If Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1) <> Nul Then
                        Form2.ud_card_type = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1))
                        Form2.ud_item_nr = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))
                        Form2.ud_selwgt = rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 3, 4))
                        Form2.ud_adj = rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 7, 4))
                        Form2.ud_screen = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 11, 1))
                        If Form2.ud_screen = 1 Then
                            screen_string = "S"
                        Else
                            screen_string = " "
                        End If
                        Form2.ud_selwgt_type = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 12, 1))
                        Form2.ud_adj_type = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 13, 1))

                        ' Card type 254 is a text row. Its factor column is the first 40 chars of
                        ' univers_data, indexed by the item byte, and the numeric columns are left
                        ' blank.
                        If Form2.ud_card_type = 254 Then
                            card_string = Space(2)
                            screen_factor_string = Mid(Form2.univers_data(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))), 1, 40)
                        Else
                            card_string = Format(Form2.ud_card_type, "00")
                            ud_card_type = Form2.ud_card_type
                            ud_item_nr = Form2.ud_item_nr
                            ' Names are looked up with zero-based indexes, so card 3 item 5 reads
                            ' nf_name(2, 4). The format name is cut to 18 chars. Card type 0 gets
                            ' 39 blanks, so the columns still line up.
                            If ud_card_type > 0 Then
                                screen_factor_string = nf_name(ud_card_type - 1, ud_item_nr - 1)
                                ud_nf = nf_format(ud_card_type - 1, ud_item_nr - 1)
                                screen_factor_string = screen_factor_string & " " & Mid(nr_format(ud_nf), 1, 18)
                            Else
                                screen_factor_string = Space(39)
                            End If
                        End If

                        If Form2.ud_card_type = 254 Then
                            item_nr_string = Space(3)
                            selwgt_string = " "
                            adj_string = " "
                            selwgt_type_string = " "
                            adj_type_string = " "
                        Else
                            item_nr_string = Format(Form2.ud_item_nr, "000")
                            ' Values are padded to four integer digits and three decimals, and
                            ' then passed through Form2.Replace_Zero_Until_Period before they go
                            ' into the column.
                            selwgt_string = Format(Form2.ud_selwgt, "0000.000")
                            selwgt_string = Form2.Replace_Zero_Until_Period(selwgt_string)
                            adj_string = Format(Form2.ud_adj, "0000.000")
                            adj_string = Form2.Replace_Zero_Until_Period(adj_string)
                            selwgt_type_string = Format(Form2.ud_selwgt_type, "0")
                            adj_type_string = Format(Form2.ud_adj_type, "0")
                        End If

                        ' The columns depend on fixed-width pieces and literal spacing. A change
                        ' to any Format mask shifts every column to its right.
                        line = Space(7) & Format(Form2.ud, "00") & Space(4) & card_string & Space(3) & item_nr_string & Space(4) & screen_string & Space(5) & screen_factor_string & Space(7) & selwgt_string & Space(4) & selwgt_type_string & Space(7) & adj_string & Space(4) & adj_type_string
                        y = y_top + count * printFont.GetHeight(e.Graphics)
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, y, New StringFormat)
                        End If
                        count += 1

                    End If

                    If Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1) = Nul Then
                        finished_detail = True
                        ' Nothing marks the end of the list. If the row limit ends the loop
                        ' instead, line still holds the last text and another page is requested
                        ' when entries remain.
                        line = Nothing
                        Exit Do
                    End If
                    ' The cursor advances only after a non-empty record is handled, so at the row
                    ' limit it is left on the next record not yet printed.
                    Form2.ud += 1
                Loop

                'set up next page if you haven't gotten to the end of the card detail
                If line IsNot Nothing AndAlso Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1) <> Nul Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                    finished_detail = True
                End If

                ' The footer is always placed at row 80, whatever ln_limit is.
                count = 80
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, x, y, x + 775, y)
                End If
                count += 1

                ' ul is parsed from chars 2 to 4 of the selected list text. For example, "012"
                ' gives 12. Text that is not numeric raises an exception, which is caught below.
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))

                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                y = y_top + count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, y, New StringFormat)
                End If

                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count += 1

                ' A FromPage of 0 means no range was chosen, so the handler ends after one page
                ' and HasMorePages decides whether it is called again.
                If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                    ' Once the page count passes ToPage, printing stops even if records remain.
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        e.HasMorePages = False
                        Exit Sub
                    End If

                    ' The loop ends only after the page at FromPage has been laid out. Until then
                    ' the next page is laid out within this same call.
                    If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                ' The layout is reset for the next page laid out in the same call, while the
                ' record cursor is kept.
                ln_limit = 0.0
                y = 0.0
                count = 0
                x = 10
                y_top = 50

            Loop Until finished_detail = True

        Catch ex As Exception
            ' Any failure shows the exception text. HasMorePages keeps whatever value it last had.
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        End Try

    End Sub


End Class
