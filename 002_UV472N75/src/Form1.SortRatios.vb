' Sorts fixed-length records held in open binary files and derives figures from them. SortItems
' Shell-sorts the 50-byte records of file 12, either by a 30-character key in bytes 21–50 (SS
' true) or by a leading Single ratio. It then finds the first non-empty record, fills row SS of
' sales_ratio_break_point, takes the ratio median and the mean deviations CODM and CODMEAN, and
' empties file 12. SaveRatio appends 5-byte ratio records to file 16 and tallies each as below,
' above or near 1, and SortRatios Shell-sorts those records by ratio. Both sorts change the
' caller's SRT and SRT1 through ByRef.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Sub SortItems(ByRef SRT As Object, ByRef SRT1 As Object, ByRef SS As Object, ByRef SalesInStudy As Object)
        Dim RatioLT, RatioGT As Single
        Dim SaleA, SaleT As String
        Dim LTValue As Date
        Dim Line As String
        Dim R As Single
        Dim Div As Integer
        Dim Price As Single
        Dim DSaleA, DSaleT As Double
        Dim DLTValue As Date
        Dim calvalue, calValue2 As String
        Dim LT, GT As String
        Dim Part1, Part2, Part3, Part4, Part5, Part6 As String
        Dim errString As String
        Dim I, J As Integer
        Try

            Do While SRT > 1
                SRT = SRT \ 2
                For J = 1 To SRT1 - SRT
                    For I = J To 1 Step -SRT
                        ' A key record is read whole, with its key at characters 21–50. A ratio
                        ' record is read as a 4-byte Single plus a 46-byte tail, so both layouts
                        ' fill 50 bytes.
                        Seek(12, ((I - 1) * 50) + 1)
                        If SS Then
                            Line = Space(50)
                            FileGet(12, Line)
                            SaleA = Mid$(Line, 21, 30)
                            Part5 = Line
                        Else
                            FileGet(12, R)
                            Part1 = Space(46)
                            FileGet(12, Part1)
                            RatioLT = R
                            Part2 = Part1
                        End If

                        Seek(12, (((I + SRT) - 1) * 50) + 1)
                        If SS Then
                            Line = Space(50)
                            FileGet(12, Line)
                            SaleT = Mid$(Line, 21, 30)
                            Part6 = Line
                        Else
                            FileGet(12, R)
                            Part3 = Space(46)
                            FileGet(12, Part3)
                            RatioGT = R
                            Part4 = Part3
                        End If

                        If SS Then ' sale's item chosen
                            ' FactorType 1 compares the keys as text; otherwise Val compares them
                            ' as numbers, so "9" sorts before "10".
                            If FactorType = 1 Then
                                If SaleA <= SaleT Then Exit For
                                Line = Part6
                                Seek(12, ((I - 1) * 50) + 1)
                                FilePut(12, Line)
                                Line = Part5
                                Seek(12, ((I + SRT - 1) * 50) + 1)
                                FilePut(12, Line)
                            Else
                                If Val(SaleA) <= Val(SaleT) Then Exit For
                                Line = Part6
                                Seek(12, ((I - 1) * 50) + 1)
                                FilePut(12, Line)
                                Line = Part5
                                Seek(12, ((I + SRT - 1) * 50) + 1)
                                FilePut(12, Line)
                            End If
                        Else
                            ' Each ratio is written back followed by its own 46-byte tail, so the
                            ' swapped records stay whole.
                            If RatioLT <= RatioGT Then Exit For
                            Seek(12, ((I - 1) * 50) + 1)
                            FilePut(12, RatioGT)
                            FilePut(12, Part4)

                            Seek(12, ((I + SRT - 1) * 50) + 1)
                            FilePut(12, RatioLT)
                            FilePut(12, Part2)

                        End If
                    Next I
                Next J
            Loop

            ' SRT is 1 here once any sort pass has run.
            If FactorType = 1 And SRT > 0 Then
                Seek(12, 1)
                If SS Then
                    Line = Space(50)
                    FileGet(12, Line)
                    SaleA = Mid$(Line, 21, 30)
                    If SaleA = StrDup(30, " ") Then GoTo line2
                    LT = SaleA
                    Seek(12, (LOF(12) / 50 - 1) * 50 + 1)
                    Line = Space(50)
                    FileGet(12, Line)
                    GT = Mid$(Line, 21, 30)

                    ' SPAN is the record stride for twenty intervals. For example, 200 records
                    ' give SPAN 10, so points 2–20 come from records 11, 21 … 191, with the first
                    ' and last records as points 1 and 21.
                    SPAN = Int(LOF(12) / 50 / 20)

                    sales_ratio_break_point(SS, 1) = Trim(rtn.WipeOut(LT))
                    For I = 1 To 19
                        Seek(12, (I * SPAN * 50) + 1)
                        Line = Space(50)
                        FileGet(12, Line)
                        sales_ratio_break_point(SS, I + 1) = Trim(rtn.WipeOut(Mid$(Line, 21, 30)))
                    Next I
                    sales_ratio_break_point(SS, 21) = Trim(rtn.WipeOut(GT))

                    For I = 1 To 21
                        If sales_ratio_break_point(SS, I) = Nothing Then GoTo line2
                        If sales_ratio_break_point(SS, I) = StrDup(30, Chr(0)) Then GoTo line2
                        If sales_ratio_break_point(SS, I) = sales_ratio_break_point(SS, I + 1) Then
                            For J = I + 1 To 21
                                If sales_ratio_break_point(SS, J + 1) = Nothing Then
                                    sales_ratio_break_point(SS, J) = StrDup(30, Chr(0))
                                Else
                                    sales_ratio_break_point(SS, J) = sales_ratio_break_point(SS, J + 1)
                                End If
                            Next J
                            I = I - 1
                        End If
                    Next I
                    GoTo line2
                End If
            End If

            ' Sorting puts blank keys or zero ratios first, so the first non-empty record starts
            ' the sales. If SRT1 is 10 and record 4 is the first sale, SalesInStudy is 7. DSaleA
            ' takes the lowest sale value and DSaleT, from the last record, the highest.
            For I = 1 To LOF(12) / 50
                Seek(12, ((I - 1) * 50) + 1)
                If (SS) Then
                    Line = Space(50)
                    FileGet(12, Line)
                    SaleA = Mid$(Line, 21, 30)
                    If SaleA = StrDup(30, " ") Then GoTo line1
                    SalesInStudy = (SRT1 - I) + 1
                    DSaleA = Val(SaleA)

                    Seek(12, (LOF(12) / 50 - 1) * 50 + 1)
                    Line = Space(50)
                    FileGet(12, Line)
                    DSaleT = Val(Mid$(Line, 21, 30))
                Else
                    FileGet(12, R)
                    If R = 0 Then GoTo line1
                    SalesInStudy = (SRT1 - I) + 1
                    DSaleA = R
                    Seek(12, (LOF(12) / 50 - 1) * 50 + 1)
                    FileGet(12, R)
                    DSaleT = R
                End If
                GoTo SALE_DONE
line1:
            Next I
            ' This is reached only when every record is empty.
            SalesInStudy = 0
SALE_DONE:

            'Find Median Price

            'Calcuate the median price
            If SS Then GoTo line3

            ' With no sales the sub returns here, before the COD figures are taken and before file
            ' 12 is reset.
            If SalesInStudy / 2 <= 0 Then
                Median = 0
                Exit Sub
            End If

            ' Median indexes are offset past the empty leading records. With SRT1 10 and 7 sales,
            ' Div is 4 and record 7 is read. With 6 sales, records 7 and 8 are averaged.
            If (SalesInStudy Mod 2) <> 0 Then ' odd number of sales in list
                Div = SalesInStudy \ 2 + 1
                Seek(12, ((Div + SRT1 - SalesInStudy - 1) * 50) + 1)
                FileGet(12, Median)
            Else
                Div = SalesInStudy \ 2
                Seek(12, ((Div + SRT1 - SalesInStudy - 1) * 50) + 1)
                FileGet(12, Median)
                Seek(12, (((Div + 1) + SRT1 - SalesInStudy - 1) * 50) + 1)
                FileGet(12, Price)
                Median = (Median + Price) / 2
            End If
            GoTo line2
line3:
            If DateItem Then
                Dim DPL As String
                ' Each month name is padded to 9 characters. DSaleA and DSaleT hold yyyyMMdd
                ' digits, so month 04 selects the slot that starts at (4-1)*9+1 = 28.
                DPL = "  January February    March    April      May     June     July   AugustSeptember  October November December"
                calValue2 = Mid$(DPL, ((Mid$(DSaleT, 5, 2) - 1) * 9) + 1, 9) + Str(Mid$(DSaleT, 7, 2)) + ", " + Mid$(DSaleT, 1, 4)
                LTValue = CDate(calValue2)
                calvalue = Mid$(DPL, ((Mid$(DSaleA, 5, 2) - 1) * 9) + 1, 9) + Str(Mid$(DSaleA, 7, 2)) + ", " + Mid$(DSaleA, 1, 4)
                DLTValue = CDate(calvalue)
                ' SPAN is the number of days in one twentieth of the range.
                SPAN = DateDiff(DateInterval.Day, DLTValue, LTValue) / 20
            Else
                SPAN = (DSaleT - DSaleA) / 20
            End If

            sales_ratio_break_point(SS, 1) = LTrim$(Str$(DSaleA))
            ' FactorType 0 or 1 keeps only the first point. FactorType 3, 4, 6 or 8 takes 20 equal
            ' steps at L5. Other values fall through to whole-number points.
            Select Case FactorType + 1
                Case 1, 2
                    GoTo line2
                Case 4, 5
                    GoTo L5
                Case 7
                    GoTo L5
                Case 9
                    GoTo L5
            End Select

            '* if values in files were actual values
            J = 1
            ' With a span of 1 or less, the points rise by one from DSaleA until a point reaches
            ' DSaleT.
            If SPAN <= 1 Then
                Do While Val(sales_ratio_break_point(SS, J)) < DSaleT
                    sales_ratio_break_point(SS, J + 1) = Mid$(Str$(DSaleA + 1 * J), 2)
                    J = J + 1
                Loop
                GoTo line2
            End If
            Do While Val(sales_ratio_break_point(SS, J)) < DSaleT
                ' For example, DSaleA 100 and DSaleT 300 give SPAN 10 and points 110, 120 … 300.
                ' Mid$ from character 2 drops the leading space that Str$ gives non-negative
                ' numbers.
                sales_ratio_break_point(SS, J + 1) = Mid$(Str$(Int(DSaleA + (SPAN * J))), 2)
                J = J + 1
            Loop
            GoTo line2
L5:
            If DateItem Then
                For J = 1 To 20
                    Dim TempDSPAN As Double

                    TempDSPAN = SPAN * J
                    ' Each point is SPAN*J days after the lowest date, stored back in yyyyMMdd
                    ' form.
                    sales_ratio_break_point(SS, J + 1) = Format$(DateAdd(DateInterval.Day, TempDSPAN, DLTValue), "yyyyMMdd")
                Next J
            Else
                For J = 1 To 20
                    ' At J = 20 the point equals DSaleT.
                    sales_ratio_break_point(SS, J + 1) = LTrim$(Str$(DSaleA + (SPAN * J)))
                Next J
            End If

line2:
            ' Each record's first 4 bytes are read as a Single ratio and compared with Median, so
            ' these sums cover only the SalesInStudy trailing records.
            CODM = 0
            CODMEAN = 0
            ' Only the sales are used here; the leading empty records are skipped.
            For I = SRT1 - SalesInStudy + 1 To LOF(12) / 50
                Seek(12, ((I - 1) * 50) + 1)
                FileGet(12, R)
                CODM = CODM + Math.Abs(R - Median)
                ' Each pass adds the distance of the record's ratio from BRO / SalesInStudy.
                CODMEAN = CODMEAN + Math.Abs(R - (BRO / SalesInStudy))
            Next I
            ' No sales would otherwise divide by zero.
            If SalesInStudy <= 0 Then
                CODM = 0
                CODMEAN = 0
            Else
                CODM = CODM / SalesInStudy
                CODMEAN = CODMEAN / SalesInStudy
            End If
            ' Channel 12 is left open on a new empty file at sales_ratio_temp_break_pathfile.
            FileClose(12)
            File.Delete(sales_ratio_temp_break_pathfile)
            FileOpen(12, sales_ratio_temp_break_pathfile, OpenMode.Binary)
        Catch ex As Exception
            ' Any error shows a message box and ends the sub, so ByRef arguments may already be
            ' partly updated.
            errString = ("SortItems rtn failed: " + ex.ToString)
            MsgBox(errString)
        End Try
    End Sub

    ''' <summary>
    ''' Both SRT and SRT1 are set from SalesInStudy, and records start at byte (I-1)*5+1. After the
    ''' sort the caller's SRT is 1 (when there were two or more sales) and SRT1 holds the count.
    ''' </summary>
    Sub SortRatios(ByRef SRT As Object, ByRef SRT1 As Object, ByRef SS As Object, ByRef SalesInStudy As Object)
        Dim I As Integer
        Dim J As Integer
        Dim TwoPlaces As Single
        Dim BORO As Single
        Dim BBPointer As Byte
        Dim BORByte As Byte
        Dim errString As String
        Try

            SRT = SalesInStudy
            SRT1 = SRT
            Do While SRT > 1
                SRT = SRT \ 2
                For J = 1 To SRT1 - SRT
                    For I = J To 1 Step -SRT
                        Seek(16, ((I - 1) * 5) + 1)
                        FileGet(16, BORO)
                        ' The byte after each ratio is read and written with it, so it stays
                        ' paired with its ratio through every swap.
                        FileGet(16, BORByte)
                        Seek(16, (((I + SRT) - 1) * 5) + 1)
                        FileGet(16, TwoPlaces)
                        FileGet(16, BBPointer)
                        If BORO <= TwoPlaces Then Exit For
                        Seek(16, ((I - 1) * 5) + 1)
                        FilePut(16, TwoPlaces)
                        FilePut(16, BBPointer)
                        Seek(16, (((I + SRT) - 1) * 5) + 1)
                        FilePut(16, BORO)
                        FilePut(16, BORByte)
                    Next I
                Next J
            Loop
        Catch ex As Exception
            errString = ("SortRatios rtn failed: " + ex.ToString)
            MsgBox(errString)
        End Try
    End Sub

    ''' <summary>
    ''' SalesRatioRecord is bumped first, so it is the 1-based slot just written and also the count
    ''' of saved ratios, which SortRatios needs as SalesInStudy.
    ''' </summary>
    Sub SaveRatio(ByRef SalesRatioRecord As Object, ByRef P As Object)
        Dim errString As String
        Try

            SalesRatioRecord = SalesRatioRecord + 1
            Seek(16, (((SalesRatioRecord - 1) * 5) + 1))
            FilePut(16, RTO)
            FilePut(16, Chr(P))
            Dim RTOcomparitor As Single
            RTOcomparitor = RTO
            ' A tolerance of 0.0001 either side counts values such as 1.00005 as equal to 1.
            If RTOcomparitor < 0.9999F Then
                RatiosLT1 = RatiosLT1 + 1
            ElseIf RTOcomparitor > 1.0001F Then
                RatiosGT1 = RatiosGT1 + 1
            Else
                RatiosEQ1 = RatiosEQ1 + 1
            End If
        Catch ex As Exception
            errString = ("SaveRatio rtn failed: " + ex.ToString)
            MsgBox(errString)
        End Try
    End Sub

End Class
