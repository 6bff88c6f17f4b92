' Computes and prints the statistical summary page of assessment-to-sale ratio statistics, using
' sale records in file 13 and totals and counts held in shared module state.
' Print_Statistical_Summary first copies the leading 50 bytes of each 320-byte record of file 13
' into file 12 and hands them to SortItems. It then derives the standard deviation and the average
' absolute deviations from the ratios stored in file 13. After that it draws one labelled row per
' statistic, each placed from the caller's row counter count, which comes back advanced. Files 12
' and 13 must already be open, and several rows print fixed text instead of a number when their
' divisor would be zero.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.globalization
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports UVOTSUN.PrtScrChk
Imports UVOTSUN.Utility
Imports System.Drawing.Printing
Imports System.Math
Imports UVOTSUN.UVglobals
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller's e must expose Graphics. count is a row index measured in font heights below
    ''' topMargin, and yPos ends at the last row's position. Both are ByRef, so the caller continues
    ''' from where this summary stopped.
    ''' </summary>
    Public Sub Print_Statistical_Summary(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)

        Dim onstudy_string, sngdatstring As String
        Dim i As Integer
        Dim dec_type, normrat As String
        Dim t, SngAssessedValue, SngSalePrice As Single
        Dim GrossVal, GrossPrice, MedCnt, HalfPrice, KeyPoint, x As Integer
        Dim LtMedian, EqMedian, GTMedian As Integer
        Dim temp As String

        Try

            ' The difference RecordCount - INV is the number of sales n, and it is reused as n in
            ' every statistic below.
            SalesInStudy = RecordCount - INV
            ' Rewinds file 13 to byte 1, since the FileGet calls below pass no position and read
            ' from wherever the file pointer is.
            Seek(13, 1)
            For i = 1 To LOF(13) / 320
                ' The buffer must be 320 characters wide so that each FileGet consumes exactly one
                ' record.
                sngdatstring = Space(320)
                FileGet(13, sngdatstring)
                ' Only the first 50 characters go into file 12, appended in the same order as the
                ' records.
                onstudy_string = Mid(sngdatstring, 1, 50)
                FilePut(12, onstudy_string)
            Next i

            ' The entry count for SortItems is the length of file 12 divided by the 50-byte entry
            ' width.
            GrossVal = LOF(12) / 50
            GrossPrice = GrossVal
            KeyPoint = 0

            SortItems(GrossVal, GrossPrice, KeyPoint, SalesInStudy)

            ' Median is read only after SortItems has run.
            MDN = Median


            If SumRatios <> 0 And (RecordCount - INV) <> 0 And (RecordCount - INV - 1) <> 0 Then

                ' This is the sample standard deviation sqrt((sum of squares - sum*sum/n)/(n-1)).
                ' For ratios 0.9, 1.0 and 1.1 it gives (3.02 - 3*3/3)/2 = 0.01, so the result is
                ' 0.1.
                StandardDeviation = System.Math.Sqrt((SumSqRatios - (SumRatios / (RecordCount - INV)) * SumRatios) / (RecordCount - INV - 1))         'begin calculating mean deviation from median
                ' Reads the Single at the start of each 320-byte record as the ratio. It sums the
                ' absolute deviations from the median and from the mean over the sales; the
                ' empty records (ratio 0) are skipped, as SortItems skips them.
                For i = 1 To LOF(13) / 320
                    ' Positions are 1-based, so record i starts at byte (i-1)*320+1. The Single
                    ' read next is the first 4 bytes of that record.
                    Seek(13, ((i - 1) * 320) + 1)
                    FileGet(13, t)
                    If t <> 0 Then
                        MeanStandardDeviation += Abs(t - Median)
                        NSTD += Abs(t - SumRatios / (RecordCount - INV))
                    End If
                Next i

                ' With no sales the averages would divide by zero, so both are set to 0.
                If SalesInStudy <= 0 Then
                    MeanStandardDeviation = 0
                    NSTD = 0
                Else
                    MeanStandardDeviation = MeanStandardDeviation / SalesInStudy
                    NSTD = NSTD / SalesInStudy
                End If
            End If

            line = Space(50) & "STATISTICAL SUMMARY"
            ' Every row uses the same formula, so with topMargin 50, count 10 and a font height of
            ' 15, the row sits at 200. count advances even when nothing is drawn, so rows keep the
            ' same place on every page pass.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?
                ' Draws a rule 775 units wide under the title.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 3

            ' RSet right-aligns the count in a 5-character field, so 42 becomes "   42" and the
            ' figures line up in one column.
            line = "Sales in Study                  " & Space(27) & RSet(Format(SalesInStudy, "####0"), 5)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            line = "Total Assessed Value            " & Space(20) & RSet(Format(TotalAssessedValue, "$###,###,###"), 12)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            line = "Total Sale Price                " & Space(20) & RSet(Format(TotalSalePrice, "$###,###,###"), 12)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            ' x is set to 0 when either the total sale price or the sale count is missing, and the
            ' Price Related Differential row later checks it.
            x = -1
            If TotalSalePrice <= 0 Then
                x = 0
                WgtMean = 0
                line = "Weighted Mean %                 " & Space(24) & "No Ratio"
            Else
                ' This weighted mean is already a percentage. For example, 900,000 assessed
                ' against 1,000,000 sold gives 90.00.
                WgtMean = (TotalAssessedValue / TotalSalePrice) * 100
                line = "Weighted Mean %                 " & Space(25) & RSet(Format(WgtMean, "###0.00"), 7)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            If (RecordCount - INV) = 0 Then
                x = 0
                NumRatios = 0
                MeanRatio = 0
                line = "Mean Ratio %                    " & Space(19) & "No Mean Ratio"
            Else
                NumRatios = RecordCount - INV
                ' MeanRatio stays a fraction such as 0.95, and the row multiplies it by 100 only
                ' for display.
                MeanRatio = SumRatios / NumRatios

                line = "Mean Ratio %                    " & Space(25) & RSet(Format(MeanRatio * 100, "###0.00"), 7)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            ' A zero standard deviation or a zero count would divide by zero in the t statistic,
            ' so the row reports Failed.
            If StandardDeviation = 0 Or NumRatios = 0 Then

                temp = "Failed"
            Else

                ' Tests the mean ratio against 1. With a mean of 1.05, a deviation of 0.1 and 25
                ' sales, t = 0.05/(0.1/5) = 2.5. normrat is blanked first, and whatever it holds
                ' after tTableLookup is printed.
                t = ((MeanRatio - 1) / (StandardDeviation / System.Math.Sqrt(NumRatios)))
                normrat = " "
                tTableLookup(t, RecordCount - INV, normrat)
                temp = normrat
            End If
            line = "t-Test for Level of Assessment (Mean Ratio)" & Space(15) & temp
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            line = "Median %                        " & Space(25) & RSet(Format(Median * 100, "###0.00"), 7)
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            ' Takes the smaller side of 1 and counts each ratio equal to 1 as half a ratio on that
            ' side.
            If RatiosLT1 < RatiosGT1 Then
                NumSmallerRatios = RatiosLT1 + RatiosEQ1 * 0.5
            Else
                NumSmallerRatios = RatiosGT1 + RatiosEQ1 * 0.5
            End If
            If NumRatios <> 0 Then
                ' This is a normal approximation to the binomial. With n=100, 40 ratios below 1,
                ' 58 above and 2 equal, k = 40 + 1 = 41, so z = (49.5 - 41)/sqrt(25) = 1.7.
                t = (0.5 * (NumRatios - 1) - NumSmallerRatios) / System.Math.Sqrt(0.25 * NumRatios)
                normrat = " "
                zTableLookup(t, normrat)
                temp = normrat
            Else
                temp = "Failed"
            End If
            line = "Binomial Test for Level of Assessment (Median Ratio)" & Space(6) & temp
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            ' At least two sales are needed, matching the n-1 divisor used for StandardDeviation.
            If (RecordCount - INV) <= 0 Or (RecordCount - INV - 1) <= 0 Then
                line = "Standard Deviation              " & Space(11) & "No Standard Deviation"
            Else
                line = "Standard Deviation              " & Space(25) & RSet(Format(StandardDeviation, "###0.00"), 7)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            ' The coefficient of dispersion is the average absolute deviation from the median over
            ' the median. With 0.08 over 0.95, this prints 8.42.
            If Median <> 0 Then
                line = "Coefficient of Dispersion - Median %" & Space(21) & RSet(Format(MeanStandardDeviation / Median * 100, "###0.00"), 7)
            Else
                line = "Coefficient of Dispersion - Median %" & Space(19) & "No Median"
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            If x = 0 Then
                line = "Price Related Differential %    " & Space(26) & "No PRD"
            Else

                ' MeanRatio is a fraction and WgtMean a percentage, so multiplying by 10000 yields
                ' a percentage. For example, 0.95/90*10000 = 105.56.
                line = "Price Related Differential %    " & Space(25) & RSet(Format((MeanRatio / WgtMean) * 10000, "###0.00"), 7)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            If (RecordCount - INV) = 0 Or SumRatios = 0 Then
                line = "Coefficient of Variance - Mean %" & Space(25) & "No Mean"
            Else
                ' The coefficient of variation is the standard deviation over the mean ratio. With
                ' 0.1 over 1.0, this prints 10.00.
                line = "Coefficient of Variance - Mean %" & Space(25) & RSet(Format(StandardDeviation / (SumRatios / (RecordCount - INV)) * 100, "###0.00"), 7)
            End If
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


            ' The sale count picks the normality test: no sales fail, 1-25 sales use a direct
            ' lookup, 26-99 use the same normal approximation as the median test, and larger
            ' counts use chi-square. RatiosAboutMean runs before its counts about the mean are
            ' read.
            Select Case SalesInStudy
                '100 + chi-square
                Case 0
                    dec_type = "Binomial"
                    normrat = "Failed"
                Case 1 To 25
                    dec_type = "Binomial"
                    normrat = " "
                    RatiosAboutMean()
                    DirectNormalityLookup(SalesInStudy, RatiosLTMean, RatiosGTMean, normrat)
                Case 26 To 99
                    dec_type = "Binomial"
                    RatiosAboutMean()
                    If RatiosLTMean < RatiosGTMean Then
                        NumSmallerRatios2 = RatiosLTMean + RatiosEQMean * 0.5
                    Else
                        NumSmallerRatios2 = RatiosGTMean + RatiosEQMean * 0.5
                    End If
                    If NumRatios <> 0 Then
                        ' NumRatios equals SalesInStudy here whenever it is non-zero, since both
                        ' were set from RecordCount - INV.
                        t = ((0.5 * (NumRatios - 1) - NumSmallerRatios2) / System.Math.Sqrt(0.25 * NumRatios))
                        normrat = " "
                        zTableLookup(t, normrat)
                    Else
                        normrat = "Failed"
                    End If
                Case Else
                    dec_type = "Chi-Square"
                    normrat = " "


                    ' The first argument, the sale count, the mean ratio and the standard
                    ' deviation are passed, and normrat receives the printed result.
                    ChiSquareTest(1, SalesInStudy, MeanRatio, StandardDeviation, normrat)

            End Select

            ' LSet pads the test name to 58 characters so every result begins in the same column.
            line = LSet(dec_type & " Test for Normality", 58) & normrat
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4

            line = "Confidence Interval" & Space(42) & "95%"
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then  'will print anything?

                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 4


        Catch ex As Exception
            ' On any exception the rows after the failing one are not drawn, but count and yPos
            ' keep the values reached so far.
            VB.MsgBox("Print_Statistical_Summary rtn failed: " & ex.ToString)

        End Try
    End Sub


End Class
