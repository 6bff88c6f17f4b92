' Lays out a text screen of a subject and its comparables, and derives three value estimates from
' their sale prices. dispdata2 sets row_value, col_value and display_string and then calls
' Cmd_Display for each piece of text. While it does so, it sums AdjustCalc results per comparable
' into TOT_ADJ and builds ADJ_SALE from them. It then calls compwgt, which takes a weighted
' average of the adjusted sales, and compmkt, which sorts the enabled estimates with the adjusted
' sales and averages the middle values. The order matters: ADJ_SALE must be filled before compwgt
' runs, and WGT_ESTIM must be set before compmkt. All the routines share module-level arrays and
' the Init flag, and each one reports its own exceptions in a message box.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Interaction
Imports System.Math
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

#Region "Module Level Declarations"
#End Region

    ''' <summary>
    ''' Sets MKT_ESTIM from up to seven values: the MRA value PARMV(0, 2) and WGT_ESTIM, each when
    ''' its PARM pair is positive and the value is nonzero, plus every nonzero ADJ_SALE of comps 1
    ''' to 5 within MaxDist. It reads ADJ_SALE and WGT_ESTIM as they stand, so the caller must fill
    ''' them first.
    ''' </summary>
    Public Sub compmkt()

        Try

            Dim A As Integer
            Dim B As Integer
            Dim C As Integer
            Dim Temp As Object

            ' The one-time clear runs only while Init is not -1. dispdata2 sets Init to -1 before
            ' it calls here, so on that path MARKET keeps old values past MKT_TOT, and the sort
            ' and averages never reach them.
            If Init <> -1 Then
                For A = 1 To 10
                    MARKET(A) = 0
                Next A
                Init = -1
            End If

            ' The count must use the same tests as the fill loops below, because the sort and the
            ' Select Case trust MKT_TOT as the number of filled slots.
            MKT_TOT = 0
            For A = 1 To 5
                If ADJ_SALE(A) <> 0 And S_DIST(A) <= MaxDist Then
                    MKT_TOT = MKT_TOT + 1
                End If
            Next A


            '************    17/12/00

            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then
                If PARMV(0, 2) <> 0 Then
                    MKT_TOT = MKT_TOT + 1
                End If
            End If

            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                If WGT_ESTIM <> 0 Then
                    MKT_TOT = MKT_TOT + 1
                End If
            End If

            ' C is the next free MARKET slot. The enabled nonzero estimates take the first one
            ' or two slots and the adjusted sales follow them, as MKT_TOT counts them.
            C = 1
            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 And PARMV(0, 2) <> 0 Then
                MARKET(1) = PARMV(0, 2)
                C = C + 1
            End If

            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 And WGT_ESTIM <> 0 Then
                MARKET(C) = WGT_ESTIM
                C = C + 1
            End If

            For A = 1 To 5
                If ADJ_SALE(A) <> 0 And S_DIST(A) <= MaxDist Then
                    MARKET(C) = ADJ_SALE(A)
                    C = C + 1
                End If
            Next

            ' Shell sort in ascending order with the gap halved by integer division until it
            ' reaches 1. For seven values the gaps are 3 and then 1. The final gap-1 pass is an
            ' insertion sort, so the result is always fully sorted, and one or zero values skip
            ' the loop.
            KOUNT = MKT_TOT

            Do While KOUNT > 1

                KOUNT = KOUNT \ 2

                For A = 1 To MKT_TOT - KOUNT

                    ' Walks back through the elements KOUNT apart and swaps until a pair is in
                    ' order. The earlier elements at that gap are already sorted, so Exit For can
                    ' stop the walk there.
                    For B = A To 1 Step -KOUNT

                        If MARKET(B) > MARKET(B + KOUNT) Then

                            Temp = MARKET(B)
                            MARKET(B) = MARKET(B + KOUNT)
                            MARKET(B + KOUNT) = Temp

                        Else
                            Exit For
                        End If

                    Next B


                Next A

            Loop
            ' Takes the middle value, or the mean of the middle values, so the highest and lowest
            ' are dropped. For seven sorted values 100, 110, 120, 130, 140, 150 and 160 the result
            ' is (120 + 130 + 140) / 3 = 130. When MKT_TOT is 0 no case matches and MKT_ESTIM
            ' keeps its previous value.
            Select Case MKT_TOT
                Case 7
                    MKT_ESTIM = (MARKET(3) + MARKET(4) + MARKET(5)) / 3
                Case 6
                    MKT_ESTIM = (MARKET(3) + MARKET(4)) / 2
                Case 5
                    MKT_ESTIM = MARKET(3)
                Case 4
                    MKT_ESTIM = (MARKET(2) + MARKET(3)) / 2
                Case 3
                    MKT_ESTIM = MARKET(2)
                Case 2
                    MKT_ESTIM = (MARKET(1) + MARKET(2)) / 2
                Case 1
                    MKT_ESTIM = MARKET(1)
            End Select


        Catch err As Exception
            ' A failure leaves MKT_ESTIM as it was; dispdata2 goes on and displays it.
            MsgBox("compmkt rtn failed: " & err.ToString)
        End Try

    End Sub



    ''' <summary>
    ''' Rounds A to the nearest multiple of 10 ^ B, with halves rounded away from zero. For 12355
    ''' with B = 2, 123.55 + 0.5 = 124.05 fixes to 124, which gives 12400. For -12355 the sign flips
    ''' the 0.5, giving -12400.
    ''' </summary>
    Public Function RND100(ByVal A As Single, ByVal B As Integer) As Single

        Try

            RND100 = Fix(A / 10 ^ B + 0.5 * Sign(A)) * 10 ^ B

        Catch err As Exception
            ' After an exception the function returns the Single default of 0.
            MsgBox("RND100! rtn failed: " & err.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Sets WGT_ESTIM to a weighted average of ADJ_SALE over comps 1 to 5 that have a nonzero sale
    ''' price PARMV(A, 1) and lie within MaxDist. The weights are normalised by TOT_WGT so that they
    ''' sum to 1.
    ''' </summary>
    Public Sub compwgt()

        Try

            Dim A As Integer

            If Init <> -1 Then
                For A = 1 To 5
                    WEIGHT(A) = 0
                Next A
                Init = -1
            End If


            ' The weights are cleared on every call, so a comp that no longer qualifies carries no
            ' weight from an earlier call.
            For A = 1 To 5
                WEIGHT(A) = 0
            Next

            TOT_WGT = 0
            For A = 1 To 5
                If PARMV(A, 1) <> 0 And S_DIST(A) <= MaxDist Then
                    ' Division binds before subtraction, so the third term is 2 * MaxDist minus
                    ' the gross adjustment as a fraction of the sale. With MaxDist 1000, distance
                    ' 500, sale 100000 and ADJ_SALE 110000, the fraction is 0.1. The denominator
                    ' is then 250000 + 250000 + 1999.9 ^ 2, about 4499600. A larger distance
                    ' always lowers the weight.
                    WEIGHT(A) = 1 / ((MaxDist / 2) ^ 2 + S_DIST(A) ^ 2 + (2 * MaxDist - Abs(ADJ_SALE(A) - PARMV(A, 1)) / PARMV(A, 1)) ^ 2)
                    TOT_WGT = TOT_WGT + WEIGHT(A)
                End If
            Next

            WGT_ESTIM = 0
            For A = 1 To 5
                ' The TOT_WGT check prevents division by zero. When no comp qualifies, WGT_ESTIM
                ' stays 0, and compmkt then leaves it out of its count.
                If PARMV(A, 1) <> 0 And TOT_WGT <> 0 And S_DIST(A) <= MaxDist Then
                    WGT_ESTIM = WGT_ESTIM + ((WEIGHT(A) / TOT_WGT) * ADJ_SALE(A))
                End If
            Next

        Catch err As Exception
            MsgBox("compwgt rtn failed: " & err.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the whole screen for the current record: headers, parcel IDs, factor rows, totals,
    ''' adjusted sales, the enabled estimates and comps 5 to 10. It also recomputes TOT_ADJ,
    ''' ADJ_SALE, WGT_ESTIM and MKT_ESTIM, which later code reads.
    ''' </summary>
    Public Sub dispdata2()

        Dim A As Integer
        Dim B As Integer
        Dim C As Integer

        Try
100:
            ' Setting Init here means compwgt and compmkt skip their one-time clears when they are
            ' called below.
            If Init <> -1 Then
                Init = -1
            End If

            Clear_Disp_Lines()

            row_value = 1
            col_value = 2
            display_string = "COMP2"
            Cmd_Display()

            row_value = 1
            ' Centres HEAD1 on 80 columns. A 20-character heading starts at column 40 - 10 = 30.
            col_value = 40 - Len(HEAD1) \ 2
            display_string = HEAD1
            Cmd_Display()

101:
            row_value = 2
            col_value = 1
            display_string = "Factor"
            Cmd_Display()

            col_value = 15
            display_string = "Subject"
            Cmd_Display()

            For B = 1 To 4
                If S_DIST(B) <= MaxDist And B <= NO_COMP Then
                    ' Comp headers sit at columns 29, 43, 57 and 71, which is 14 columns apart.
                    col_value = 14 * B + 15
                    display_string = "Comp. " & B
                    Cmd_Display()
                ElseIf S_DIST(B) < 9.95E+9 Then
                    col_value = 14 * B + 15
                    display_string = "Comp. " & B
                End If
            Next B

            ' The totals must start at zero because every qualifying factor below adds to them for
            ' all five comps.
            For B = 1 To 5
                TOT_ADJ(B) = 0
            Next B

102:
            row_value = 3
            col_value = 1
            display_string = "Parcel ID:"
            Cmd_Display()

            For A = 0 To 4
                ' Columns fall at 13, 27, 41, 55 and 69, with A = 0 as the subject. And binds
                ' tighter than Or, so the subject always passes the first test.
                C = 14 * A + 13
                If A = 0 Or S_DIST(A) <= MaxDist And A <= NO_COMP Then
                    row_value = 3
                    col_value = C
                    temp_string = My.Forms.Form1.rtn.WipeOut(PCL_ID(A))
                    ' The ID is split after SplitChar characters: the first part goes on row 3 and
                    ' up to 12 more characters go on row 4.
                    display_string = Microsoft.VisualBasic.Left(temp_string, SplitChar)
                    Cmd_Display()
                    row_value = 4
                    col_value = C
                    display_string = Mid(temp_string, SplitChar + 1, 12)
                    Cmd_Display()
                ElseIf S_DIST(A) < 9.95E+9 Then
                    row_value = 3
                    col_value = C
                    temp_string = My.Forms.Form1.rtn.WipeOut(PCL_ID(A))
                    display_string = Microsoft.VisualBasic.Left(temp_string, SplitChar)
                    Cmd_Display()
                    row_value = 4
                    col_value = C
                    display_string = Mid(temp_string, SplitChar + 1, 12)
                    Cmd_Display()
                End If
            Next A

103:
            CRTLine = 5
            MaxItems = 5

            ' When the LVD Frame line takes row 5, factor rows start one row lower and one fewer
            ' is shown, so they still end on row 9, above the distance row at 10.
            If Val(PARM(7)) > 0 And Val(PARM(14)) > 0 Then
                row_value = CRTLine
                col_value = 1
                display_string = "LVD Frame:"
                Cmd_Display()
                CRTLine = 6
                MaxItems = 4
            End If

104:
            ItemsProcessed = 0
            ' Only factors with a positive C_CARD and a nonempty subject value are used. Their
            ' adjustments reach TOT_ADJ for all five comps even when the line is not shown,
            ' because of the MaxItems limit or ScrnFac.
            For A = 1 To 48
                If Val(C_CARD(A)) > 0 And Len(S_FAC(A)) > 0 Then

                    ' The label takes 11 characters plus a space, so values start at column 13.
                    ' Each value then takes 12 characters plus 2 spaces, which lines them up with
                    ' the parcel-ID columns.
                    If ItemsProcessed < MaxItems And ScrnFac(A) Then
                        row_value = CRTLine
                        col_value = 1
                        display_string = LSet(C_FNAM(A), 11) & " "
                    End If

                    ' The type chooses only how the values are shown: types 2, 3, 4 and 9 through
                    ' the C_MSK mask, 1 through WipeOut, and 5 to 8 as raw text. A type outside 0
                    ' to 9 adds no adjustment at all.
                    Select Case C_TYPE(A)
                        Case 0
105:
                            ' Type 0 adds adjustments but shows no subject or comp value, only the
                            ' label.
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                            Next B
106:
                        Case 1
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                ' Type 1 passes the text through WipeOut before padding it to 12
                                ' characters.
                                display_string = display_string & LSet(My.Forms.Form1.rtn.WipeOut(S_FAC(A)), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(My.Forms.Form1.rtn.WipeOut(C_FAC(B, A)), 12) & "  "
                                End If
                            Next B
107:
                        Case 2
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                ' Numeric types are parsed with Val and then formatted with the
                                ' factor's own mask. Text that Val cannot read shows as a
                                ' formatted 0.
                                display_string = display_string & LSet(Format(Val(S_FAC(A)), C_MSK(A)), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(Format(Val(C_FAC(B, A)), C_MSK(A)), 12) & "  "
                                End If
                            Next B
108:
                        Case 3
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                display_string = display_string & LSet(Format(Val(S_FAC(A)), C_MSK(A)), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(Format(Val(C_FAC(B, A)), C_MSK(A)), 12) & "  "
                                End If
                            Next B
109:
                        Case 4
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                display_string = display_string & LSet(Format(Val(S_FAC(A)), C_MSK(A)), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(Format(Val(C_FAC(B, A)), C_MSK(A)), 12) & "  "
                                End If
                            Next B
110:
                        Case 5
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                ' Types 5 to 8 show the stored text unchanged, padded to 12
                                ' characters.
                                display_string = display_string & LSet(S_FAC(A), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(C_FAC(B, A), 12) & "  "
                                End If
                            Next B
111:
                        Case 6, 8
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                display_string = display_string & LSet(S_FAC(A), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(C_FAC(B, A), 12) & "  "
                                End If
                            Next B
112:
                        Case 7
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                display_string = display_string & LSet(S_FAC(A), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(C_FAC(B, A), 12) & "  "
                                End If
                            Next B
113:
                        Case 9
                            If ItemsProcessed < MaxItems And ScrnFac(A) Then
                                display_string = display_string & LSet(Format(Val(S_FAC(A)), C_MSK(A)), 12) & "  "
                            End If
                            For B = 1 To 5
                                ADJUSTMENT = AdjustCalc(B, A)
                                TOT_ADJ(B) = TOT_ADJ(B) + ADJUSTMENT
                                If S_DIST(B) <= MaxDist And B <= NO_COMP And ItemsProcessed < MaxItems And ScrnFac(A) Then
                                    display_string = display_string & LSet(Format(Val(C_FAC(B, A)), C_MSK(A)), 12) & "  "
                                End If
                            Next B
                    End Select

                    ' The row and the count advance only for lines actually shown, so at most
                    ' MaxItems factor rows are drawn.
                    If ItemsProcessed < MaxItems And ScrnFac(A) Then
                        CRTLine = CRTLine + 1
                        ItemsProcessed = ItemsProcessed + 1
                    End If

                End If
                Cmd_Display()
            Next A

            Offset = 15

114:
            row_value = 10
            col_value = 1
            ' Labels are padded to 24 characters and each comp takes a right-aligned field 14
            ' wide.
            display_string = LSet("Comp. Distance:", 24)
            For B = 1 To 4
                If S_DIST(B) <= MaxDist And B <= NO_COMP Then
                    display_string &= RSet(Format(S_DIST(B), "##,###,##0"), 14)
                ElseIf S_DIST(B) < 9.95E+9 Then
                    display_string &= RSet(Format(S_DIST(B), "##,###,##0"), 14)
                End If
            Next B
            Cmd_Display()

115:
            row_value = 11
            col_value = 1
            display_string = LSet("Sale Price:", 24)
            For B = 1 To 4
                If S_DIST(B) <= MaxDist And B <= NO_COMP Then
                    display_string &= RSet(Format(PARMV(B, 1), "##,###,##0"), 14)
                End If
            Next B
            Cmd_Display()

116:
            row_value = 12
            col_value = 1
            display_string = LSet("Total Adjustments:", 24)
            For B = 1 To 4
                If S_DIST(B) <= MaxDist And B <= NO_COMP Then
                    display_string &= RSet(Format(TOT_ADJ(B), "##,###,##0"), 14)
                End If
            Next B
            Cmd_Display()

117:
            row_value = 13
            col_value = 1
            display_string = LSet("Adjusted Sale Price:", 24)
            For B = 1 To 5
                ' Adjusts each sale by the MRA difference and the factor total, then floors the
                ' result at 0. A sale of 200000, with a subject MRA of 210000, a comp MRA of
                ' 190000 and TOT_ADJ of -5000, gives 215000. All five comps are computed whether
                ' shown or not, because compwgt and compmkt read them.
                ADJ_SALE(B) = PARMV(B, 1) + (PARMV(0, 2) - PARMV(B, 2)) + TOT_ADJ(B)
                If ADJ_SALE(B) < 0 Then
                    ADJ_SALE(B) = 0
                End If
                If S_DIST(B) <= MaxDist And B <= NO_COMP And B <= 4 Then
                    ' Adjusted sales are shown rounded to tens (B = 1), while the estimates below
                    ' are rounded to hundreds.
                    display_string &= RSet(Format(RND100(ADJ_SALE(B), 1), "##,###,##0"), 14)
                End If
            Next B
            Cmd_Display()

118:
            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then
                row_value = 14
                col_value = 1
                display_string = LSet("MRA Estimate:", 13)
                ' The 13-character label plus the 11-wide subject value fill the same 24 columns
                ' as the other labels.
                display_string &= RSet(Format(RND100(PARMV(0, 2), 2), "##,###,##0"), 11)
                For B = 1 To 4
                    If S_DIST(B) <= MaxDist And B <= NO_COMP Then
                        display_string &= RSet(Format(RND100(PARMV(B, 2), 2), "##,###,##0"), 14)
                    End If
                Next B
            End If
            Cmd_Display()

119:
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                row_value = 15
                col_value = 1
                ' compwgt must run after the ADJ_SALE loop above. Its result is also what compmkt
                ' reads under this same PARM(6) and PARM(13) test.
                compwgt()
                display_string = LSet("Wtd Estimate:", 13)
                display_string &= RSet(Format(RND100(WGT_ESTIM, 2), "##,###,##0"), 11)
            End If
            Cmd_Display()

120:
            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                row_value = 16
                col_value = 1
                ' compmkt runs after compwgt, so WGT_ESTIM is current whenever compmkt includes
                ' it.
                compmkt()
                display_string = LSet("Mkt Estimate:", 13)
                display_string &= RSet(Format(RND100(MKT_ESTIM, 2), "##,###,##0"), 11)
            End If
            Cmd_Display()

121:
            ' FCC is shown after the AvgAdjSlsStats call, at column 29 of row 16, beside the
            ' market estimate.
            AvgAdjSlsStats()
            row_value = 16
            col_value = 29
            display_string = "F.C.C.: " & FCC
            Cmd_Display()

122:
            ' The fifth comp has no grid column, so its ID and distance go on row 17, with the
            ' distance at column 59.
            If S_DIST(5) < 9.95E+9 Then
                row_value = 17
                col_value = 1
                display_string = " 5th Comp.ID: " & My.Forms.Form1.rtn.WipeOut(PCL_ID(5))
                Cmd_Display()
                row_value = 17
                col_value = 59
                display_string = "  Distance: " & RSet(Format(S_DIST(5), "##,###,##0"), 10)
                Cmd_Display()
                ' The sale, adjustment and adjusted price on row 18 depend only on MaxDist, not on
                ' NO_COMP.
                If S_DIST(5) <= MaxDist Then
                    row_value = 18
                    col_value = 19
                    display_string = "Sale: " & RSet(Format(PARMV(5, 1), "##,###,##0"), 10)
                    display_string = display_string & "     Adjmt: " & RSet(Format(TOT_ADJ(5), "##,###,##0"), 10)
                    display_string = display_string & "     Adj. SP: " & RSet(Format(RND100(ADJ_SALE(5), 1), "##,###,##0"), 10)
                    Cmd_Display()
                End If
            End If

123:
            For B = 6 To 10
                If S_DIST(B) < 9.95E+9 Then
                    ' Comps 6 to 10 land on rows 19 to 23 and show only their ID and distance.
                    row_value = B + 13
                    col_value = 1
                    display_string = RSet(Format(B, "#0"), 2) & "th Comp.ID: " & My.Forms.Form1.rtn.WipeOut(PCL_ID(B))
                    Cmd_Display()
                    row_value = B + 13
                    col_value = 59
                    display_string = "  Distance: " & RSet(Format(S_DIST(B), "##,###,##0"), 10)
                    Cmd_Display()
                End If
            Next B

124:
            row_value = 24
            col_value = 1
            ' The record number is shown counting from 1, and trailing spaces overwrite text left
            ' from a longer earlier line.
            display_string = "Rec: " & LSet(CStr(NO_REC + 1), 8)
            display_string = display_string & "   Parcel: " & LSet(PCL_ID(0), 20)
            display_string &= Space(20)
            Cmd_Display()

        Catch err As Exception
            MsgBox("dispdata2 rtn failed: " & err.ToString)
        End Try

    End Sub

End Class
