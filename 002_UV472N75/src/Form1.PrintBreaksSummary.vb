' Builds one fixed-width summary line of assessment-ratio statistics for a group of sales and
' draws it on the print page. The line is built in the shared line string from totals held in
' shared fields: SalesInStudy, BASS, BSP, BRO, BSU, Median, CODM and the counts of ratios below,
' above and equal to 1. Any statistical test that does not return "Passed" puts a letter flag (M,
' N, B or X) in its column. For smaller groups, RatiosAboutMean reads the sorted ratios from file
' 16 and counts them around MeanRatio, so MeanRatio must be set before it is called.
Option Strict Off
Option Explicit On

Partial Public Class Form1
	Inherits System.Windows.Forms.Form


    '*********************************************************************************

    Public Sub PrintBreaksSummary(ByRef ValidGroups As Object, ByRef FirstRecord As Object, ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        Try
            Dim ChkNormality As String
            Dim RankDecode As String

            ' A group with no sales prints only this count column, but it still takes a printed
            ' line and advances count and ppcnt.
            line = line & Space(2) & RSet(Format(SalesInStudy, "####0"), 5) & Space(2)

            If SalesInStudy > 0 Then
                ValidGroups += 1
                line = line & RSet(Format(BASS, "$###,###,##0"), 12) & Space(2)
                line = line & RSet(Format(BSP, "$###,###,##0"), 12) & Space(3)
                ' A zero BSP fills the column with eight blanks, the width of the six-digit value
                ' plus two spaces, instead of dividing by zero.
                If BSP = 0 Then
                    line = line & Space(8)
                Else
                    line = line & RSet(Format(BASS / BSP * 100, "##0.00"), 6) & Space(2)
                End If
                ' For example, a BRO of 9.5 over 10 sales gives a mean of 0.95, which prints as
                ' 95.00.
                MeanRatio = BRO / SalesInStudy
                line = line & RSet(Format(MeanRatio * 100, "##0.00"), 6) & Space(5)

                If SalesInStudy <= 1 Then
                    StdDev = 0
                Else
                    ' Sample standard deviation with BSU used as the sum of squared ratios. For
                    ' ratios 0.9 and 1.1, BRO is 2.0 and BSU is 2.02, so the result is sqrt((2.02
                    ' - 4/2)/1), about 0.1414.
                    StdDev = Math.Sqrt((BSU - BRO * BRO / SalesInStudy) / (SalesInStudy - 1))
                End If
                If StdDev = 0 Then
                    RankDecode = "Failed"
                Else
                    ' t statistic for the mean ratio differing from 1. In the example above it is
                    ' (1 - 1)/(0.1414/1.414), which is 0.
                    Dim VarT As Single = CSng((MeanRatio - 1) / (StdDev / Math.Sqrt(SalesInStudy)))
                    RankDecode = " "
                    tTableLookup(VarT, SalesInStudy, RankDecode)
                End If
                ' Any result other than "Passed" prints M, including a lookup that leaves the
                ' blank unchanged.
                If RankDecode = "Passed" Then
                    line = line & "     "
                Else
                    line = line & "M    "
                End If

                line = line & RSet(Format(Median * 100, "##0.00"), 6) & Space(6)

                ' Takes the smaller of the below-1 and above-1 counts, with ratios equal to 1
                ' counted as half. For example, 3 below, 6 above and 1 equal gives 3.5.
                If RatiosLT1 < RatiosGT1 Then
                    ' NumSmallerRatios appears to be more accurately called NumRatiosINRatioGroup
                    NumSmallerRatios = CSng(RatiosLT1 + RatiosEQ1 * 0.5)
                Else
                    NumSmallerRatios = CSng(RatiosGT1 + RatiosEQ1 * 0.5)
                End If
                ' Sign-test z value. With 10 sales and 3.5 from above, it is (4.5 -
                ' 3.5)/sqrt(2.5), about 0.632.
                Dim temp As Single = CSng((0.5 * (SalesInStudy - 1) - NumSmallerRatios) / Math.Sqrt(0.25 * SalesInStudy))
                RankDecode = " "
                zTableLookup(temp, RankDecode)
                If RankDecode = "Passed" Then
                    line = line & "    "
                Else
                    line = line & "N   "
                End If

                If SalesInStudy <= 1 Then
                    line = line & "        "
                Else
                    line = line & Space(1) & RSet(Format(StdDev, "##0.00"), 6) & Space(1)
                End If

                If Val(Median) = 0 Then
                    line = line & "         "
                Else
                    ' Coefficient of dispersion as a percent of the median. The zero-median test
                    ' above keeps the division from failing.
                    line = line & Space(2) & RSet(Format(100 * CODM / Median, "##0.00"), 6) & Space(1)
                End If

                If SalesInStudy <= 1 Or BRO = 0 Then
                    line = line & "          "
                Else
                    ' Recomputes the standard deviation and divides it by the mean ratio. The BRO
                    ' = 0 guard keeps MeanRatio from being zero.
                    line = line & RSet(Format(100 * Math.Sqrt((BSU - BRO * BRO / SalesInStudy) / (SalesInStudy - 1)) / MeanRatio, "##0.00"), 6) & Space(4)
                End If
                ' Group size picks the normality test: 1 to 25 uses a direct lookup, 26 to 99 uses
                ' the sign z test around the mean, and larger groups use chi-square.
                Select Case SalesInStudy

                    Case 1 To 25
                        ChkNormality = "B"
                        RatiosAboutMean()
                        RankDecode = " "
                        DirectNormalityLookup(SalesInStudy, RatiosLTMean, RatiosGTMean, RankDecode)
                    Case 26 To 99
                        ChkNormality = "B" 'Choose % absolute differences test
                        Call RatiosAboutMean() 'Compute the number of ratios greater and less than mean ratio
                        If RatiosLTMean < RatiosGTMean Then
                            ' NumSmallerRatios appears to be more accurately called NumRatiosINRatioGroup
                            NumSmallerRatios2 = CSng(RatiosLTMean + RatiosEQMean * 0.5)
                        Else
                            NumSmallerRatios2 = CSng(RatiosGTMean + RatiosEQMean * 0.5)
                        End If
                        Dim temp2 As Single = CSng((0.5 * (SalesInStudy - 1) - NumSmallerRatios2) / Math.Sqrt(0.25 * SalesInStudy))
                        RankDecode = " "
                        zTableLookup(temp2, RankDecode)
                    Case Else
                        ChkNormality = "X" 'Use Chi-Square Test to test that ratios fit normal dist.
                        RankDecode = " "
                        ChiSquareTest(FirstRecord, SalesInStudy, MeanRatio, StdDev, RankDecode)
                End Select
                If RankDecode = "Passed" Then
                    line = line & " "
                Else
                    line = line & ChkNormality
                End If
            End If

            ' Each summary line sits three print lines below the previous one, because count
            ' advances by 3.
            yPos = topMargin + count * printFont.GetHeight(e.Graphics)
            what_page_to_print()
            ' count and ppcnt still advance when this page is skipped, so later lines keep their
            ' positions.
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 3
            ppcnt += 1
        Catch excep As Exception
            MsgBox("PrintBreaksSummary rtn failed: " & excep.ToString)
        End Try
    End Sub

    '*********************************************************************************

    Sub RatiosAboutMean()

        Try
            Dim CMRIN As Single ' A ppendix 6.1-4 TAPE file ratios in sorted order
            Dim I As Integer
            For I = 1 To SalesInStudy
                ' Ratios sit 5 bytes apart starting at byte 1. FileGet with -1 reads at the
                ' position just set.
                Seek(16, (I - 1) * 5 + 1)
                FileGet(16, CMRIN, -1)
                Select Case CMRIN
                    ' Ratios within 0.0001 of the mean on either side count as equal to it.
                    Case Is < MeanRatio - 0.0001
                        ' Count number of ratios less than mean ratio
                        RatiosLTMean = RatiosLTMean + 1
                    Case Is > MeanRatio + 0.0001
                        ' Count number of ratios greater than mean ratio
                        RatiosGTMean = RatiosGTMean + 1
                    Case Else
                        ' Count number of ratios equal to mean ratio
                        RatiosEQMean = RatiosEQMean + 1
                End Select
            Next I
        Catch excep As Exception
            MsgBox("RatiosAboutMean rtn failed: " & excep.ToString)
        End Try

    End Sub

End Class
