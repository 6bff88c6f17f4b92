' Prints a listing of the user-defined calculations held in Form2's table. The listing has a
' column heading, one row for each non-empty table slot, a closing rule, and a footer with the
' selected list entry's index text and a page number. Each pass of the loop lays out one page on
' the page event's Graphics, reading row fields from Form3 after asking it to load the slot at
' Form2.udc. Form2.udc, print_page_count and what_page_am_i_on persist across calls, so each new
' page event resumes at the next slot and page number. Every draw first calls what_page_to_print
' and then checks do_i_print_this_page.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------
    'code to allow printing on dot matrix printers

    Public Sub Print_Calculations(ByRef sender As Object, ByRef e As Object)
        ' sender and e are typed Object, so HasMorePages, MarginBounds and Graphics on e are
        ' resolved at run time; any failure there lands in the handler below.
        Try
            '-------------------------------------------------------------
            '#*******************************************************************************************************
            'code to allow printing on dot matrix printers
            Dim print_pen As Pen
            Dim print_math_op_code As String
            Dim print_card_and_item As String
            Dim print_card_and_item2 As String
            ' Kept as a Single because the page height divided by the font height is usually
            ' fractional; the closing rule rounds it up.
            Dim linesPerPage As Single = 0
            Dim top_margin As Single
            Dim yPos As Single = 0
            Dim count As Integer
            Dim leftMargin As Single
            '-----------------------------------------------------------------
            '--main loop to complete a page of print
            '  it checks to see if there is another page
            'to print; it is initialized to say, if there is not!
            '-----------------------------------------------------------------
            count = 0
            ' These margins are in the Graphics page units and are set by hand; of e.MarginBounds
            ' only the height is used.
            leftMargin = 10
            top_margin = 50
            '-----------------------------------------------------------------
            print_pen = Drawing.Pens.Black
            ' Calculate Lines Per Page based on letter
            'size of paper...
            Do
                ' Cleared for each pass, but both branches after the row loop set it to True
                ' again, and only the range check or the error handler turns it off.
                e.HasMorePages = False
                '-----------------------------------------------------------------
                linesPerPage = (e.MarginBounds.Height / _
                                   printFont.GetHeight(e.Graphics))
                '----------------------------------------------------------------
                Print_Top_Header_Detail(e, yPos, count, leftMargin, top_margin, print_pen)
                '-----------------------------------------------------------------
                line = Space(1) & "Line" & Space(2) & "Calc #" & Space(2) & "Description" & Space(2) & _
                    "Format" & Space(9) & "Card/Item" & Space(2) & "Name" & Space(18) & "Op" & _
                    Space(1) & "Card/Item" & Space(2) & "Name" & Space(17) & "Rounding"
                '-----------------------------------------------------------------
                yPos = top_margin + (count * printFont.GetHeight(e.Graphics))
                ' yPos is recomputed from count, so the heading follows whatever row count holds
                ' after the header detail call.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                          leftMargin, yPos, New StringFormat)
                End If
                '-----------------------------------------------------------------
                count += 1
                '-----------------------------------------------------------------
                '-----------------------------------------------------------------
                '-----------------------------------------------------------------
                'making the line after the heading
                '-----------------------------------------------------------------
                yPos = top_margin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    ' The rule is a fixed 775 units wide, measured from the left margin.
                    e.Graphics.DrawLine(print_pen, leftMargin, yPos, _
                                        leftMargin + 775, yPos)
                End If
                '----------------------------------------------------------------
                count += 1
                '----------------------------------------------------------------
                finished_calculations = False
                ' Rows stop three lines short of the page so the closing rule and footer still
                ' fit; with linesPerPage 60, rows are drawn while count runs up to 56.
                While count < linesPerPage - 3
                    ' Slots that compare equal to Nothing print no row, but udc still advances
                    ' past them below.
                    If Form2.univers_calc_data(Form2.udc) <> Nothing Then
                        ' Loads the ud_calc_* fields for the current slot into Form3; it must run
                        ' before any of them are read.
                        Form3.Update_UD_Calc_Items_From_Table()
                        '*************************************************************************
                        If Form3.ud_calc_card_type1 = Asc("C") Then ' constant
                            ' LSet pads or cuts the text to 31 characters so the operator column
                            ' lines up.
                            print_card_and_item = LSet("Constant=" & _
                                                    Form3.ud_calc_constant1.ToString, 31)
                        ElseIf Form3.ud_calc_card_type1 = Asc("T") Then ' temporary
                            ' Find_Calc_Nr reports through found_calc_nr, where 0 means no slot
                            ' holds that calculation number and is shown as "???".
                            Form3.Find_Calc_Nr(Form3.ud_calc_item_nr1)
                            If Form3.found_calc_nr = 0 Then
                                ' Otherwise the text shows characters 2 to 11 of the matching
                                ' slot's raw data.
                                print_card_and_item = LSet("Temp=" & Form3.ud_calc_item_nr1.ToString & " ???", 31)
                            Else
                                '----------------------------------------------------------------
                                print_card_and_item = LSet("Temp=" & Form3.ud_calc_item_nr1.ToString & " " & _
                                            Mid(Form2.univers_calc_data(Form3.found_calc_nr), 2, 10), 31)
                                '----------------------------------------------------------------
                            End If
                        Else ' others
                            ' Any other card type is a numeric code used zero-based into
                            ' nc_card_name and nf_name; for example, type 3 item 7 gives "3=" &
                            ' nc_card_name(2) & ",007=" & nf_name(2, 6). This text is not padded,
                            ' so its width varies.
                            print_card_and_item = Form3.ud_calc_card_type1 & "=" & _
                                nc_card_name(Form3.ud_calc_card_type1 - 1) & "," & _
                                Format(Form3.ud_calc_item_nr1, "000") & "=" & _
                                nf_name(Form3.ud_calc_card_type1 - 1, Form3.ud_calc_item_nr1 - 1)
                        End If
                        '*************************************************************************
                        If Form3.ud_calc_card_type2 = Asc("C") Then ' constant
                            ' The second operand is built by the same rules as the first.
                            print_card_and_item2 = LSet("Constant=" & _
                                                    Form3.ud_calc_constant2.ToString, 31)
                        ElseIf Form3.ud_calc_card_type2 = Asc("T") Then ' temporary
                            Form3.Find_Calc_Nr(Form3.ud_calc_item_nr2)
                            If Form3.found_calc_nr = 0 Then
                                print_card_and_item2 = LSet("Temp=" & Form3.ud_calc_item_nr2.ToString & " ???", 31)
                            Else
                                print_card_and_item2 = LSet("Temp=" & Form3.ud_calc_item_nr2.ToString & " " & _
                                    Mid(Form2.univers_calc_data(Form3.found_calc_nr), 2, 10), 31)
                            End If
                        Else ' others
                            print_card_and_item2 = Form3.ud_calc_card_type2 & "=" & _
                                nc_card_name(Form3.ud_calc_card_type2 - 1) & "," & _
                                Format(Form3.ud_calc_item_nr2, "000") & "=" & _
                                nf_name(Form3.ud_calc_card_type2 - 1, Form3.ud_calc_item_nr2 - 1)
                        End If
                        '******************************************************
                        Select Case Form3.ud_calc_op_code
                            ' Op codes 1 to 5 map to the four arithmetic signs and "Sum"; any
                            ' other value prints "Unk".
                            Case 1
                                print_math_op_code = " + "
                            Case 2
                                print_math_op_code = " - "
                            Case 3
                                print_math_op_code = " * "
                            Case 4
                                print_math_op_code = " / "
                            Case 5
                                print_math_op_code = "Sum"
                            Case Else
                                print_math_op_code = "Unk"
                        End Select
                        '*******************************************************************************
                        line = "  " & _
                            Format(Form2.udc, "000") & _
                            "    " & Format(Form3.ud_calc_nr, "000") & _
                            "   " & Form3.ud_calc_desc & "   " & Form3.ud_calc_format & _
                            " " & print_card_and_item & _
                            " " & print_math_op_code & " " & _
                            print_card_and_item2 & " Rounding Factor=" & Form3.ud_calc_round
                        '------------------------------------------------------------
                        yPos = top_margin + (count * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                                  leftMargin, yPos, New StringFormat)
                        End If
                        '-----------------------------------------------------------------
                        count += 1
                        '-----------------------------------------------------------------
                    End If
                    ' Reaching the last slot index ends the listing. line is set to Nothing as the
                    ' end marker tested after the loop, and udc stays at the maximum.
                    If Form2.udc = Form2.univers_calc_data_max_tables Then
                        line = Nothing
                        finished_calculations = True
                        Exit While
                    End If
                    ' udc is advanced here and never reset in this routine, so the next page event
                    ' continues at the slot after the last one examined.
                    Form2.udc += 1
                End While
                '-----------------------------------------------------------------
                '-----------------------------------------------------------------
                'giving the next line so that the print statement doesn't leave
                'a page at the bottom
                '-----------------------------------------------------------------
                If line IsNot Nothing Then
                    ' Both branches request another page; when the listing is finished,
                    ' which_to_print is also set to "o".
                    e.HasMorePages = True
                Else
                    e.HasMorePages = True
                    which_to_print = "o"
                End If
                '-----------------------------------------------------------------
                'making the last line
                '-----------------------------------------------------------------
                count = CInt(Math.Ceiling(linesPerPage)) - 3
                yPos = top_margin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(print_pen, leftMargin, yPos, _
                                        leftMargin + 775, yPos)
                End If

                ' The footer goes one line below the closing rule.
                count += 1
                '-----------------------------------------------------------------
                'making the last line
                '-----------------------------------------------------------------
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                '-----------------------------------------------------------------
                line = Space(2) & Format(ul, "000") & " " & _
                    LSet((rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))), 39) & _
                    Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                '----------------------------------------------------------------
                yPos = top_margin + (count * printFont.GetHeight(e.Graphics))
                ' The footer uses ul, characters 2 to 4 of the selected ListBox1 entry, both as
                ' the printed number and as the key into univers_index_line; with nothing
                ' selected, the ToString call fails and the handler ends the job.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                          leftMargin, yPos, New StringFormat)
                    '--------------------------------------------------------------------
                End If
                ' Both counters advance once for every page laid out, whether or not it was drawn.
                what_page_am_i_on += 1
                print_page_count += 1
                ' A FromPage of 0 means no page range was chosen; leaving the loop then lays out
                ' exactly one page per page event.
                If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                    ' Once print_page_count passes ToPage, no further page is requested and the
                    ' job ends.
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        e.HasMorePages = False
                        Exit Do
                    End If
                    ' After what_page_am_i_on passes FromPage, returning hands this page to the
                    ' printing system. Until then, the loop lays out the next page in this same
                    ' call.
                    If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                        Exit Sub
                    End If
                Else
                    Exit Do
                End If
                '----------------------------------------------------------------
                linesPerPage = 0
                yPos = 0
                count = 0
                leftMargin = 10
                top_margin = 50
            Loop Until finished_calculations = True
        Catch ex As Exception
            ' Any failure while laying out a page, such as a bad index or no selection, ends this
            ' call with a message box and ends the print job.
            e.HasMorePages = False
            MsgBox("Print_Calculations rtn failed: " & ex.ToString)
        End Try
    End Sub
    '#*******************************************************************************************************
End Class
