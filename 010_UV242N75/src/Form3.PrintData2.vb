' Draws one page of a comparable-sales grid for a print job: a subject column and up to five
' comparables, one row per configured factor, then totals, estimates, statistics, an optional list
' of further comparables, and a footer with the page number. printdata2 receives the page's print
' event arguments late-bound as Object, resets the row counter, and places every row at topMargin
' plus count line heights. Each row first calls what_page_to_print and draws only if
' do_i_print_this_page is set, but count always advances, so row positions stay the same whether
' or not the page is drawn. Adjustments are summed per comparable into TOT_ADJ while factor rows
' are built, and then give the adjusted sale prices, which are computed before compwgt, compmkt,
' AvgAdjSlsStats and RatioEstStats run. Page counters and the print dialog's page range decide at
' the end whether more pages follow.
Imports UniversRtns
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because e is declared as Object, every use of e.Graphics, e.MarginBounds and e.HasMorePages
    ''' is resolved late-bound at run time.
    ''' </summary>
    Public Sub printdata2(ByVal sender As Object, ByVal e As Object)
        Dim x, y, Num_comps As Integer
        ' One StringFormat is shared by every DrawString call in the page and is disposed in the
        ' Finally block, so it is released even when drawing throws.
        Dim rowFormat As New StringFormat()
        Try

100:            If Not Init Then Init = True
            ' The position state is reset at the start of each call, so each page lays out its
            ' rows from the top margin.
            linesPerPage = 0
            yPos = 0
            count = 0
            leftMargin = 10
            topMargin = 50

            ' HasMorePages starts as True and is only cleared further down, when the requested
            ' ToPage is already behind print_page_count.
            e.HasMorePages = True
            ' The Double quotient is rounded into the integer linesPerPage; for example, 1000
            ' units of margin height with a 15-unit font line gives 66.67, which rounds to 67.
            linesPerPage = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

            ' The page header is drawn first, with the position values that were just reset.
            Print_Top_Header_Detail(e, yPos, count, leftMargin, topMargin, blackPen)

            ' The PrtErr and dummy checks run only until OutputFile is set; either one sets
            ' Exitrun and leaves before anything of the grid is drawn.
            If Not OutputFile Then
                If PrtErr Then Exitrun = True : Exit Sub
                If dummy Then Exitrun = True : Exit Sub
                If dummy Then Exitrun = True : Exit Sub
                OutputFile = True
            End If

            'Print First Line of Comps
            line = LSet("Factor", 24) & LSet("Subject Parcel", 24)
            ' A comparable column is shown only when its distance is within MaxDist and its slot
            ' number is within NO_COMP; every later column loop uses the same test, so the columns
            ' stay aligned.
            For x = 1 To 5
                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                    line = line & LSet("Comp. " & x & "", 18)
                End If
            Next x
            ' Each row's vertical position is topMargin plus count line heights; for example, with
            ' a 15-unit font line and count 3, yPos is 50 + 45 = 95.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

            'Print Second Line of Comps
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                ' The rule under the column headings runs 775 units to the right of the left
                ' margin.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

            ' TOT_ADJ is cleared before the factor rows, so the totals only hold adjustments
            ' summed on this page.
            For x = 1 To 5
                TOT_ADJ(x) = 0
            Next x

            'print parcel id's
            line = LSet("Parcel ID:", 24)
            ' Slot 0 is the subject parcel and is always printed; the comparable slots follow with
            ' the same distance test, and parcel ids are cut to 17 characters so they fit the
            ' 18-wide columns.
            For y = 0 To NO_COMP
                If y = 0 Or S_DIST(y) <= MaxDist Then
                    line = line & LSet(Form1.rtn.WipeOut(Mid(PCL_ID(y), 1, 17)), 18)
                End If
            Next y
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

            'Main print
            For y = 1 To 48
                ' A row is a factor row only when its card value is from 1 to 249 and the subject
                ' has a factor value; card 254 instead prints a remark line, and any other row is
                ' skipped and draws nothing.
                If Val(C_CARD(y)) > 0 And Val(C_CARD(y)) < 250 And Len(S_FAC(y)) > 0 Then

                    'weight factors for printing
                    line = LSet(C_FNAM(y), 24)

                    ' C_TYPE selects how the subject and comparable values are rendered; in every
                    ' case AdjustCalc still runs for all five slots, whether or not the slot is
                    ' shown.
                    Select Case C_TYPE(y)
                        Case 0 'weighted factor (screen)
                            If Val(C_CARD(y)) = 1 Then
                            End If
                            ' Type 0 rows add no value columns, so the printed line holds only the
                            ' factor name, but their adjustments are still summed into TOT_ADJ.
                            For x = 1 To 5
                                ' All five slots accumulate adjustments whether or not they are
                                ' shown, so ADJ_SALE later has a value for each slot.
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    If Val(C_CARD(y)) = 1 Then
                                    End If
                                End If
                            Next x
                        Case 1 'explicit factor (screen)
                            ' Explicit factors are printed as text after WipeOut; the subject
                            ' value goes in first, so each comparable column follows it in order.
                            line = line & LSet(Form1.rtn.WipeOut(S_FAC(y)), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(Form1.rtn.WipeOut(C_FAC(x, y)), 18)
                                End If
                            Next x

                        Case 2 'extended value (screen)
                            ' Numeric types pass through Val before Format with the row's mask
                            ' C_MSK(y); text that does not start with a number becomes 0 and
                            ' prints as a formatted zero.
                            line = line & LSet(Format(Val(S_FAC(y)), C_MSK(y)), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(Format(Val(C_FAC(x, y)), C_MSK(y)), 18)
                                End If
                            Next x
                        Case 3 'explicit factor (lit column)
                            line = line & LSet(Format(Val(S_FAC(y)), C_MSK(y)), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(Format(Val(C_FAC(x, y)), C_MSK(y)), 18)
                                End If
                            Next x

                        Case 4 'literal entry (screen)
                            line = line & LSet(Format(Val(S_FAC(y)), C_MSK(y)), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(Format(Val(C_FAC(x, y)), C_MSK(y)), 18)
                                End If
                            Next x

                        Case 5 'rating (screen)
                            ' Ratings, labels, remarks and numbers are printed as stored, without
                            ' a mask.
                            line = line & LSet(S_FAC(y), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(C_FAC(x, y), 18)
                                End If
                            Next x

                        Case 6, 8 'label, remark (no value)
                            line = line & LSet(S_FAC(y), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(C_FAC(x, y), 18)
                                End If
                            Next x

                        Case 7 'number
                            line = line & LSet(S_FAC(y), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(C_FAC(x, y), 18)
                                End If
                            Next x

                        Case 9 'date
                            ' Dates apply the mask directly to the stored string rather than to a
                            ' Val result.
                            line = line & LSet(Format(S_FAC(y), C_MSK(y)), 18)
                            For x = 1 To 5
                                ADJUSTMENT = AdjustCalc(x, y)
                                TOT_ADJ(x) = TOT_ADJ(x) + ADJUSTMENT
                                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                                    line = line & LSet(Format(C_FAC(x, y), C_MSK(y)), 18)
                                End If
                            Next x

                    End Select

                    ' The finished factor row is placed and counted like every other row, even on
                    ' pages that are not drawn.
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                    End If
                    count += 1

                Else

                    ' Each card-254 row prints the next remark from Form2.univers_data and
                    ' advances starting_remark, which is not reset in this method, so the next
                    ' remark is picked up from where the previous one left off.
                    If Val(C_CARD(y)) = 254 Then
                        line = " " & Trim(Form1.rtn.WipeOut(Form2.univers_data(starting_remark)))
                        starting_remark += 1
                        yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                        End If
                        count += 1
                    End If
                End If

            Next y

            ' This rule line closes the factor block before the summary rows.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

            Offset = 25
            ' The Total Adjustments row, the ratio row and the average statistics rows are printed
            ' only when PARM(18) ends in "2)".
            If Strings.Right(PARM(18), 2) = "2)" Then

                line = LSet(" Total Adjustments: ", 36)
                For x = 1 To 5
                    If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                        ' Summary columns are right-aligned in 18-character fields after a
                        ' 36-character label, unlike the left-aligned factor columns.
                        line = line & RSet(Format(TOT_ADJ(x), "##,###,##0"), 18)
                    End If
                Next x
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1

            End If

            ' The distance row uses the same visibility test, so its values sit under the matching
            ' comparable headings.
            line = LSet(" Distance:", 36)
            For x = 1 To 5
                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                    line = line & RSet(Format(S_DIST(x), "##,###,##0"), 18)
                End If
            Next x
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

            'print sales prices
            line = LSet(" Sale Price:", 36)

            ' PARMV(x, 1) is printed as the comparable's sale price, and the same value is the
            ' base for the adjusted price below.
            For x = 1 To 5
                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                    line = line & RSet(Format(PARMV(x, 1), "##,###,##0"), 18)
                End If
            Next x
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

            'adjust the sale proce

            line = LSet(" Adjusted Sale Price:", 36)
            For x = 1 To 5
                ' The adjusted price is the sale price plus the MRA difference (subject minus
                ' comparable) plus total adjustments; for example, 100,000 + (120,000 - 110,000) +
                ' 5,000 = 115,000, and any negative result is floored at 0.
                ADJ_SALE(x) = PARMV(x, 1) + (PARMV(0, 2) - PARMV(x, 2)) + TOT_ADJ(x)
                If ADJ_SALE(x) < 0 Then ADJ_SALE(x) = 0
                If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                    ' The value is passed through RND100 before formatting; only the slots that
                    ' are shown print, but ADJ_SALE is filled for all five.
                    line = line & RSet(Format(RND100(ADJ_SALE(x), 1), "##,###,##0"), 18)
                End If
            Next x

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

101:            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                ' compwgt runs under the same PARM(6) and PARM(13) condition that later gates the
                ' Weighted Estimate row.
                compwgt()
            End If

102:            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                ' compmkt runs under the same PARM(5) and PARM(12) condition that later gates the
                ' Market Estimate row.
                compmkt()
            End If

103:            AvgAdjSlsStats()

104:            RatioEstStats()

105:            If Strings.Right(PARM(18), 2) = "2)" Then
                'print ratio X 2+
                line = LSet(" Ratio with " & Strings.Left(PARM(24), 3) & " Estimate:", 42)
                For x = 1 To 5
                    If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                        ' Ratios print with five decimals so small differences from 1 stay
                        ' visible.
                        line = line & RSet(Format(RatioEst(x), "0.00000"), 18)
                    End If
                Next x
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1
            End If

106:            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then

                'MRA stuff
                line = LSet(" MRA Estimate:", 18)
                ' The MRA row has a subject column (PARMV(0, 2)) before the comparable columns,
                ' after an 18-wide label.
                line = line & RSet(Format(RND100(PARMV(0, 2), 2), "##,###,##0"), 18)
                For x = 1 To 5
                    If S_DIST(x) <= MaxDist And x <= NO_COMP Then
                        line = line & RSet(Format(RND100(PARMV(x, 2), 2), "##,###,##0"), 18)
                    End If
                Next x
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1
            End If

            'weighted estimate
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                ' The weighted estimate is a single value, so this row has no per-comparable
                ' columns.
                line = LSet(" Weighted Estimate:", 18)
                line = line & RSet(Format(RND100(WGT_ESTIM, 2), "##,###,##0"), 18)

                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1
            End If

            'market estimate
            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                line = LSet(" Market Estimate:", 18)
                line = line & RSet(Format(RND100(MKT_ESTIM, 2), "##,###,##0"), 18)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1
            End If

107:            line = " F.C.C.:                               " & FCC
            ' The F.C.C. line is always printed, whichever options are set.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If
            count += 1

            'Print the average adjusted sales price
            'Print std.dev. and c.o.v.
            If Strings.Right(PARM(18), 2) = "2)" Then

                ' The average line is built as three fixed-width segments: a label with a 10-wide
                ' value padded to 50, then the standard deviation padded to 30, then the C.O.V. in
                ' 6 characters.
                line = LSet(" Average Adjusted Sale Price: " & RSet(Format(AvgAdjSale, "##,###,##0"), 10), 50)

                line = line & "Std. Deviation:"
                ' Above 9999 the mask drops to two decimals so the value still fits the 10-wide
                ' field; for example, 12345.678 prints as 12345.68, while 12.3456789 prints as
                ' 12.34568.
                If AvgStdDev > 9999 Then
                    line = line & LSet(RSet(Format(AvgStdDev, "######0.00"), 10), 30)
                Else
                    line = line & LSet(RSet(Format(AvgStdDev, "###0.00000"), 10), 30)
                End If

                line = line & "C.O.V.: " & RSet(Format(COV, "##0.00"), 6)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1

                'Print the average Ratio of the estimate to the average adjusted Sale price
                'Print the std.dev. of the ratio
108:                line = LSet(" Average " & Strings.Left(PARM(24), 3) & " ratio to A.S.P.:        " & Format(AvgRatioEst, "##0.00000"), 50)
                ' The ratio statistics line uses the same two-format switch, padded to 15 instead
                ' of 30 because a third value follows.
                line = line & "Std. Deviation:"
                If RatioStdDev > 9999 Then
                    line = line & LSet(RSet(Format(RatioStdDev, "######0.00"), 10), 15)
                Else
                    line = line & LSet(RSet(Format(RatioStdDev, "###0.00000"), 10), 15)
                End If
                line = line & "Std. Deviation about 1:"
                ' Both branches place and draw the line in the same way; only the format mask for
                ' the standard deviation about 1 differs.
                If StdDevAbout1 > 9999 Then
                    line = line & RSet(Format(StdDevAbout1, "######0.00"), 10)
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                    End If
                    count += 1
                Else
                    line = line & RSet(Format(StdDevAbout1, "###0.00000"), 10)
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                    End If
                    count += 1

                End If
            End If

            'Move on to printing the other comps (6 - 10)
109:            If PARM(21) = "Yes" Then
                ' An empty string is drawn so one blank row separates the main grid from the Other
                ' Comparables block.
                line = ""
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1

                line = "Other Comparables"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1

                'print parcel id 
                line = LSet(" Parcel ID:", 18)
                Num_comps = 1
                For x = 1 To 10
                    ' This block lists slots 1 to 10 that were left out of the main grid, either
                    ' beyond MaxDist or beyond NO_COMP, and only when their distance is below
                    ' 9950000000.0.
                    If (S_DIST(x) > MaxDist Or x > NO_COMP) And S_DIST(x) < 9950000000.0 Then
                        line = line & LSet(Form1.rtn.WipeOut(Mid(PCL_ID(x), 1, 17)), 18)
                        Num_comps += 1
                    End If
                Next x
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If

                count += 1

                'print distance
                line = LSet(" Distance:", 18)
                Num_comps = 1
                For x = 1 To 10
                    ' The distance loop uses the same test as the parcel id loop, so each distance
                    ' sits under its parcel id.
                    If (S_DIST(x) > MaxDist Or x > NO_COMP) And S_DIST(x) < 9950000000.0 Then
                        line = line & RSet(Format(S_DIST(x), "##,###,##0"), 18)
                        Num_comps += 1
                    End If
                Next x
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
                End If
                count += 1
            End If

            ' count is forced to 63 so the footer rule and page line always sit at the same
            ' height; with a 14-unit font line, yPos is 50 + 63 * 14 = 932.
            count = 63
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

            'LINE ONE OF HEADER 
            HEAD1 = RTrim(StrConv(Form1.rtn.WipeOut(Mid$(Form1.univers_index_line(Form1.ul), 1, 39)), VbStrConv.ProperCase, 0))
            ' The table number is padded to three digits; for example, 7 becomes "007".
            Tbl = Format(Form1.ul, "000")
            ' The footer shows the padded table number, the first 39 characters of the index line
            ' in proper case, and print_page_count before it is incremented.
            line = "  " & Tbl & "  -  " & HEAD1 & Space(70) & "Page " & Format(print_page_count, "##")
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, rowFormat)
            End If

            ' Both page counters advance after the footer, so the range checks below compare
            ' against the next page.
            what_page_am_i_on += 1
            print_page_count += 1

            ' A FromPage of 0 skips the range logic, and HasMorePages stays True as set at the top
            ' of the method.
            If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                ' Once print_page_count has passed ToPage, HasMorePages is cleared and the job
                ' ends after this page.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                ElseIf what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub
                Else
                    ' Otherwise the position state is reset, the same values that the start of the
                    ' next call sets again.
                    linesPerPage = 0
                    yPos = 0
                    count = 0
                End If
            End If

        Catch ex As Exception
            ' Any exception is shown in a message box with its full text rather than passed on to
            ' the print framework.
            MsgBox("printdata2 rtn failed: " & ex.ToString)
        Finally
            rowFormat.Dispose()
        End Try

    End Sub
End Class
