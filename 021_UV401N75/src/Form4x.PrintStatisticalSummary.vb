' Lays out one cross-tabulation report on the print page: the break-range rows with their cell
' lines, the column totals, a statistics table, the correlation line, a type legend and the error
' footnotes. Every printed line is built up in the shared string line by this method or by the
' Prt_ helpers, placed by the running line counter count, and drawn only when what_page_to_print
' sets do_i_print_this_page. After each line, count moves on and line is cleared. Before anything
' is printed, the method sizes the report in lines and sets PageBreak, the row after which
' Prt_Headers is called again with ContinuedSW set to "yes".
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports UniversRtns.ApplicationLog


Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameters are late-bound Objects passed ByRef, so the caller sees the advanced count and
    ''' yPos, and e only needs a Graphics member.
    ''' </summary>
    Public Sub Print_Statistical_Summary(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        Try
            '********************************************************************************
            ' Purpose: Print Statistical Summary
            '********************************************************************************

            For F = 1 To 6
                ' Footnote slots 1 to 6 are filled by flags later in this method, so they are
                ' cleared first to stop notes from an earlier run from printing again.
                Footnote(F) = ""
            Next

            '================================================================================
            '== Page Break Code
            '================================================================================

            PageBreak = 0                 'break page here? and after which item break
            ' The header takes two more lines when CrdNum(3) is non-zero, the same test that
            ' decides whether the third statistics row prints.
            If CrdNum(3) = 0 Then
                CntLnHdr = 13
            Else
                CntLnHdr = 15            'number of lines in body header
            End If

            ' CntType starts at 1 for the dashed separator that follows each row. One is added for
            ' each non-blank character in the first 7 positions of Rtyp; for example "12 4   "
            ' gives 4.
            CntType = 1
            For T = 1 To 7
                ' Mid$ returns an empty string past the end of a short Rtyp, which also counts as
                ' non-blank here.
                If Mid$(Rtyp, T, 1) <> " " Then CntType = CntType + 1
            Next T

            ' The loop prints Swj11(1)-1 rows of CntType lines. The column-total block adds one
            ' line per type plus a dashed line, which is one more CntType, so Swj11(1)*CntType
            ' covers both.
            CntLnCells = Swj11(1) * CntType     'number of lines in body of report

            ' 14 lines are allowed for the statistics area, one fewer without a third factor and
            ' one fewer when the correlation line is skipped.
            CntLnStats = 14                    'count number of lines in statistical summary
            If CrdNum(3) = 0 Then CntLnStats = CntLnStats - 1

            ' Same condition that suppresses the correlation line further down.
            If Corf = -1 Or NoCorrf = -1 Then CntLnStats = CntLnStats - 1     'standard deviation not valid

            CntLnFt = 0                        'set break page for footnotes
            ' Each footnote condition adds one line. These are estimates, because when Cases <= 0
            ' only footnote 2 is set later.
            If NoStat(1) = -1 Or NoStat(2) = -1 Or NoStat(3) = -1 Then CntLnFt = CntLnFt + 1
            If Cases <= 0 Then CntLnFt = CntLnFt + 1
            If Stdf(1) = -1 Or Stdf(2) = -1 Then CntLnFt = CntLnFt + 1
            If NoCorrf = -1 Then CntLnFt = CntLnFt + 1
            If Corf = -1 Then CntLnFt = CntLnFt + 1
            If Swj11(2) = 1 Then CntLnFt = CntLnFt + 1
            ' If any footnote is counted, one more line is added.
            If CntLnFt <> 0 Then CntLnFt = CntLnFt + 1             'add line for statistics header

            ' A page holds 82 lines. Example: header 15 + 10 breaks × 4 types (40) + stats 14 +
            ' footnotes 0 = 69, so PageBreak stays 0.
            CntLn = CntLnHdr + CntLnCells + CntLnStats + CntLnFt          'total number of report lines
            If CntLn <= 82 Then                                        'complete report fits on page
                PageBreak = 0
            Else
                ' If the header and cells fit on page 1 but the statistics do not, PageBreak is
                ' set to Swj11(1). The row loop stops at Swj11(1)-1, so this value never matches J
                ' and no header is repeated inside the loop.
                CntLn1stPg = CntLnHdr + CntLnCells                     'cell report lines on first page
                If CntLn1stPg <= 82 Then                               'cell report fits on first page
                    PageBreak = Swj11(1)
                Else
                    ' The first-page count is redone with one row fewer against a tighter 78-line
                    ' limit. Example: header 15, CntType 4, Swj11(1)=18 gives 15 + 17×4 = 83 > 78,
                    ' so PageBreak = 16.
                    CntLn1stPg = CntLnHdr + ((Swj11(1) - 1) * CntType)      'cell report lines on first page
                    If CntLn1stPg <= 78 Then
                        PageBreak = Swj11(1) - 1
                    Else
                        PageBreak = Swj11(1) - 2
                    End If
                End If
            End If

            '--------------------------------------------------------------------------------
            '-  End of print break
            '--------------------------------------------------------------------------------

            ContinuedSW = "no"
            ' Both switches are "no" so that Prt_Headers prints the first-page form of the header.
            StatisticsSW = "no"
            ' Prt_Headers receives count ByRef and is expected to advance it past the header
            ' lines.
            Prt_Headers(e, yPos, count, leftMargin, topMargin, blackPen)


            '===================================================================================
            '- Print Codes area
            '===================================================================================

            For J = 1 To Swj11(1) - 1
                ' The row loop ends early when the low or high break of the current range is
                ' empty.
                If Brks(1, J) = Nothing Or Brks(1, J + 1) = Nothing Then Exit For
                ' Typ(1) chooses how the range of the first factor is shown. Type 1 is text, types
                ' 2, 5, 7 and 9 are whole numbers, and types 3 and 4 have two decimals. The high
                ' end of numeric types is appended by Prt_High_Vertical_Break_Value_not_Type1. Any
                ' other Typ value adds no range text.
                Select Case Typ(1)                     'first line (code value) format
                    Case 1
                        line = line & Format(Brks(1, J), "\               \")
                        line = line & "-"
                        line = line & Format(Brks(1, J + 1), "\              \")
                    Case 2, 5, 7, 9
                        line = line & Format(Val(Brks(1, J)), "###########    ")
                        line = line & "-"
                        Prt_High_Vertical_Break_Value_not_Type1()
                    Case 3, 4
                        line = line & Format(Val(Brks(1, J)), "############.##")
                        line = line & "-"
                        Prt_High_Vertical_Break_Value_not_Type1()
                End Select

                '=====================================================================================
                '= Print cell data
                '=====================================================================================

                For T = 1 To 7    'do for number of types of cell data selected
                    ' Each Rtyp digit selects a routine that appends that type's cells for row J
                    ' to line. The row label stays on the first type's line only, because line is
                    ' cleared after each draw.
                    Select Case Mid$(Rtyp, T, 1)
                        Case "1"
                            Prt_Type1_Row_Cells()
                        Case "2"
                            Prt_Type2_Row_Cells()
                        Case "3"
                            Prt_Type3_Row_Cells()
                        Case "4"
                            Prt_Type4_Row_Cells()
                        Case "5"
                            Prt_Type5_Row_Cells()
                        Case "6"
                            Prt_Type6_Row_Cells()
                        Case "7"
                            Prt_Type7_Row_Cells()
                    End Select
                    ' A blank Rtyp position neither draws nor advances count, which keeps the line
                    ' count equal to CntType-1 per row.
                    If Mid$(Rtyp, T, 1) <> " " Then
                        ' yPos is absolute: count times the font line height, measured from
                        ' topMargin. what_page_to_print decides whether that line belongs to the
                        ' page now being drawn.
                        yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                        End If
                        count = count + 1
                        line = Nothing
                    End If

                Next T               'end of do for types of cell data requested

                '=====================================================================================
                '- Print Code Summary
                '=====================================================================================
                line = line & Space(1) & StrDup(34, "-"c)
                ' The separator is 1 space and 34 dashes, then "|" plus 15 dashes for each of the
                ' Swj11(2) columns, then a closing "|".
                For I = 1 To Swj11(2)                    ' do for number of factors
                    line = line & "|" & StrDup(15, "-"c)
                Next I
                line = line & "|"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 1
                line = Nothing

                '=====================================================================================
                '- Check for page break and redo header
                '=====================================================================================

                If PageBreak = J Then
                    ContinuedSW = "yes"
                    StatisticsSW = "no"
                    Prt_Headers(e, yPos, count, leftMargin, topMargin, blackPen)
                End If
            Next J    'end of do for vertical breaks

            '====================================================================================================
            'End Statement
            '====================================================================================================

            line = line & Space(11) & "Column Total"                 'print total for each column
            ' This loop follows the same per-type pattern as the rows, but with total routines.
            ' Types 2 and 3 share one routine, and the "Column Total" label appears only on the
            ' first printed line.
            For T = 1 To 7    'do for number of types of cell data selected
                Select Case Mid$(Rtyp, T, 1)
                    Case "1"
                        Prt_Type1_Column_Total_Cells()
                    Case "2", "3"
                        Prt_Type2_or_Type3_Column_Total_Cells()
                    Case "4"
                        Prt_Type4_Column_Total_Cells()
                    Case "5"
                        Prt_Type5_Column_Total_Cells()
                    Case "6"
                        Prt_Type6_Column_Total_Cells()
                    Case "7"
                        Prt_Type7_Column_Total_Cells()
                End Select
                If Mid$(Rtyp, T, 1) <> " " Then
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                    End If
                    count = count + 1
                    line = Nothing
                End If
            Next T               'end of do for types of cell data requested

            '===================================================================================
            '- Print Total for 1st Code
            '===================================================================================

            line = line & StrDup(35 + (16 * Swj11(2)), "-"c)  'print 1st code total
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 2
            line = Nothing

            '===================================================================================
            '- Print Statistical Summary information
            '===================================================================================

            line = line & Space(58) & "S T A T I S T I C S"         'center header
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 2
            line = Nothing

            ' The heading spacing lines up with the padded positions used below: mean from
            ' character 108 and deviation from character 128.
            line = line & Space(8) & "Factor" & Space(40) & "Range" & Space(50) & "Standard"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing

            line = line & Space(9) & "Name" & Space(23) & "Low Break" & Space(20) & "High Break" & Space(25) & "Mean" & Space(15) & "Deviation"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing

            line = line & StrDup(20, "-"c) & "    " & StrDup(30, "-"c) & "     " & StrDup(30, "-"c) & "       " _
            & StrDup(15, "-"c) & "     " & StrDup(15, "-"c)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing

            For H = 1 To 3                                'print 3 statistical areas
                ' The third statistics row is skipped when CrdNum(3) is zero, matching the line
                ' count taken earlier.
                If H = 3 And CrdNum(3) = 0 Then Exit For      'skip third statistical factor if not used

                line = line & Space(1) & ItmNam(H)

                ' Names are padded to 25 characters; longer names are not cut, so they push the
                ' columns that follow to the right.
                If 25 - Len(line) >= 1 Then line = line & Space(25 - (Len(line))) 'fill out with spaces to 25 chars

                ' The third factor always shows LowValue3 and HighValue3 in two-decimal format,
                ' whatever its type.
                If H = 3 Then
                    Bformat = "               ###########0.00"
                    line = line & Format(LowValue3, Bformat) & Space(5) & Format(HighValue3, Bformat)
                Else
                    ' Text-type factors show their first break, Brks(H,1), and their last,
                    ' Brks(H,Swj11(H)). Each is passed through the shared StringBreak to be
                    ' right-aligned.
                    If Typ(H) = 1 Then                         'print value in string format
                        StringBreak = Brks(H, 1)
                        Right_Align_String_Break_Value()
                        line = line & StringBreak
                        StringBreak = Brks(H, Swj11(H))
                        Right_Align_String_Break_Value()
                        line = line & Space(10) & StringBreak
                    Else
                        'print value in numeric format
                        If Typ(H) = 3 Or Typ(H) = 4 Then
                            Bformat = "               ###########0.00"
                        Else
                            Bformat = "                   ###########"
                        End If
                        line = line & Format(Val(Brks(H, 1)), Bformat) & Space(5) & Format(Val(Brks(H, Swj11(H))), Bformat)
                    End If
                End If

26200:
                'printing mean and Std
                If NoStat(H) = -1 Then         'value is a string
                    ' For a text factor, Footnote(1) is set and 63 spaces take the place of the
                    ' mean and deviation. A later text factor overwrites the note from an earlier
                    ' one.
                    Footnote(1) = ItmNam(H) & " is String type, can not perform calculations"
                    line = line & Space(30) & Space(33)
                Else
                    ' The line is padded to 107 characters so the mean starts at character 108.
                    ' Example: at length 90, 17 spaces are added. An already longer line is left
                    ' as is.
                    If Len(line) <= 106 Then line = line & Space(107 - Len(line))
                    ' The mean is left out when Cases is zero. The deviation is also left out when
                    ' Stdf(H) is -1.
                    If Cases <> 0 Then line = line & Format(Mean(H), "###########0.00")
                    If Len(line) <= 126 Then line = line & Space(127 - Len(line))
                    If Stdf(H) <> -1 And Cases <> 0 Then line = line & Format(Std(H), "###########0.00")
                End If

26300:
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 1
                line = Nothing

            Next H

            '===================================================================================
            '- Print information for coefficient of correlation
            '===================================================================================

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' line was cleared at the end of the loop, so this step only adds a gap line before
            ' the correlation.
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing

            ' The correlation prints only when neither flag is -1, the same condition that reduced
            ' CntLnStats.
            If Corf <> -1 And NoCorrf <> -1 Then
                line = line & Space(36) & "Correlation Coefficient of " & ItmNam(1) & " with " & ItmNam(2) & " is   "
                line = line & Format(Corr, "#0.0000")
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                End If
                count = count + 1
                line = Nothing
            End If

            '===================================================================================
            '- Print Footnotes area
            '===================================================================================

            If Cases <= 0 Then                                'no cases
                Footnote(2) = "Number of cases not valid, can not perform calculations"
            Else
                If Stdf(1) = -1 Or Stdf(2) = -1 Then
                    Footnote(3) = "Number of cases are less than 1, can not calculate standard deviation"
                End If
                If NoCorrf = -1 Then
                    Footnote(4) = "String type factor, can not calculate correlation coefficient"
                End If
                If Corf = -1 Then
                    Footnote(5) = "Stanadard deviation zero, can not calculate correlation coefficient"
                End If
                If Swj11(2) = 1 Then                           'invalid breaks
                    Footnote(6) = "Invalid breakpoints for calculations, bypassed for cells and zeroed for statistics"
                End If
            End If

26400:
            ' A rule of 131 "=" characters separates the legend and footnotes from the statistics.
            line = StrDup(131, "="c)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing

            ' The legend lists the meanings of the Rtyp digits 1 to 7 that select the cell
            ' routines above.
            line = line & Space(5) & "Type Definitions:     1 = count,     2 = percentage,     3 = percentage by row,        4 = percentage by column,"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            line = Nothing
            line = line & Space(27) & "5 = total of third factor,         6 = mean of third factor,     7 = percentage aggregate of third factor"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 2
            line = Nothing

            ' Non-empty footnotes print in slot order with a blank line after each; empty slots
            ' take no space.
            For F = 1 To 6
                If Footnote(F) <> "" Then
                    line = line & "Statistical Error Notes:" & Space(5) & Footnote(F)
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
                    End If
                    count = count + 2
                    line = Nothing
                End If
            Next F

        Catch ex As Exception
            ' Any exception ends the rest of this page's layout and shows the full exception text
            ' in a message box.
            MsgBox("Print_Statistical_Summary rtn failed: " + ex.ToString())
        End Try
    End Sub

End Class
