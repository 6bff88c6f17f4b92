' Builds a text-grid screen that compares a subject parcel with up to five comparable sales, works
' out a dollar adjustment for each factor and comparable, and then computes the adjusted sale
' prices and how widely they spread. dispdata1 drives the whole process. It places each piece of
' text by setting the shared row_value, col_value and display_string values and passing them to
' Cmd_Display. It also calls AdjustCalc for every qualifying factor and comparable, adding the
' results into TOT_ADJ. Form-level arrays use index 0 for the subject and 1 to 5 for the
' comparables. ADJ_SALE must be filled from sale price, estimate difference and TOT_ADJ before
' AvgAdjSlsStats reads it to set the mean, standard deviation, COV and FCC class.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form


    '

    '
    '

    '
    '
    Sub dispdata1()
        '
        '     display list of compables along with the
        '     adjustment factors for each factor
        '
        Dim I, J, K As Integer
        '
        Try
            '
100:
            '
            If Init <> True Then
                ' Init guards a one-time clear of both arrays, including index 0. Later calls rely
                ' on the reset of TOT_ADJ(1..5) further down and on ADJ_SALE being recomputed, so
                ' only the first call needs this.
                For I = 0 To 5
                    TOT_ADJ(I) = 0
                    ADJ_SALE(I) = 0
                Next I
                Init = True
            End If
            '
            '  Populate array for adjusting factors
            '
            Clear_Disp_Lines()
            '
            row_value = 1
            col_value = 2
            display_string = "COMP1"
            Call Cmd_Display()
            '
            row_value = 1
            ' Centres HEAD1 on an 80-column row using integer division, so a 20-character heading
            ' starts at column 40 - 10 = 30.
            col_value = 40 - Len(HEAD1) \ 2
            display_string = HEAD1
            Call Cmd_Display()
            '
101:
            row_value = 2
            col_value = 1
            display_string = "Factor"
            Call Cmd_Display()
            '
            col_value = 15
            display_string = "Subject"
            Call Cmd_Display()
            '
            For I = 1 To 4
                ' Headings sit 14 columns apart, starting at column 29 for comp 1 (14*1+15). A
                ' heading is drawn only for a comp within MaxDist whose index does not exceed
                ' NO_COMP.
                If S_DIST(I) <= MaxDist And I <= NO_COMP Then
                    col_value = 14 * I + 15
                    display_string = "Comp. " & I
                    Call Cmd_Display()
                ElseIf S_DIST(I) < 9950000000.0# Then
                    col_value = 14 * I + 15
                    display_string = "Comp. " & I
                End If
            Next I
            '
            For I = 1 To 5
                ' Totals for comps 1 to 5 are rebuilt from zero on every call, because the factor
                ' loop below adds into them; without this, redisplaying would double the
                ' adjustments.
                TOT_ADJ(I) = 0
            Next
            '
            '     walk list of parm IDs and factors
            '
102:
            row_value = 3
            col_value = 1
            display_string = "Parcel ID:"
            Call Cmd_Display()
            '
            For I = 0 To 4
                K = 14 * I + 13
                If I = 0 Or (S_DIST(I) <= MaxDist And I <= NO_COMP) Then
                    '
                    '      parm ID
                    '
                    row_value = 3
                    col_value = K
                    ' The parcel ID is split over two rows: the first SplitChar characters go on
                    ' row 3 and up to 12 characters after them go on row 4.
                    temp_string = Form1.rtn.WipeOut(PCL_ID(I))
                    display_string = Strings.Left(temp_string, SplitChar)
                    Call Cmd_Display()
                    row_value = 4
                    col_value = K
                    display_string = Strings.Mid(temp_string, SplitChar + 1, 12)
                    Call Cmd_Display()
                    '
                ElseIf S_DIST(I) < 9950000000.0# Then
                    '
                    '      parm ID
                    '
                    row_value = 3
                    col_value = K
                    temp_string = Form1.rtn.WipeOut(PCL_ID(I))
                    display_string = Strings.Left(temp_string, SplitChar)
                    Call Cmd_Display()
                    row_value = 4
                    col_value = K
                    display_string = Strings.Mid(temp_string, SplitChar + 1, 12)
                    Call Cmd_Display()
                End If
            Next
            '
103:
            '
            '     write frame code from non standard field
            '
            CRTLine = 5
            ' Without a frame row, factor rows run from row 5 through row 14, which is 10 items.
            ' When the frame label takes row 5, the settings below start at row 6 and allow 9,
            ' still ending at row 14 above the distance row.
            MaxItems = 10
            '
            If Val(PARM(7)) > 0 And Val(PARM(14)) > 0 Then
                '
                '     frame field exists
                '
                row_value = CRTLine
                col_value = 1
                display_string = "LVD Frame:"
                Call Cmd_Display()
                '
                For I = 0 To 4
                    If I = 0 Or (S_DIST(I) <= MaxDist And I <= NO_COMP) Then
                        '
                        '      parm ID
                        '
                    ElseIf S_DIST(I) < 9950000000.0# Then
                        '
                        '      parm ID
                        '
                    End If
                Next
                CRTLine = 6
                MaxItems = 9
            End If
            '
            '     process non standard card items
            '
104:
            ' ItemsProcessed counts only rows actually drawn. It caps the screen at MaxItems while
            ' the loop still scans all 48 items for the totals.
            ItemsProcessed = 0
            '
            For I = 1 To 48
                ' An item takes part only when its C_CARD value is positive and the subject has a
                ' non-empty S_FAC. Items that fail this add nothing to TOT_ADJ.
                If Val(C_CARD(I)) > 0 And Strings.Len(S_FAC(I)) > 0 Then
                    If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                        row_value = CRTLine
                        col_value = 1
                        ' The name is padded to 11 characters plus a space, so the subject value
                        ' starts at column 13 of the row.
                        display_string = Strings.LSet(C_FNAM(I), 11) & " "
                    End If
                    '
                    '        display factors from non standard items
                    '
                    Select Case C_TYPE(I)
                        '
                        '       character input fields
                        '
                        Case 0
105:
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                If Val(C_CARD(I)) = 1 Then
                                End If
                            End If
                            '
                            For J = 1 To 5
                                ' AdjustCalc runs for every comp 1 to 5 whether or not the item or
                                ' comp is shown. TOT_ADJ therefore includes factors beyond
                                ' MaxItems, factors with ScrnFac off, and comps outside MaxDist.
                                ' AdjustCalc has no branch for C_TYPE 0, 1, 6 or 8, so these types
                                ' always add 0.
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                '
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    If Val(C_CARD(I)) = 1 Then
                                    End If
                                End If
                            Next
106:
                            '
                            '       numeric character input fields
                            '
                        Case 1
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                ' Every value cell is 12 characters plus two spaces, 14 wide,
                                ' which matches the column spacing of the headings. Type 1 values
                                ' pass through WipeOut before padding.
                                display_string &= Strings.LSet(Form1.rtn.WipeOut(S_FAC(I)), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(Form1.rtn.WipeOut(C_FAC(J, I)), 12) & "  "
                                End If
                            Next
107:
                            '
                            '       Yes/NO adjustments
                            '
                        Case 2
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                ' Types 2, 3, 4 and 9 are converted with Val and formatted with
                                ' the item's C_MSK mask. A string that does not start with a
                                ' number becomes 0 under Val.
                                display_string &= Strings.LSet(Strings.Format(Val(S_FAC(I)), C_MSK(I)), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(Strings.Format(Val(C_FAC(J, I)), C_MSK(I)), 12) & "  "
                                End If
                            Next
108:
                            '
                            '       numeric input fields
                            '
                        Case 3
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                display_string &= Strings.LSet(Strings.Format(Val(S_FAC(I)), C_MSK(I)), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(Strings.Format(Val(C_FAC(J, I)), C_MSK(I)), 12) & "  "
                                End If
                            Next
109:
                            '
                            '       numeric with decimals input fields
                            '
                        Case 4
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                display_string &= Strings.LSet(Strings.Format(Val(S_FAC(I)), C_MSK(I)), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(Strings.Format(Val(C_FAC(J, I)), C_MSK(I)), 12) & "  "
                                End If
                            Next
110:
                            '
                            '       yypevls
                            '
                        Case 5
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                ' Types 5, 6, 7 and 8 are shown as their raw strings, truncated or
                                ' padded to 12 characters by LSet.
                                display_string &= Strings.LSet(S_FAC(I), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(C_FAC(J, I), 12) & "  "
                                End If
                            Next
111:
                            '
                            '       codes input fields
                            '
                        Case 6, 8
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                display_string &= Strings.LSet(S_FAC(I), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(C_FAC(J, I), 12) & "  "
                                End If
                            Next
112:
                            '
                            '       pickliste
                            '
                        Case 7
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                display_string &= Strings.LSet(S_FAC(I), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(C_FAC(J, I), 12) & "  "
                                End If
                            Next
113:
                            '
                            '       picklist format of years
                            '
                        Case 9
                            If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                                display_string &= Strings.LSet(Strings.Format(Val(S_FAC(I)), C_MSK(I)), 12) & "  "
                            End If
                            For J = 1 To 5
                                ADJUSTMENT = AdjustCalc(J, I)
                                TOT_ADJ(J) = TOT_ADJ(J) + ADJUSTMENT
                                If S_DIST(J) <= MaxDist And J <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(I) Then
                                    display_string &= Strings.LSet(Strings.Format(Val(C_FAC(J, I)), C_MSK(I)), 12) & "  "
                                End If
                            Next
                    End Select
                    ' The row and the item count advance only after a row was built, so hidden
                    ' items leave no blank line.
                    If (ItemsProcessed < MaxItems) And ScrnFac(I) Then
                        CRTLine = CRTLine + 1
                        ItemsProcessed = ItemsProcessed + 1
                    End If
                End If
                Call Cmd_Display()
            Next
            '
            Offset = 15
114:
            row_value = 15
            col_value = 1
            ' After a 24-character label, each comp value is right-aligned in a 14-character cell.
            ' Unlike the price rows below, this row also lists comps beyond MaxDist whose distance
            ' is below 9950000000.
            display_string = Strings.LSet("Comp. Distance:", 24)
            For J = 1 To 4
                If S_DIST(J) <= MaxDist And J <= NO_COMP Then
                    display_string &= Strings.RSet(Strings.Format(S_DIST(J), "##,###,##0"), 14)
                ElseIf S_DIST(J) < 9950000000.0# Then
                    display_string &= Strings.RSet(Strings.Format(S_DIST(J), "##,###,##0"), 14)
                End If
            Next
            Call Cmd_Display()
            '
115:
            row_value = 16
            col_value = 1
            display_string = Strings.LSet("Sale Price:", 24)
            For J = 1 To 4
                If S_DIST(J) <= MaxDist And J <= NO_COMP Then
                    display_string &= Strings.RSet(Strings.Format(PARMV(J, 1), "##,###,##0"), 14)
                End If
            Next
            Call Cmd_Display()
            '
116:
            row_value = 17
            col_value = 1
            display_string = Strings.LSet("Total Adjustments:", 24)
            For J = 1 To 4
                If S_DIST(J) <= MaxDist And J <= NO_COMP Then
                    display_string &= Strings.RSet(Strings.Format(TOT_ADJ(J), "##,###,##0"), 14)
                End If
            Next
            Call Cmd_Display()
            '
117:
            row_value = 18
            col_value = 1
            display_string = Strings.LSet("Adjusted Sale Price:", 24)
            For J = 1 To 5
                ' The adjusted price is the sale price, plus the subject's estimate minus the
                ' comp's estimate, plus the total adjustment. For example, 200,000 + (210,000 -
                ' 195,000) + (-3,000) = 212,000. It is computed for all five comps, so ADJ_SALE(5)
                ' is ready for the fifth-comp line and the statistics.
                ADJ_SALE(J) = PARMV(J, 1) + (PARMV(0, 2) - PARMV(J, 2)) + TOT_ADJ(J)
                ' Clamping to 0 also keeps such comps out of AvgAdjSlsStats, which counts only
                ' positive adjusted prices.
                If ADJ_SALE(J) < 0 Then ADJ_SALE(J) = 0
                ' The grid has four comp columns, so comp 5 is left to its own line further down.
                If S_DIST(J) <= MaxDist And J <= NO_COMP And J <= 4 Then
                    display_string &= Strings.RSet(Strings.Format(RND100(ADJ_SALE(J), 1), "##,###,##0"), 14)
                End If
            Next
            Call Cmd_Display()
            '
118:
            ' Row 19 is drawn only when both PARM(3) and PARM(10) are positive. These values go
            ' through RND100 with 2, whereas the adjusted prices use 1.
            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then
                row_value = 19
                col_value = 1
                display_string = Strings.LSet("MRA Estimate:", 13)
                display_string &= Strings.RSet(Strings.Format(RND100(PARMV(0, 2), 2), "##,###,##0"), 11)
                For J = 1 To 4
                    If S_DIST(J) <= MaxDist And J <= NO_COMP Then
                        display_string &= Strings.RSet(Strings.Format(RND100(PARMV(J, 2), 2), "##,###,##0"), 14)
                    End If
                Next
            End If
            Call Cmd_Display()
            '
119:
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                row_value = 20
                col_value = 1
                ' compwgt must run before WGT_ESTIM is read; compmkt likewise sets MKT_ESTIM
                ' before it is formatted below.
                Call compwgt()
                display_string = Strings.LSet("Wtd Estimate:", 13)
                display_string &= Strings.RSet(Strings.Format(RND100(WGT_ESTIM, 2), "##,###,##0"), 11)
            End If
            Call Cmd_Display()
            '
120:
            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                row_value = 21
                col_value = 1
                Call compmkt()
                display_string = Strings.LSet("Mkt Estimate:", 13)
                display_string &= Strings.RSet(Strings.Format(RND100(MKT_ESTIM, 2), "##,###,##0"), 11)
            End If
            Call Cmd_Display()
            '
121:
            ' This must follow the ADJ_SALE loop above, since the statistics read it. The
            ' 13-character label plus 11-character value occupy columns 1 to 24, so FCC at column
            ' 29 sits clear of the market estimate on the same row.
            Call AvgAdjSlsStats()
            row_value = 21
            col_value = 29
            display_string = "F.C.C.:  " & FCC
            Call Cmd_Display()
            '
122:
            ' The fifth comp's ID and distance appear whenever its distance is below 9950000000.
            ' Its sale, adjustment and adjusted price appear only when it is also within MaxDist.
            If S_DIST(5) < 9950000000.0# Then
                row_value = 22
                col_value = 1
                display_string = "5th Comp. ID: " & Strings.LSet(PCL_ID(5), 25)
                If Val(PARM(7)) > 0 And Val(PARM(14)) > 0 Then
                    ' The LVD frame is shown only under the same two PARM conditions that add the
                    ' frame row to the grid.
                    display_string &= "  LVD: " & Strings.LSet(LVDFrame(5), 12)
                End If
                Call Cmd_Display()
                row_value = 22
                col_value = 59
                display_string = "  Distance: " & Strings.RSet(Strings.Format(S_DIST(5), "##,###,##0"), 10)
                Call Cmd_Display()
                If S_DIST(5) <= MaxDist Then
                    row_value = 23
                    col_value = 19
                    display_string = "Sale: " & Strings.RSet(Strings.Format(PARMV(5, 1), "##,###,##0"), 10)
                    display_string &= "     Adjmt: " & Strings.RSet(Strings.Format(TOT_ADJ(5), "##,###,##0"), 10)
                    display_string &= "     Adj. SP: " & Strings.RSet(Strings.Format(RND100(ADJ_SALE(5), 1), "##,###,##0"), 10)
                End If
                Call Cmd_Display()
            End If
            '
123:
            row_value = 24
            col_value = 1
            ' The record counter is shown as NO_REC + 1. The trailing 20 spaces overwrite any
            ' longer text left on row 24 by an earlier display.
            display_string = "Rec: " & Strings.LSet(NO_REC + 1, 8)
            display_string &= "   Parcel: " & Strings.LSet(PCL_ID(0), 20)
            display_string &= Strings.Space(20)
            Call Cmd_Display()
            '
        Catch ex As Exception
            ' An exception stops drawing at the point of failure and shows the exception text.
            ' Rows already sent to Cmd_Display stay on screen.
            MsgBox("dispdata1 rtn failed: " & ex.ToString)
        End Try
    End Sub
    '
    Function AdjustCalc(ByVal J As Integer, ByVal I As Integer)
        '
        Try
            '
            AdjustCalc = 0
            '
            Select Case C_TYPE(I)
                ' C_TYPE picks how subject and comp values are compared: types 2, 3, 4 and 9 use
                ' Val, while types 5 and 7 inspect the text. Any other type, and any AdjTyp not
                ' listed under a type, leaves the result at 0. With no As clause, the function
                ' returns Object.
                Case 2
100:
                    ' AdjTyp 1 gives ADJUS per unit of difference, and the result is positive when
                    ' the subject's value exceeds the comp's. For example, ADJUS "5000" with
                    ' subject 3 and comp 2 gives +5,000.
                    Select Case AdjTyp(I)
                        '
                        '      characteristic difference
                        '
                        Case 1
                            AdjustCalc = Val(ADJUS(I)) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                            '
                            '      Percent difference in sale price
                            '
                        Case 5
                            ' AdjTyp 5 scales by the comp's own sale price. ADJUS "2", a sale of
                            ' 200,000 and a difference of 1 give 2/100 * 200,000 * 1 = 4,000.
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                    End Select
                    '
                Case 3
101:
                    Select Case AdjTyp(I)
                        '
                        '      characteristic difference
                        '
                        Case 1
                            AdjustCalc = Val(ADJUS(I)) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                            '
                            '      Percent difference in sale price
                            '
                        Case 5
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                    End Select
                    '
                Case 4
102:
                    Select Case AdjTyp(I)
                        '
                        '      characteristic difference
                        '
                        Case 1
                            AdjustCalc = Val(ADJUS(I)) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                            '
                            '      Percent difference in sale price
                            '
                        Case 5
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                    End Select
                Case 5
103:
                    Select Case AdjTyp(I)
                        Case 1
                            ' For type 5, AdjTyp 1 and 5 read characters 2 and 3 as a number, so
                            ' "X12" against "X09" is a difference of 3 units. AdjTyp 3 and 4
                            ' compare the first character's code, the same way as the picklist
                            ' case.
                            AdjustCalc = Val(ADJUS(I)) * (Val(Strings.Mid(S_FAC(I), 2, 2)) - Val(Strings.Mid(C_FAC(J, I), 2, 2)))
                        Case 3
                            AdjustCalc = Val(ADJUS(I)) * (Asc(S_FAC(I)) - Asc(C_FAC(J, I)))
                        Case 4
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Asc(S_FAC(I)) - Asc(C_FAC(J, I)))
                        Case 5
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Val(Strings.Mid(S_FAC(I), 2, 2)) - Val(Strings.Mid(C_FAC(J, I), 2, 2)))
                    End Select
                Case 7
104:
                    Select Case AdjTyp(I)
                        '
                        '      characteristic difference
                        '
                        Case 1
                            ' Picklist entries are compared by the code of their first character.
                            ' An empty entry raises an error, and the catch returns 0.
                            AdjustCalc = Val(ADJUS(I)) * (Asc(S_FAC(I)) - Asc(C_FAC(J, I)))
                            '
                            '      Percent difference in sale price
                            '
                        Case 5
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Asc(S_FAC(I)) - Asc(C_FAC(J, I)))
                    End Select
                Case 9
105:
                    Select Case AdjTyp(I)
                        '
                        '      characteristic difference
                        '
                        Case 1
                            ' Type 9 values are compared as plain numbers through Val, the same
                            ' way as types 2 to 4.
                            AdjustCalc = Val(ADJUS(I)) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                            '
                            '      Percent difference in sale price
                            '
                        Case 5
                            AdjustCalc = Val(ADJUS(I)) / 100 * PARMV(J, 1) * (Val(S_FAC(I)) - Val(C_FAC(J, I)))
                    End Select
            End Select
            '
        Catch ex As Exception
            MsgBox("AdjustCalc rtn failed: " & ex.ToString)
            ' On failure the result is 0, so dispdata1 adds no adjustment for this factor into
            ' TOT_ADJ.
            AdjustCalc = 0
        End Try
    End Function
    '
    Sub AvgAdjSlsStats()
        Dim I As Integer
        Dim wwI As Single
        '
        Try
            '
            TotAdjSale = 0
            TotAdjSaleSq = 0
            NumSales = 0
            '
200:
            For I = 1 To 5
                ' Only comps with a positive adjusted price and a distance within MaxDist enter
                ' the statistics. ADJ_SALE must already be filled before this runs.
                If ADJ_SALE(I) > 0 And S_DIST(I) <= MaxDist Then
                    TotAdjSale = TotAdjSale + ADJ_SALE(I)
                    TotAdjSaleSq = TotAdjSaleSq + ADJ_SALE(I) ^ 2
                    NumSales = NumSales + 1
                End If
            Next
            '
201:
            ' With no qualifying sales, the mean is 0, which later forces COV to 0 and FCC to 1.
            If NumSales > 0 Then
                AvgAdjSale = TotAdjSale / NumSales
            Else
                AvgAdjSale = 0
            End If
            '
202:
            ' The n − 1 divisor needs at least two sales, so a single sale is given a deviation of
            ' 0.
            If NumSales > 1 Then
                ' This is the sample standard deviation from running sums, sqrt((Σx² −
                ' n·mean²)/(n−1)). For 100,000 and 110,000, the mean is 105,000, the numerator is
                ' 2.21e10 − 2.205e10 = 5e7, and the deviation is about 7,071.
                AvgStdDev = Math.Sqrt((TotAdjSaleSq - (NumSales * AvgAdjSale ^ 2)) / (NumSales - 1))
            Else
                AvgStdDev = 0
            End If
203:
            If AvgAdjSale > 0 Then
                ' COV is the deviation as a percentage of the mean, so 7,071 / 105,000 gives about
                ' 6.7.
                COV = 100 * AvgStdDev / AvgAdjSale
            Else
                COV = 0
            End If
            '
204:
            ' COV is copied into the Single wwI and banded: under 5 gives 1, 5 to under 10 gives
            ' 2, 10 to under 20 gives 3, and 20 or more gives 4. The example's 6.7 gives FCC 2.
            wwI = COV
            If wwI < 5 Then
                FCC = 1
            ElseIf wwI < 10 Then
                FCC = 2
            ElseIf wwI < 20 Then
                FCC = 3
            Else
                FCC = 4
            End If
            '
        Catch ex As Exception
            MsgBox("AvgAdjSlsStats rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
