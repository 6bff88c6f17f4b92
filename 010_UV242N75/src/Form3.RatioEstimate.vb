' Draws a text screen comparing a subject parcel with up to five comparables, and computes the
' ratio statistics it shows. dispdata3 places each piece of text by setting the shared row_value,
' col_value and display_string fields and then calling Cmd_Display, so all three must be set
' before each call. While listing the factor rows it adds AdjustCalc results into TOT_ADJ for the
' comparables. It then derives ADJ_SALE from the sale price, the PARMV(.,2) difference and those
' totals. It calls compwgt, compmkt, AvgAdjSlsStats and RatioEstStats in that order before
' printing their results, and RatioEstStats reads ADJ_SALE and MKT_ESTIM, so it depends on that
' earlier work. Throughout, S_DIST compared against MaxDist, together with NO_COMP, decides which
' comparables appear.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Public Sub dispdata3()

        Dim comp_cntr As Integer
        Dim SCR_CNT As Integer
        Dim scrn_pos As Integer
        Dim ErrLocation As Integer

        Try
            ErrLocation = 100

            '   see if the ESTIMATE variable is currently empty, and re-initialize COMP Cat accordingly
            If Not Init Then
                Init = -1 'True
            End If


            '   wipeout display lines
            Clear_Disp_Lines()

            row_value = 1
            col_value = 2
            display_string = "COMP3"
            Cmd_Display()


            row_value = 1
            ' Centres HEAD1 around column 40 using integer division; a 21-character heading gives
            ' 21 \ 2 = 10, so it starts at column 30.
            col_value = 40 - Len(HEAD1) \ 2
            display_string = HEAD1
            Cmd_Display()

            ErrLocation = 101

            row_value = 2
            col_value = 1
            display_string = "Factor"
            Cmd_Display()

            col_value = 15
            display_string = "Subject"
            Cmd_Display()
            ' Column headers are drawn for comparables 1 to 4 only; a comparable gets one when it
            ' lies within MaxDist and its number does not exceed NO_COMP.
            For comp_cntr = 1 To 4
                If S_DIST(comp_cntr) <= MaxDist And _
                      comp_cntr <= NO_COMP Then

                    ' Headers sit 14 columns apart: comparable 1 at column 29, 2 at 43, 3 at 57
                    ' and 4 at 71, after the Subject label at 15.
                    col_value = 14 * comp_cntr + 15
                    display_string = "Comp. " & comp_cntr
                    Cmd_Display()


                ElseIf S_DIST(comp_cntr) < 9950000000.0 Then

                    col_value = 14 * comp_cntr + 15
                    display_string = "Comp. " & comp_cntr

                End If
            Next

            'clear array of total adjustments
            For comp_cntr = 1 To 5
                ' TOT_ADJ is summed with + for all five comparables in the factor loop below, so
                ' it must be zeroed on every call or the previous record's adjustments would carry
                ' over.
                TOT_ADJ(comp_cntr) = 0
            Next comp_cntr

            ErrLocation = 102

            row_value = 3
            col_value = 1
            display_string = "Parcel ID:"
            Cmd_Display()

            ' Index 0 is the subject and is always shown; comparables 1 to 4 are shown when within
            ' MaxDist and NO_COMP, or otherwise when their S_DIST is still below the 9950000000.0
            ' cut-off.
            For comp_cntr = 0 To 4
                ' Each ID column starts two columns left of its header: subject at 13, comparable
                ' 1 at 27, 2 at 41, and so on, in line with the 12-character factor name cell used
                ' on the factor rows.
                scrn_pos = 14 * comp_cntr + 13
                If comp_cntr = 0 Or _
                                (S_DIST(comp_cntr) <= MaxDist And comp_cntr <= NO_COMP) Then

                    row_value = 3
                    col_value = scrn_pos
                    temp_string = Form1.rtn.WipeOut(PCL_ID(comp_cntr))
                    ' The cleaned ID is split over two rows: the first SplitChar characters on row
                    ' 3 and up to 12 following characters on row 4; with SplitChar of 6, an ID of
                    ' ABCDEFGHIJ shows ABCDEF above GHIJ.
                    display_string = Strings.Left(temp_string, SplitChar)
                    Cmd_Display()

                    row_value = 4
                    col_value = scrn_pos
                    display_string = Strings.Mid(temp_string, SplitChar + 1, 12)
                    Cmd_Display()


                ElseIf S_DIST(comp_cntr) < 9950000000.0 Then

                    row_value = 3
                    col_value = scrn_pos
                    temp_string = Form1.rtn.WipeOut(PCL_ID(comp_cntr))
                    display_string = Strings.Left(temp_string, SplitChar)
                    Cmd_Display()

                    row_value = 4
                    col_value = scrn_pos
                    display_string = Strings.Mid(temp_string, SplitChar + 1, 12)
                    Cmd_Display()


                End If
            Next comp_cntr

            ErrLocation = 103

            ' Factor rows start at row 5 with room for seven; when PARM(7) and PARM(14) enable the
            ' LVD Frame row, that row takes row 5 and the factors get rows 6 to 11 instead, so
            ' either way the last factor row is 11, just above the distance row at 12.
            CRTLine = 5
            MaxItems = 7
            If Val(PARM(7)) > 0 And Val(PARM(14)) > 0 Then
                row_value = CRTLine
                col_value = 1
                display_string = "LVD Frame:"
                Cmd_Display()

                For comp_cntr = 0 To 4
                    If comp_cntr = 0 Or _
                                        (S_DIST(comp_cntr) <= MaxDist And comp_cntr <= NO_COMP) Then


                    ElseIf S_DIST(comp_cntr) < 9950000000.0 Then


                    End If
                Next comp_cntr
                CRTLine = 6
                MaxItems = 6
            End If


            ErrLocation = 104

            ItemsProcessed = 0

            ' Scans all 48 factor slots; a slot counts only when C_CARD is positive and the
            ' subject has text in S_FAC. ItemsProcessed limits how many rows are drawn, but not
            ' how many slots are summed into TOT_ADJ.
            For SCR_CNT = 1 To 48
                If Val(C_CARD(SCR_CNT)) > 0 And _
                    Len(S_FAC(SCR_CNT)) > 0 Then

                    ' A row is built only while fewer than MaxItems rows have been drawn and
                    ' ScrnFac marks the factor for the screen; each branch below repeats this
                    ' test, so drawing and adjusting are decided separately.
                    If ItemsProcessed < MaxItems And _
                        ScrnFac(SCR_CNT) Then

                        row_value = CRTLine
                        col_value = 1
                        ' The name is padded to 11 characters plus a space, so the subject value
                        ' that follows starts at column 13, in line with the subject parcel ID.
                        display_string = LSet(C_FNAM(SCR_CNT), 11) & " "
                    End If

                    ' C_TYPE picks how values are shown: type 1 cleans text with WipeOut, types 2,
                    ' 3, 4 and 9 format Val of the text with the mask in C_MSK, types 5 to 8 show
                    ' the raw text, and type 0 shows no values. Each of types 0 to 9 adds
                    ' AdjustCalc for comparables 1 to 5 into TOT_ADJ whatever the distance or
                    ' display state; any other type adds nothing.
                    Select Case C_TYPE(SCR_CNT)
                        Case 0
                            'Screen for Functionality: 
                            ErrLocation = 105

                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                If Val(C_CARD(SCR_CNT)) = 1 Then


                                End If
                            End If

                            ' Runs even when the row is hidden or a comparable is out of range, so
                            ' the totals include every qualifying factor of this type, not only
                            ' the displayed ones.
                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    If Val(C_CARD(SCR_CNT)) = 1 Then


                                    End If
                                End If
                            Next comp_cntr

                            ErrLocation = 106

                        Case 1
                            'Screen for Alpha Change: LSet Format 
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                ' Every value cell is padded to 12 characters and followed by two
                                ' spaces, giving the 14-column pitch used by the headers and
                                ' parcel IDs.
                                display_string = display_string & LSet(Form1.rtn.WipeOut(S_FAC(SCR_CNT)), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    ' Comparable values are appended only for comparables within
                                    ' MaxDist and NO_COMP; a skipped comparable leaves no gap, so
                                    ' later values move one 14-column slot left.
                                    display_string = display_string & LSet(Form1.rtn.WipeOut(C_FAC(comp_cntr, SCR_CNT)), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 107

                        Case 2
                            'Screen for Numeric Change: Integer format 
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                ' Val turns the text into a number before Format applies C_MSK, so
                                ' text that does not start with a number is shown as the mask's
                                ' rendering of zero.
                                display_string = display_string & LSet(Format(Val(S_FAC(SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(Format(Val(C_FAC(comp_cntr, SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 108

                        Case 3
                            'Screen for Subtractions: Don't care
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(Format(Val(S_FAC(SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(Format(Val(C_FAC(comp_cntr, SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 109

                        Case 4
                            'Screen for Divisions: Time Adjustment

                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(Format(Val(S_FAC(SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(Format(Val(C_FAC(comp_cntr, SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 110

                        Case 5
                            'Screen for Maximum Acres:  leave data as is
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(S_FAC(SCR_CNT), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(C_FAC(comp_cntr, SCR_CNT), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 111

                        Case 6, 8
                            'Discount Applicability Lot/Bldg/Misc/OB
                            'Homesite/Undivided Interest Value
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(S_FAC(SCR_CNT), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(C_FAC(comp_cntr, SCR_CNT), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 112

                        Case 7
                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(S_FAC(SCR_CNT), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(C_FAC(comp_cntr, SCR_CNT), 12) & "  "
                                End If
                            Next comp_cntr

                            ErrLocation = 113

                        Case 9
                            'Screen for Numeric Change with Mask for Distance
                            'Note:  the #, ,#,,# masks have been used to achieve
                            'some special formatting of the data  These are not
                            '"real" masks for data entry.

                            If ItemsProcessed < MaxItems And _
                                ScrnFac(SCR_CNT) Then

                                display_string = display_string & LSet(Format(Val(S_FAC(SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                            End If

                            For comp_cntr = 1 To 5
                                ADJUSTMENT = AdjustCalc(comp_cntr, SCR_CNT)
                                TOT_ADJ(comp_cntr) = TOT_ADJ(comp_cntr) + ADJUSTMENT

                                If S_DIST(comp_cntr) <= MaxDist And _
                                                        comp_cntr <= NO_COMP And _
                                                        ItemsProcessed < MaxItems And _
                                                        ScrnFac(SCR_CNT) Then

                                    display_string = display_string & LSet(Format(Val(C_FAC(comp_cntr, SCR_CNT)), C_MSK(SCR_CNT)), 12) & "  "
                                End If
                            Next comp_cntr

                    End Select

                    ' Row and count advance only for rows actually built, which keeps hidden
                    ' factors from using up one of the MaxItems lines.
                    If ItemsProcessed < MaxItems And _
                        ScrnFac(SCR_CNT) Then

                        CRTLine = CRTLine + 1
                        ItemsProcessed = ItemsProcessed + 1
                    End If

                End If
                Cmd_Display()
            Next SCR_CNT

            ' Offset is the column where single subject figures are placed in the estimate rows
            ' below.
            Offset = 15
            ErrLocation = 114

            row_value = 12
            col_value = 1
            ' Summary rows use a 24-character label followed by a right-aligned 14-character cell
            ' per comparable, so comparable 1 fills columns 25 to 38. Distance also lists
            ' comparables beyond MaxDist whose S_DIST is below the cut-off, while the sale and
            ' adjustment rows list only those within MaxDist and NO_COMP.
            display_string = LSet("Comp. Distance:", 24)

            For comp_cntr = 1 To 4
                If S_DIST(comp_cntr) <= MaxDist And _
                                      comp_cntr <= NO_COMP Then
                    display_string = display_string & RSet(Format(S_DIST(comp_cntr), "##,###,##0"), 14)

                ElseIf S_DIST(comp_cntr) < 9950000000.0 Then
                    display_string = display_string & RSet(Format(S_DIST(comp_cntr), "##,###,##0"), 14)
                End If
            Next comp_cntr
            Cmd_Display()

            ErrLocation = 115

            row_value = 13
            col_value = 1
            display_string = LSet("Sale Price:", 24)
            For comp_cntr = 1 To 4
                If S_DIST(comp_cntr) <= MaxDist And _
                        comp_cntr <= NO_COMP Then

                    display_string = display_string & RSet(Format(PARMV(comp_cntr, 1), "##,###,##0"), 14)
                End If
            Next comp_cntr
            Cmd_Display()

            ErrLocation = 116

            row_value = 14
            col_value = 1
            display_string = LSet("Total Adjustments:", 24)
            For comp_cntr = 1 To 4
                If S_DIST(comp_cntr) <= MaxDist And _
                                   comp_cntr <= NO_COMP Then

                    display_string = display_string & RSet(Format(TOT_ADJ(comp_cntr), "##,###,##0"), 14)
                End If
            Next comp_cntr
            Cmd_Display()

            ErrLocation = 117

            row_value = 15
            col_value = 1
            display_string = LSet("Adjusted Sale Price:", 24)
            For comp_cntr = 1 To 5
                ' Adjusted sale = sale price + (subject PARMV(0,2) - comparable PARMV(c,2)) +
                ' total adjustments; for example 200,000 + (180,000 - 170,000) + 5,000 = 215,000.
                ' It is computed for all five comparables because comparable 5 is shown separately
                ' below and RatioEstStats reads every entry.
                ADJ_SALE(comp_cntr) = PARMV(comp_cntr, 1) + (PARMV(0, 2) - PARMV(comp_cntr, 2)) + TOT_ADJ(comp_cntr)
                ' Negative results are floored at zero; RatioEstStats then gives that comparable a
                ' ratio of 0 and leaves it out of the statistics.
                If ADJ_SALE(comp_cntr) < 0 Then ADJ_SALE(comp_cntr) = 0
                ' Only comparables 1 to 4 fit this row; the fifth is reported on rows 22 and 23.
                If S_DIST(comp_cntr) <= MaxDist And _
                        comp_cntr <= NO_COMP And comp_cntr <= 4 Then

                    display_string = display_string & RSet(Format(RND100(ADJ_SALE(comp_cntr), 1), "##,###,##0"), 14)

                End If
            Next comp_cntr
            Cmd_Display()

            ErrLocation = 118

            ' The same PARM(6) and PARM(13) test gates the Wtd Estimate row further down, so
            ' WGT_ESTIM is shown only when it was computed in this pass.
            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                compwgt() 'calculate weighted estimate
            End If

            ErrLocation = 119

            ' compmkt must run before RatioEstStats, which divides MKT_ESTIM by each adjusted sale
            ' when PARM(24) starts with MKT; if PARM(5) or PARM(12) is not positive, compmkt is
            ' skipped and MKT_ESTIM keeps whatever value it held.
            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                compmkt() 'calculate mkt estimate
            End If

            ErrLocation = 120

            AvgAdjSlsStats() 'calculate avg and stdv

            ErrLocation = 121

            ' RatioEstStats fills RatioEst, AvgRatioEst, RatioStdDev and StdDevAbout1, which rows
            ' 16 and 20 print, so it must run before them.
            RatioEstStats() 'calculate ratio estimates and their statistics

            ErrLocation = 122

            'display estimates and calculation statistics

            row_value = 16
            col_value = 1
            ' The label takes the first three characters of PARM(24), the same text RatioEstStats
            ' compares with MKT to choose the numerator.
            display_string = "Ratio with " & Strings.Left(PARM(24), 3) & " Estimate:"
            For comp_cntr = 1 To 5
                If S_DIST(comp_cntr) <= MaxDist And _
                        comp_cntr <= NO_COMP Then

                    ' Unlike the rows above, this loop goes to 5, so a fifth ratio is appended
                    ' when comparable 5 is within MaxDist and NO_COMP is at least 5.
                    display_string = display_string & RSet(Format(RatioEst(comp_cntr), "0.00000"), 14)

                End If
            Next comp_cntr
            Cmd_Display()

            ErrLocation = 123

            If Val(PARM(3)) > 0 And Val(PARM(10)) > 0 Then
                row_value = 17
                col_value = 1
                display_string = "MRA Estimate:"
                Cmd_Display()

                col_value = Offset
                ' The subject figure is drawn at column Offset first; the comparables are then
                ' appended to the same string and the whole line is redrawn from that column.
                display_string = RSet(Format(RND100(PARMV(0, 2), 2), "##,###,##0"), 10)
                Cmd_Display()

                For comp_cntr = 1 To 4
                    If S_DIST(comp_cntr) <= MaxDist And _
                            comp_cntr <= NO_COMP Then

                        display_string = display_string & RSet(Format(RND100(PARMV(comp_cntr, 2), 2), "##,###,##0"), 14)

                    End If
                Next comp_cntr
                Cmd_Display()
            End If

            ErrLocation = 124

            If Val(PARM(6)) > 0 And Val(PARM(13)) > 0 Then
                row_value = 18
                col_value = 1
                display_string = "Wtd Estimate:"
                Cmd_Display()

                col_value = Offset
                display_string = RSet(Format(RND100(WGT_ESTIM, 2), "##,###,##0"), 10)
                Cmd_Display()
            End If

            ErrLocation = 125

            row_value = 19
            col_value = 1
            display_string = "Avg. Adj. Sale Price: " & RSet(Format(AvgAdjSale, "##,###,##0"), 10)

            Cmd_Display()
            col_value = 35
            display_string = "Std.Dev.:"
            ' The mask switches on size so the value fits the 10-character cell: above 9999 two
            ' decimals are kept (12345.678 shows as 12345.68), otherwise five (0.0321 shows as
            ' 0.03210).
            If AvgStdDev > 9999 Then
                display_string = display_string & RSet((Format(AvgStdDev, "######0.00")), 10)
            Else
                display_string = display_string & RSet(Format(AvgStdDev, "###0.00000"), 10)
            End If
            Cmd_Display()
            col_value = 64
            display_string = "C.O.V.: " & RSet(Format(COV, "##0.00"), 6)
            Cmd_Display()

            ErrLocation = 126

            row_value = 20
            col_value = 1
            display_string = "Avg " & Strings.Left(PARM(24), 3) & " ratio to ASP:  " & RSet(Format(AvgRatioEst, "##0.00000"), 9)
            Cmd_Display()

            col_value = 35
            display_string = "Std.Dev.:"
            If RatioStdDev > 9999 Then
                display_string = display_string & RSet(Format(RatioStdDev, "######0.00"), 10)
            Else
                display_string = display_string & RSet(Format(RatioStdDev, "###0.00000"), 10)
            End If
            Cmd_Display()

            col_value = 56
            display_string = "StDev. about 1:"
            If StdDevAbout1 > 9999 Then
                display_string = display_string & RSet((Format(StdDevAbout1, "######0.00")), 10)
            Else
                display_string = display_string & RSet(Format(StdDevAbout1, "###0.00000"), 10)
            End If
            Cmd_Display()

            ErrLocation = 127

            If Val(PARM(5)) > 0 And Val(PARM(12)) > 0 Then
                row_value = 21
                col_value = 1
                display_string = "Mkt Estimate:"
                Cmd_Display()

                col_value = Offset
                display_string = RSet(Format(RND100(MKT_ESTIM, 2), "##,###,##0"), 10)

                Cmd_Display()
            End If

            ' F.C.C. is drawn on row 21 whether or not the Mkt Estimate row was drawn, at a column
            ' to the right of it.
            row_value = 21
            col_value = 37
            display_string = "F.C.C.:   " & FCC
            Cmd_Display()

            ErrLocation = 128

            ' The fifth comparable gets its own lines whenever its distance is below the cut-off;
            ' its sale figures appear only when it is within MaxDist, with no NO_COMP test here.
            If S_DIST(5) < 9950000000.0 Then
                row_value = 22
                col_value = 1
                display_string = "5th Comp. ID: " & Form1.rtn.WipeOut(PCL_ID(5))
                Cmd_Display()

                If Val(PARM(7)) > 0 And _
                            Val(PARM(14)) > 0 Then


                End If

                row_value = 22
                col_value = 59
                display_string = "  Distance: " & RSet(Format(S_DIST(5), "##,###,##0"), 10)
                Cmd_Display()


                If S_DIST(5) <= MaxDist Then
                    row_value = 23
                    col_value = 19
                    display_string = "Sale: " & RSet(Format(PARMV(5, 1), "##,###,##0"), 10)
                    display_string = display_string & "     Adjmt: " & RSet(Format(TOT_ADJ(5), "##,###,##0"), 10)
                    display_string = display_string & "     Adj. SP: " & RSet(Format(RND100(ADJ_SALE(5), 1), "##,###,##0"), 10)
                    Cmd_Display()

                End If

            End If

            ErrLocation = 129

            row_value = 24
            col_value = 1
            ' NO_REC is shown plus one, so a value of 0 reads Rec: 1; the trailing 20 spaces pad
            ' the line.
            display_string = "Rec: " & LSet(CStr(NO_REC + 1), 8)
            display_string = display_string & "   Parcel: " & LSet(PCL_ID(0), 20)
            display_string = display_string & Space(20)
            Cmd_Display()

        Catch ex As Exception
            ' Any exception stops drawing at that point and reports the full exception text; rows
            ' after the failing step are not drawn.
            MsgBox("dispdata3 rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Computes a ratio for each of comparables 1 to 5, then the mean, sample standard deviation
    ''' and root-mean-square spread about 1 of the usable ratios, storing them in shared fields for
    ''' dispdata3 to print.
    ''' </summary>
    Public Sub RatioEstStats()
        Dim comp_cntr As Integer
        Dim ErrLoc As Integer

        Try

            ' All outputs are reset first, so a call that finds no usable ratios leaves zeros
            ' rather than the previous record's results.
            TotRatioEst = 0.0
            TotRatioEstSq = 0.0
            TotRatioAbt1Sq = 0.0

            NumRatios = 0
            AvgRatioEst = 0.0
            RatioStdDev = 0.0
            StdDevAbout1 = 0.0

            ErrLoc = 600

            'find the Average Ratio Estimate
            For comp_cntr = 1 To 5
                'calculate RatioEst for Comps
                If ADJ_SALE(comp_cntr) > 0 Then
                    ' The numerator is MKT_ESTIM when PARM(24) starts with MKT, and otherwise the
                    ' comparable's own PARMV(c,2); for example 180,000 over an adjusted sale of
                    ' 200,000 gives 0.9.
                    If Strings.Left(PARM(24), 3) = "MKT" Then
                        RatioEst(comp_cntr) = MKT_ESTIM / ADJ_SALE(comp_cntr)
                    Else
                        RatioEst(comp_cntr) = PARMV(comp_cntr, 2) / ADJ_SALE(comp_cntr)
                    End If
                Else
                    ' A non-positive adjusted sale gets ratio 0, which avoids dividing by zero and
                    ' keeps it out of the totals below.
                    RatioEst(comp_cntr) = 0
                End If
            Next comp_cntr

            ErrLoc = 601

            'initialize totals for counting, total and total squared
            TotRatioEst = 0
            TotRatioEstSq = 0.0
            TotRatioAbt1Sq = 0.0
            NumRatios = 0

            For comp_cntr = 1 To 5
                ' Only comparables within MaxDist are counted here.
                If (RatioEst(comp_cntr) > 0) And (S_DIST(comp_cntr) <= MaxDist) Then
                    ' Only positive ratios within MaxDist are counted; NO_COMP is not checked
                    ' here, so a comparable within range but numbered above NO_COMP still affects
                    ' the statistics.
                    TotRatioEst = TotRatioEst + RatioEst(comp_cntr)
                    TotRatioEstSq = TotRatioEstSq + RatioEst(comp_cntr) ^ 2.0
                    TotRatioAbt1Sq = TotRatioAbt1Sq + (RatioEst(comp_cntr) - 1) ^ 2.0
                    NumRatios = NumRatios + 1
                End If
            Next comp_cntr

            ErrLoc = 602

            If NumRatios > 0 Then
                ' With no usable ratios the average stays 0.0.
                AvgRatioEst = TotRatioEst / NumRatios
            Else
                AvgRatioEst = 0.0
            End If

            ErrLoc = 603

            'Calculate the Standard Deviation 
            If NumRatios > 1 Then
                ' Sample standard deviation from running sums: sqrt((sum of squares - n * mean^2)
                ' / (n - 1)); ratios 0.9 and 1.1 give (2.02 - 2.0) / 1 = 0.02 and a result of
                ' about 0.14142. At least two ratios are needed, otherwise it is 0.
                RatioStdDev = Math.Sqrt((TotRatioEstSq - NumRatios * AvgRatioEst ^ 2.0) / (NumRatios - 1))
            Else
                RatioStdDev = 0.0
            End If

            ErrLoc = 604

            'Calculate the Std Deviation about 1
            If NumRatios > 0 Then
                ' Root-mean-square distance from 1, divided by n rather than n - 1: the same 0.9
                ' and 1.1 give sqrt(0.02 / 2) = 0.1. With no ratios it stays at the 0.0 set at the
                ' start.
                StdDevAbout1 = Math.Sqrt(TotRatioAbt1Sq / NumRatios)
            End If



        Catch ex As Exception
            ' On failure the message shows the exception, and the shared fields keep whatever was
            ' computed before it.
            MsgBox("RatioEstStats rtn failed: " & ex.ToString)
        End Try


    End Sub

End Class
