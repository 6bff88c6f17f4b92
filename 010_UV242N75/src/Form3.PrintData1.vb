Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e is typed As Object, so HasMorePages, MarginBounds and Graphics are resolved by late
    ''' binding at run time. The caller must pass an object that has those members, such as
    ''' print-page event arguments.
    ''' </summary>
    Public Sub printdata1(ByVal sender As Object, ByVal e As Object)
        ' jh indexes comparables (1 to 5, or 1 to 10 for the excluded list) and ij indexes
        ' attribute rows (0 is the subject parcel in the Parcel ID row).
        Dim jh, ij, i As Integer
        ' One StringFormat is shared by every DrawString call on the page and is released in the
        ' Finally block.
        Dim rowFormat As New StringFormat()

        Try
100:
            If Not Init Then Init = True
            ' Per-page layout state is reset on every call, so each page starts its rows at
            ' topMargin with count at zero.
            linesPerPage = 0
            yPos = 0
            count = 0
            leftMargin = 10
            topMargin = 50

            ' Calculate the number of lines per page.
            e.HasMorePages = True
            ' The margin height is divided by the line height, and the assignment rounds the
            ' result to a whole number of lines. For example, a height of 900 with a 15-unit font
            ' line gives 60.
            linesPerPage = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

            ' Print each line of the file.
            Call Print_Top_Header_Detail(e, yPos, count, leftMargin, topMargin, blackPen)
            ' This block runs only until OutputFile is set. On the first page, a pending print
            ' error or the dummy flag sets Exitrun and leaves before any rows are drawn.
            If Not OutputFile Then
                If PrtErr Then
                    Exitrun = True
                    Exit Sub
                End If
                If dummy Then
                    Exitrun = True
                    Exit Sub
                End If
                If dummy Then
                    Exitrun = True
                    Exit Sub
                End If
                ' Marks the checks as done so later pages skip straight to the rows.
                OutputFile = True
            End If

            ' The heading row has a 22-character label column, then one right-aligned 30-character
            ' column for each displayed comparable.
            line = Space(22) + "Subject Parcel"
            For jh = 1 To 5
                ' A comparable gets a column only when its distance is within MaxDist and its
                ' index is no more than NO_COMP. The same test is repeated for every row so that
                ' the columns line up. For example, with NO_COMP = 3 and all three distances in
                ' range, three Comp columns appear.
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet("Comp." & jh, 30)
                End If
            Next
            ' When PARM(19) is "Yes", headings are added for the selection-weight and adjustment
            ' figures appended to each attribute row from SELWGT and ADJUS.
            If PARM(19) = "Yes" Then
                line = line + RSet("Selection     Adjustment", 29)
            End If
            ' For example, with count 4 and a font height of 15, yPos = 50 + 4 * 15 = 110.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' Sets do_i_print_this_page for the current page. The row is still built, and count
            ' still advances, when the page is skipped.
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1
            line = LSet("Factor", 22) + "Value"
            For jh = 1 To 5
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet("Value", 30)
                    ' The Adjust. heading appears after each comparable's Value only when PARM(20)
                    ' enables the adjustment columns that the attribute rows add under the same
                    ' flag.
                    If PARM(20) = "Yes" Then line = line + "             Adjust."
                End If
            Next
            If PARM(19) = "Yes" Then
                line = line + RSet("Weight          Rate  ", 31)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            ' Subject parcel line
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                ' A horizontal rule 1375 units wide separates the headings from the parcel rows.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 1375, yPos)
            End If
            count = count + 1
            ' Totals are cleared before the attribute loop so that each page sums only its own
            ' adjustments.
            For jh = 1 To 5
                TOT_ADJ(jh) = 0
            Next
            line = LSet("Parcel ID:", 22)
            ' Index 0 is the subject parcel and is always listed. Comparables are filtered by
            ' distance, and the loop bound NO_COMP takes the place of the jh <= NO_COMP test used
            ' elsewhere.
            For ij = 0 To NO_COMP
                If ij = 0 Or S_DIST(ij) <= MaxDist Then
                    line = line + LSet(Form1.rtn.WipeOut(PCL_ID(ij)), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1
            ' Print Attribute data
            ' 1st column attributes
            For ij = 1 To 48
                ' Only attributes whose C_CARD value is strictly between 0 and 250 and whose
                ' subject factor text is non-empty become data rows. A C_CARD of 254 prints a
                ' remark line instead, and any other value prints nothing.
                If Val(C_CARD(ij)) > 0 And Val(C_CARD(ij)) < 250 And Len(S_FAC(ij)) > 0 Then
                    line = LSet(C_FNAM(ij), 22)
                    ' C_TYPE picks how the values are formatted. Type 1 passes text through
                    ' WipeOut. Types 2 to 4 convert with Val and apply the mask C_MSK. Types 5 to
                    ' 8 print the raw text. Type 9 applies the mask to the text directly. Type 0
                    ' adds no values to the line.
                    Select Case C_TYPE(ij)
                        Case Is = 0
                            If Val(C_CARD(ij)) = 1 Then
                            End If
                            For jh = 1 To 5
                                ' AdjustCalc runs for all five comparables, whether shown or not,
                                ' so TOT_ADJ also holds sums for hidden columns, although only
                                ' shown columns are printed later.
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    If Val(C_CARD(ij)) = 1 Then
                                    End If
                                    If PARM(20) = "Yes" Then
                                    End If
                                End If
                            Next jh
                        Case Is = 1
                            line = line + LSet(Form1.rtn.WipeOut(S_FAC(ij)), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    If PARM(20) = "Yes" Then
                                        ' With PARM(20) on, each comparable's value is followed by
                                        ' its adjustment rounded to a whole number, for example
                                        ' 1234.6 prints as 1235.
                                        line = line + LSet(Form1.rtn.WipeOut(C_FAC(jh, ij)), 30)
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    Else
                                        line = line + LSet(Form1.rtn.WipeOut(C_FAC(jh, ij)), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 2
                            ' Val returns 0 for blank or non-numeric text, so such a factor prints
                            ' as the mask applied to zero.
                            line = line + LSet(Format(Val(S_FAC(ij)), C_MSK(ij)), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(Format(Val(C_FAC(jh, ij)), C_MSK(ij)), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 3
                            line = line + LSet(Format(Val(S_FAC(ij)), C_MSK(ij)), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(Format(Val(C_FAC(jh, ij)), C_MSK(ij)), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 4
                            line = line + LSet(Format(Val(S_FAC(ij)), C_MSK(ij)), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(Format(Val(C_FAC(jh, ij)), C_MSK(ij)), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 5
                            line = line + LSet(S_FAC(ij), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(C_FAC(jh, ij), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 6, 8
                            line = line + LSet(S_FAC(ij), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(C_FAC(jh, ij), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 7
                            line = line + LSet(S_FAC(ij), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(C_FAC(jh, ij), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                        Case Is = 9
                            ' Here Format receives the factor string itself, not a Val conversion.
                            line = line + LSet(Format(S_FAC(ij), C_MSK(ij)), 30)
                            For jh = 1 To 5
                                ADJUSTMENT = AdjustCalc(jh, ij)
                                TOT_ADJ(jh) = TOT_ADJ(jh) + ADJUSTMENT
                                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                                    line = line + LSet(Format(C_FAC(jh, ij), C_MSK(ij)), 30)
                                    If PARM(20) = "Yes" Then
                                        line = line + RSet(Format(ADJUSTMENT, "#######0"), 30)
                                    End If
                                End If
                            Next jh
                    End Select
                    ' The weight and rate figures are added in 11-character fields only when they
                    ' are non-zero and PARM(19) is "Yes". For example, 0.5 prints as 0.500.
                    If Val(SELWGT(ij)) <> 0 And PARM(19) = "Yes" Then
                        line = line + RSet(Format(Val(SELWGT(ij)), "######0.000"), 11)
                    End If
                    If Val(ADJUS(ij)) <> 0 And PARM(19) = "Yes" Then
                        line = line + RSet(Format(Val(ADJUS(ij)), "######0.000"), 11)
                    End If
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    Call what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, _
                            leftMargin, yPos, rowFormat)
                    End If
                    count = count + 1
                ElseIf Val(C_CARD(ij)) = CInt(254) Then
                    ' Remark rows take the next text from Form2.univers_data, starting at
                    ' starting_remark. Because rows are built even on pages that are not drawn,
                    ' the index stays in step across pages.
                    line = " " & Trim(Form1.rtn.WipeOut(Form2.univers_data(starting_remark)))
                    starting_remark = starting_remark + 1            ' next remark
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    Call what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, _
                            leftMargin, yPos, rowFormat)
                    End If
                    count = count + 1
                End If
            Next ij
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 1375, yPos)
            End If
            count = count + 1
            If PARM(20) = "Yes" Then
                Offset = 38
            Else
                Offset = 27
            End If
            ' Summary rows use a 40-character label, wider than the 22-character label of the
            ' attribute rows, followed by right-aligned 30-character columns.
            line = LSet(" Total Adjustments: ", 40)
            For jh = 1 To 5
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet(Format(TOT_ADJ(jh), "##,###,##0"), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            line = LSet(" Distance:", 40)
            For jh = 1 To 5
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet(Format(S_DIST(jh), "##,###,##0"), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            line = LSet(" Sale Price:", 40)
            For jh = 1 To 5
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet(Format(PARMV(jh, 1), "##,###,##0"), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            ' Adjusted sale price line
            line = LSet(" Adjusted Sale Price:", 40)
            For jh = 1 To 5
                ' Adjusted sale = sale price + (subject MRA estimate − comparable MRA estimate) +
                ' total adjustments, with negative results floored at 0. For example, 100000 +
                ' (90000 − 95000) + 2000 = 97000. All five slots are filled, even those not shown.
                ADJ_SALE(jh) = PARMV(jh, 1) + (PARMV(0, 2) - PARMV(jh, 2)) + TOT_ADJ(jh)
                If ADJ_SALE(jh) < 0 Then
                    ADJ_SALE(jh) = 0
                End If
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet(Format((RND100(ADJ_SALE(jh), 1)), "##,###,##0"), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            ' Calculate ratio and weighted estimate 10/23/95
101:
            ' The weighted estimate is computed only when both PARM(6) and PARM(13) are positive.
            ' The same condition later gates printing WGT_ESTIM.
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then Call compwgt()
102:
            ' Likewise, compmkt runs only when both PARM(5) and PARM(12) are positive, matching
            ' the test before the Market Estimate row.
            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                Call compmkt()
            End If
            ' Compute Average Adjusted Sale; Average Ratio to sale and averages and std dev
103:
            ' The ratio and average rows below read RatioEst, AvgAdjSale, AvgStdDev, COV,
            ' AvgRatioEst, RatioStdDev and StdDevAbout1 only after these two calls.
            Call AvgAdjSlsStats()
104:
            Call RatioEstStats()

105:
            ' Ratio or estimate ratio
            line = LSet(" Ratio with " + LSet(PARM(24), 3) + " Estimate:", 46)
            For jh = 1 To 5
                If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                    line = line + RSet(Format(RatioEst(jh), "0.00000"), 30)
                End If
            Next
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

106:
            ' M.R.A. Estimate
            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then
                ' The 28-character label plus the subject's 12-character field adds up to 40, so
                ' the comparable columns line up with the other summary rows.
                line = LSet(" MRA Estimate:", 28)              ' subject parcel has MRA Est
                line = line + RSet(Format(RND100(PARMV(0, 2), 2), "##,###,##0"), 12)
                For jh = 1 To 5
                    If S_DIST(jh) <= MaxDist And jh <= NO_COMP Then
                        line = line + RSet(Format(RND100(PARMV(jh, 2), 2), "##,###,##0"), 30)
                    End If
                Next
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
            End If
            ' Printed only under the same PARM(6)/PARM(13) condition that decided whether compwgt
            ' was called this page.
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                line = LSet(" Weighted Estimate:", 28)
                line = line + RSet(Format(RND100(WGT_ESTIM, 2), "##,###,##0"), 30)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
            End If

            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                line = LSet(" Market Estimate:", 28)
                line = line + RSet(Format(RND100(MKT_ESTIM, 2), "##,###,##0"), 30)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
            End If
107:
            ' FCC is printed rounded to a whole number after a fixed run of spaces.
            line = " F.C.C.:                               " & Format(FCC, "0")
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1

            line = LSet(" Average Adjusted Sale Price: " + RSet(Format(AvgAdjSale, "##,###,##0"), 10), 50)
            line = line + "Std. Deviation:"
            ' Values above 9999 get two decimals, and smaller ones get five, so the figure stays
            ' within the 10-character field. For example, 12345.678 prints as 12345.68 and
            ' 12.3456789 as 12.34568.
            If AvgStdDev > 9999 Then
                line = line & RSet(Format(AvgStdDev, "######0.00"), 10)
            Else
                line = line & RSet(Format(AvgStdDev, "###0.00000"), 10)
            End If
            line = line & RSet("C.O.V.: ", 28)
            line = line & RSet(Format(COV, "##0.00"), 6)

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1
108:
            ' Uses the same three-character PARM(24) label as the ratio row above.
            line = " Average " + LSet(PARM(24), 3) + " ratio to A.S.P.:         "
            line = line & RSet(Format(AvgRatioEst, "##0.00000"), 9)
            line = line & RSet("Std. Deviation:", 18)
            If RatioStdDev > 9999 Then
                line = line & RSet(Format(RatioStdDev, "######0.00"), 10)
            Else
                line = line & RSet(Format(RatioStdDev, "###0.00000"), 10)
            End If
            line = line + RSet("Std. Deviation about 1:", 27)
            ' The deviation about 1 follows the same two-versus-five-decimal rule as the other
            ' deviations.
            If StdDevAbout1 > 9999 Then
                line = line & RSet(Format(StdDevAbout1, "######0.00"), 10)
            Else
                line = line & RSet(Format(StdDevAbout1, "###0.00000"), 10)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            count = count + 1
109:

            ' print non-selected comparables

            If PARM(21) = "Yes" Then
                ' When PARM(21) is "Yes", a blank line, a caption and two rows list comparables 1
                ' to 10 that are excluded by distance or by NO_COMP but whose distance is below
                ' 9.95E+9. These rows use narrower 20- and 22-character columns.
                line = " "
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
                line = "Other Comparables"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1

                line = LSet(" Parcel ID:", 22)
                i = 1
                For jh = 1 To 10
                    If (S_DIST(jh) > MaxDist Or jh > NO_COMP) And S_DIST(jh) < 9.95E+9 Then
                        line = line + LSet(Form1.rtn.WipeOut(PCL_ID(jh)), 20)
                        i = i + 1
                    End If
                Next
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
                'Distance line
                line = LSet(" Distance:", 22)
                i = 1
                For jh = 1 To 10
                    If (S_DIST(jh) > MaxDist Or jh > NO_COMP) And S_DIST(jh) < 9.95E+9 Then
                        line = line + RSet(Format(S_DIST(jh), "##,###,##0"), 22)
                        i = i + 1
                    End If
                Next
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, _
                        leftMargin, yPos, rowFormat)
                End If
                count = count + 1
            End If
            ' count is forced to 64, so the footer rule and the title line always sit at the same
            ' height on every page, whatever rows came before. With a font height of 15, the rule
            ' lands at 50 + 64 * 15 = 1010.
            count = 64
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 1375, yPos)
            End If
            count = count + 1
            ' The footer title is the first 39 characters of Form1's index line for entry
            ' Form1.ul, passed through WipeOut, put in proper case and right-trimmed.
            HEAD1 = RTrim(StrConv(Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 1, 39)), VbStrConv.ProperCase))
            ' The entry number is zero-padded to three digits, so 7 becomes 007.
            Tbl = Format(Form1.ul, "000")
            line = "  " + Tbl + "  -  " + HEAD1 + Space(120) + "Page " + Format(print_page_count, "##")
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, _
                    leftMargin, yPos, rowFormat)
            End If
            ' Both counters advance once per call, after the footer, so print_page_count already
            ' names the next page when the range is checked.
            what_page_am_i_on = what_page_am_i_on + 1
            print_page_count = print_page_count + 1
            ' A non-zero FromPage means a page range was chosen. If the next page number is past
            ' ToPage, the job ends; for example, with ToPage 3, finishing page 3 makes the count 4
            ' and HasMorePages becomes False. Without a range, HasMorePages stays True as set
            ' above.
            If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Return
                End If
                ' Once past FromPage, the method returns with HasMorePages still True. Otherwise
                ' the layout state is cleared again before the next call.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then Exit Sub
                linesPerPage = 0
                yPos = 0
                count = 0
            End If
        Catch ex As Exception
            ' Any failure is reported in a message box with the full exception text, and
            ' HasMorePages keeps whatever value it had.
            MsgBox("printdata1 rtn failed: " + ex.ToString)
        Finally
            ' Runs on every exit, including the early Exit Sub and Return paths, so the
            ' StringFormat is always disposed.
            rowFormat.Dispose()
        End Try

    End Sub
End Class
