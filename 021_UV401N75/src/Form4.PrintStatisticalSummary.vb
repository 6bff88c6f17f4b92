' Prints a statistical summary report onto a print-page graphics surface. It draws a grid of cells
' grouped by the first factor's break ranges, a column-total block, and a statistics table giving
' each factor's break range, mean and standard deviation. An optional correlation line, a type
' legend and error footnotes follow. Each line is built in the shared `line` string, partly by the
' type-specific Prt_ helpers, then drawn at topMargin plus count times the font height, but only
' when What_Page_to_Print sets do_i_print_this_page. Layout reads form-level state (Swj11, Rtyp,
' Typ, Brks, CrdNum and the statistics arrays) that must be filled before the call, and a
' line-count estimate at the start picks PageBreak, the range after which headers are reprinted.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Microsoft.Win32
Imports System.Drawing

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameters are late-bound Objects passed ByRef, so e.Graphics is resolved at run time and
    ''' the caller sees the final count, the running line index that sets each line's vertical
    ''' position. Any exception is caught and shown in a message box instead of being rethrown.
    ''' </summary>
    Public Sub Print_Statistical_Summary(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        Try
            ' Footnotes are set while the statistics print and are output at the end, so they are
            ' cleared first so that none carry over from an earlier call.
            For F = 1 To 6
                Footnote(F) = ""
            Next
            PageBreak = 0
            'First determine if there will be 1 or 2 pages for this print.
            If CrdNum(3) = 0 Then
                ' The header estimate is 13 lines without a third factor (CrdNum(3) is 0) and 15
                ' lines with one.
                CntLnHdr = 13
            Else
                CntLnHdr = 15
            End If
            'No key header
            CntType = 1
            ' CntType starts at 1 for the separator line and adds one for each non-blank code
            ' among the first seven characters of Rtyp; for example, three codes give 4 lines per
            ' range.
            For T = 1 To 7
                If Mid(Rtyp, T, 1) <> " " Then
                    CntType = CntType + 1
                End If
            Next T

            ' With Swj11(1) = 10 and CntType = 4, this reserves 40 lines.
            CntLnCells = Swj11(1) * CntType '= number of rows of cells to be printed.
            ' The statistics block is estimated at 14 lines, one fewer without a third factor row
            ' and one fewer when the correlation line is suppressed.
            CntLnStats = 14
            If CrdNum(3) = 0 Then CntLnStats = CntLnStats - 1
            If Corf = -1 Or NoCorrf = -1 Then CntLnStats = CntLnStats - 1
            CntLnFt = 0
            ' One line is counted for each footnote condition tested later, plus one more whenever
            ' any footnote is expected.
            If NoStat(1) = -1 Or NoStat(2) = -1 Or NoStat(3) = -1 Then CntLnFt = CntLnFt + 1
            If Cases <= 0 Then CntLnFt = CntLnFt + 1
            If Stdf(1) = -1 Or Stdf(2) = -1 Then CntLnFt = CntLnFt + 1
            If NoCorrf = -1 Then CntLnFt = CntLnFt + 1
            If Corf = -1 Then CntLnFt = CntLnFt + 1
            If Swj11(2) = 1 Then CntLnFt = CntLnFt + 1
            If CntLnFt <> 0 Then CntLnFt = CntLnFt + 1

            CntLn = CntLnHdr + CntLnCells + CntLnStats + CntLnFt
            'Hard to compute exact numbers here:  tuff call
            If CntLn <= 82 Then
                PageBreak = 0
            Else
                'Find out how many of the items will printout on first page.
                CntLn1stPg = CntLnHdr + CntLnCells
                If CntLn1stPg <= 82 Then
                    ' Header and cells fit in 82 lines here, and PageBreak is set to Swj11(1); the
                    ' row loop only runs J up to Swj11(1)-1, so no headers are reprinted inside
                    ' it.
                    PageBreak = Swj11(1)
                Else
                    ' Worked example: 15 header lines plus 20 ranges of 4 lines is 95, over 82;
                    ' with 19 ranges it is 15 + 76 = 91, still over 78, so PageBreak becomes 18.
                    CntLn1stPg = CntLnHdr + (Swj11(1) - 1) * CntType
                    If CntLn1stPg <= 78 Then
                        PageBreak = Swj11(1) - 1
                    Else
                        PageBreak = Swj11(1) - 2
                    End If
                End If
            End If
            ' These switches are set before each Prt_Headers call: the first header prints with
            ' both "no", and a repeat after the page break prints with ContinuedSW "yes".
            ContinuedSW = "no"
            StatisticsSW = "no"
            Prt_Headers(e, yPos, count, leftMargin, topMargin, blackPen)
            ' Each pass prints the range from break J to break J+1, so Swj11(1) breaks give at
            ' most Swj11(1)-1 ranges, and the loop stops at the first empty break value.
            For J = 1 To Swj11(1) - 1
                'Scan breaks for no break, if no break, all breaks exhausted
                If Brks(1, J) = vbNullString Or Brks(1, J + 1) = vbNullString Then
                    Exit For
                End If
                ' The label (low break, dash, high break) stays in line, so it becomes the start
                ' of the first non-empty cell line for this range; a first-factor type outside the
                ' listed cases leaves no label.
                Select Case Typ(1)
                    Case 1 'Integer values
                        line &= Format(Brks(1, J), "\               \") 'pos=1,width=15 - yes
                        line &= "-" 'pos=16,width=1 - yes
                        line &= Format(Brks(1, J + 1), "\              \") 'pos=17,width=14 - yes
                    Case 2, 5, 7, 9
                        line &= Format(Val(Brks(1, J)), "###########    ")
                        line &= "-"
                        Prt_High_Vertical_Break_Value_not_Type1()
                    Case 3, 4
                        line &= Format(Val(Brks(1, J)), "############.##")
                        line &= "-"
                        Prt_High_Vertical_Break_Value_not_Type1()
                End Select

                ' Cell lines come out in Rtyp order, one per non-blank code, and each
                ' Prt_TypeN_Row_Cells helper appends to the shared line.
                For T = 1 To 7
                    'Notes:
                    '1.  For type 1 we use row width of 34 so from pos=76 for width 34 print cell value!
                    '2.  For type 2, 3, 4, 5, 6, 7 factor1 width = 10 and in each factor2 width=15 total 34.
                    Select Case Mid(Rtyp, T, 1)
                        Case "1"
                            '  ---------------
                            Prt_Type1_Row_Cells()
                            '  ---------------
                        Case "2"
                            '  ---------------
                            Prt_Type2_Row_Cells()
                            '  ---------------
                        Case "3"
                            '  ---------------
                            Prt_Type3_Row_Cells()
                            '  ---------------
                        Case "4"
                            '  ---------------
                            Prt_Type4_Row_Cells()
                            '  ---------------
                        Case "5"
                            '  ---------------
                            Prt_Type5_Row_Cells()
                            '  --------------
                        Case "6"
                            '  --------------
                            Prt_Type6_Row_Cells()
                            '  ---------------
                        Case "7"
                            '  --------------
                            Prt_Type7_Row_Cells()
                            '  ---------------
                    End Select
                    ' Only a line the helper left non-empty is placed. count advances for it even
                    ' when What_Page_to_Print skips drawing, so vertical positions stay consistent
                    ' across pages.
                    If line <> vbNullString Then
                        yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                        What_Page_to_Print()
                        If do_i_print_this_page Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                        End If
                        count += 1
                        line = vbNullString
                    End If
                Next T
                ' The separator is 34 dashes for the label column, then "|" and 15 dashes for each
                ' of the Swj11(2) columns, then a closing "|"; with 3 columns that is 34 + 48 + 1
                ' = 83 characters.
                line &= StrDup(34, "-")
                For I = 1 To Swj11(2)
                    line &= "|" & StrDup(15, "-")
                Next I
                line &= "|"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                What_Page_to_Print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count += 1
                line = vbNullString
                'Test Page Break
                If PageBreak = J Then
                    ' A PageBreak of 0 never matches because J starts at 1. count is passed ByRef
                    ' so the following rows continue below the reprinted headers.
                    ContinuedSW = "yes"
                    StatisticsSW = "no"
                    Prt_Headers(e, yPos, count, leftMargin, topMargin, blackPen)
                End If
            Next J
            ' Column totals use the same per-type dispatch, except that types 2 and 3 share one
            ' helper, and the "Column Total" label rides on the first non-empty line.
            line &= Space(11) & "Column Total"
            For T = 1 To 7
                Select Case Mid(Rtyp, T, 1)
                    Case "1"
                        '  ---------------
                        Prt_Type1_Column_Total_Cells()
                        '  ---------------
                    Case "2", "3"
                        '  ---------------
                        Prt_Type2_or_Type3_Column_Total_Cells()
                        '  ---------------
                    Case "4"
                        '  ---------------
                        Prt_Type4_Column_Total_Cells()
                        '  ---------------
                    Case "5"
                        '  ---------------
                        Prt_Type5_Column_Total_Cells()
                        '  ---------------
                    Case "6"
                        '  ---------------
                        Prt_Type6_Column_Total_Cells()
                        '  ---------------
                    Case "7"
                        '  ---------------
                        Prt_Type7_Column_Total_Cells()
                        '  ---------------
                End Select
                If line <> vbNullString Then
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    What_Page_to_Print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                    End If
                    count += 1
                    line = vbNullString
                End If
            Next T
            '
            line &= StrDup(34 + (16 * Swj11(2)), "-")
            ' The closing rule spans 34 characters plus 16 per column.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            ' Advancing count by 2 leaves a blank line before the statistics heading.
            count += 2
            line = vbNullString
            'Print statistics on first page if 1 page only.
            'If 2 pages, start statistics on second page
            line &= Space(58) & "S T A T I S T I C S"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 2
            line = vbNullString

            ' ----------------------------------------------------
            line = line & Space(8) & "Factor" & Space(40) & "Range" & Space(50) & "Standard"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString
            line = line & Space(9) & "Name" & Space(23) & "Low Break" & Space(20) & "High Break" & Space(25) & "Mean" & Space(15) & "Deviation"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString
            line = line & StrDup(20, "-") & "    " & StrDup(30, "-") & "     " & StrDup(30, "-") & "       " & StrDup(15, "-") & "     " & StrDup(15, "-")
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString

            ' There is one row per factor, and the third row is skipped when there is no third
            ' factor.
            For H = 1 To 3
                If H = 3 And CrdNum(3) = 0 Then Exit For
                line = line & Space(1) & ItmNam(H)
                ' The name is padded so the low break starts at column 26; a 10-character name
                ' plus its leading space is 11, so 14 spaces are added, while names of 24 or more
                ' characters get no padding and push the row right.
                If (25 - Len(line)) >= 1 Then line &= Space(25 - Len(line))
                ' The third factor's range comes from LowValue3 and HighValue3, always shown with
                ' two decimals, rather than from its break list.
                If H = 3 Then
                    Bformat = "               ###########0.00"
                    line = line & Format(LowValue3, Bformat) & Space(5) & Format(HighValue3, Bformat)
                ElseIf Typ(H) = 1 Then
                    ' For string-type factors, the first break and the last one (index Swj11(H))
                    ' pass through the shared StringBreak field, which
                    ' Right_Align_String_Break_Value works on before each is appended.
                    StringBreak = Brks(H, 1)
                    Right_Align_String_Break_Value()
                    line = line & StringBreak
                    StringBreak = Brks(H, Swj11(H))
                    Right_Align_String_Break_Value()
                    line = line & Space(10) & StringBreak
                Else
                    ' Numeric break formats are 30 characters wide with leading spaces: two
                    ' decimals for types 3 and 4, whole numbers otherwise.
                    If Typ(H) = 3 Or Typ(H) = 4 Then
                        Bformat = "               ###########0.00"
                    Else
                        Bformat = "                   ###########"
                    End If
                    line = line & Format(Val(Brks(H, 1)), Bformat) & Space(5) & Format(Val(Brks(H, Swj11(H))), Bformat)
                End If
                'Mean:  Place std dec.
26200:          If NoStat(H) = -1 Then
                    ' Each string-type factor overwrites Footnote(1), so only the last such
                    ' factor's name is reported, and its mean and deviation columns are filled
                    ' with 63 spaces.
                    Footnote(1) = ItmNam(H) & " is String type, can not perform calculations"
                    line = line & Space(30) & Space(33)
                Else
                    ' The mean starts at column 99 and the deviation at column 119. Both are
                    ' omitted when Cases is 0, and the deviation is also omitted when Stdf(H) is
                    ' -1.
                    If Len(line) <= 97 Then line &= Space(98 - Len(line))
                    If Cases <> 0 Then line = line & Format(Mean(H), "###########0.00")
                    If Len(line) <= 117 Then line &= Space(118 - Len(line))
                    If Stdf(H) <> -1 And Cases <> 0 Then
                        line = line & Format(Std(H), "###########0.00")
                    End If
                End If
26300:          yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                What_Page_to_Print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count += 1
                line = vbNullString
            Next H
            ' line is empty at this point, so this step only leaves a blank line before the
            ' correlation text.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString
            ' The correlation of the first two factors prints only when neither flag is -1, the
            ' same condition that dropped a line from CntLnStats.
            If Corf <> -1 And NoCorrf <> -1 Then
                line = line & Space(36) & "Correlation Coefficient of " & ItmNam(1) & " with " & ItmNam(2) & " is   "
                line &= Format(Corr, "#0.0000")
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                What_Page_to_Print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count += 1
                line = vbNullString
            End If

            'Print Footnotes
            'Output various footnotes on  statistical summary item by item
            If Cases <= 0 Then
                ' With no valid cases, only this footnote is set and the Else checks are skipped;
                ' footnote and Footnote name the same array because Visual Basic names are
                ' case-insensitive.
                footnote(2) = ("Number of cases not valid, can not perform calculations")
            Else
                'Cases > 0
                If Stdf(1) = -1 Or Stdf(2) = -1 Then footnote(3) =
                ("Number of cases are less than 1, can not calculate standard deviation")
                If NoCorrf = -1 Then footnote(4) =
                ("String type factor, can not calculate correlation coefficient")
                If Corf = -1 Then
                    footnote(5) = "Stanadard deviation zero, can not calculate correlation coefficient"
                End If
                'Output Footnote if vertical Breakpoint INvalid
                If Swj11(2) = 1 Then
                    ' A Swj11(2) of 1 is treated as an invalid set of vertical breakpoints.
                    Footnote(6) = "Invalid breakpoints for calculations, bypassed for cells and zeroed for statistics"
                End If
            End If
26400:      line = StrDup(131, "=")
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString
            ' The legend explains the cell type codes used in Rtyp and in the per-type dispatch
            ' above.
            line &= Space(4) & "Type Definitions:     1 = count,     2 = percentage,     3 = percentage by row,        4 = percentage by column,"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1
            line = vbNullString
            'Output last line 68
            line &= Space(26) & "5 = total of third factor,         6 = mean of third factor,     7 = percentage aggregate of third factor"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            What_Page_to_Print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            ' Advancing count by 2 leaves a blank line between the legend and the notes.
            count += 2
            line = vbNullString

            'Output Any State Messages From Footnote(X) Array
            For F = 1 To 6
                ' Set footnotes print in index order with a common prefix, each followed by a
                ' blank line.
                If Footnote(F) <> ("") Then
                    line &= "Statistical Error Notes:" & Space(5) & Footnote(F)
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    What_Page_to_Print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                    End If
                    count += 2
                    line = vbNullString
                End If
            Next F
        Catch ex As Exception
            ' The full exception text is shown, and lines already drawn on this page remain drawn.
            MsgBox("Print_Statistical_Summary rtn failed: " + ex.ToString)
        End Try
    End Sub

End Class
