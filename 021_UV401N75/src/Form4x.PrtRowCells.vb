Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class Form4x
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Late-bound holder for the character position passed to Mid when testing the first character
    ''' of Tbrk.
    ''' </summary>
    Dim B As Object

    Sub Prt_High_Vertical_Break_Value_not_Type1()
        Try
            ' Takes the break value for row J from the second index J+1 of Brks.
            Tbrk = Brks(1, J + 1)
Do_Lpb:
26500:      B = 1
            If Mid(Tbrk, CInt(B), 1) <> "" Then GoTo Decision_36
            Tbrk = Mid(Tbrk, 2)
            GoTo Do_Lpb
Decision_36:
            ' Typ(1) sets the number format of the break value: whole numbers with trailing spaces
            ' for 2, 5, 7 and 9, and two decimals for 3 and 4. Any other type appends nothing.
            Select Case Typ(1)
                Case 2, 5, 7, 9
                    line = line & Format(Val(Tbrk), "######    ")
                Case 3, 4
                    line = line & Format(Val(Tbrk), "############.##")
            End Select
        Catch ex as Exception
            MsgBox("Prt_High_Vertical_Break_Value_not_Type1 rtn failed: " & ex.ToString())
        end try

    End Sub

    Sub Prt_Type1_Row_Cells()
        Try
            ' Unlike the other row types, this pads up to column 33 from the current length
            ' instead of adding a fixed 33 spaces.
            line = line & Space(33 - Len(line)) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                ' Pads to the start of cell I, with cells 16 wide: I=1 starts at 35 and I=2 at 51.
                ' A zero cell writes nothing, and the next pad fills the gap.
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                If Freq(J, I) <> 0 Then line = line & Format(Freq(J, I), "     #####     ")
            Next I
            ' The total cell starts after the last data cell. With Swj11(2)=4, the data cells are
            ' at 35, 51 and 67, and the total is at 83.
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            If Rfreq(J) <> 0 Then
                line = line & Format(Rfreq(J), "     #####     ")
            Else
                ' Fifteen blanks keep the closing bar aligned when the row total is zero.
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Type1_Row_Cells rtn failed: " & ex.ToString())
        end try

    End Sub

    Sub Prt_Type2_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                ' The Cases guard avoids division by zero. Each cell is that count's share of all
                ' cases: Freq 5 with Cases 40 prints 12.50%.
                If Cases <> 0 Then
                    Percent = Freq(J, I) / Cases * 100
                    If Percent <> 0 Then
                        line = line & Format(Percent, "    ###.##")
                        line = line & "%    "
                    End If
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            Call Prt_Total_Percent_By_Row()
        Catch ex as Exception
            MsgBox("Prt_Type2_Row_Cells rtn failed: " & ex.ToString())
        end try

    End Sub

    Sub Prt_Type3_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                If Rfreq(J) <> 0 Then
                    ' Row percent: with Freq 3 and Rfreq 12, the cell shows 25.00%. The row total
                    ' is a fixed 100.00% whenever the row has any count.
                    RowPercent = Freq(J, I) / Rfreq(J) * 100
                    If RowPercent <> 0 Then
                        line = line & Format(RowPercent, "    ###.##")
                        line = line & "%    "
                    End If
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            If Rfreq(J) <> 0 Then
                line = line & "    100.00%    "
            Else
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Type3_Row_Cells rtn failed: " & ex.ToString())
        end try
    End Sub

    Sub Prt_Type4_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                If Cfreq(I) <> 0 Then
                    ' Column percent divides by the column total Cfreq(I), so a column with no
                    ' count leaves its cells blank.
                    ColumnPercent = Freq(J, I) / Cfreq(I) * 100
                    If ColumnPercent <> 0 Then
                        line = line & Format(ColumnPercent, "    ###.##")
                        line = line & "%    "
                    End If
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            Call Prt_Total_Percent_By_Row()
        Catch ex as Exception
            MsgBox("Prt_Type4_Row_Cells rtn failed: " & ex.ToString())
        end try
    End Sub

    Sub Prt_Type5_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                ' Shows the summed value itself rather than a count, using two decimals.
                If Sum3(J, I) <> 0 Then
                    line = line & Format(Sum3(J, I), "############.##")
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            If RowSum3(J) <> 0 Then
                line = line & Format(RowSum3(J), "############.##")
            Else
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Type5_Row_Cells rtn failed: " & ex.ToString())
        end try
    End Sub

    Sub Prt_Type6_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                If Freq(J, I) <> 0 Then
                    ' Mean of the summed value per counted case: Sum3 30 over Freq 4 gives 7.50.
                    ' Empty cells are skipped before dividing.
                    Mean3 = Sum3(J, I) / Freq(J, I)
                    If Mean3 <> 0 Then
                        line = line & Format(Mean3, "############.##")
                    End If
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            If Rfreq(J) <> 0 Then
                ' The row mean divides the row sum by the row count, under the same zero guards as
                ' the cells.
                Mean3 = RowSum3(J) / Rfreq(J)
                If Mean3 <> 0 Then
                    line = line & Format(Mean3, "############.##")
                Else
                    line = line & Space(15)
                End If
            Else
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Type6_Row_Cells rtn failed: " & ex.ToString())
        end try
    End Sub

    Sub Prt_Type7_Row_Cells()
        Try
            line = line & Space(33) & Mid(Rtyp, CInt(T), 1)
            For I = 1 To Swj11(2) - 1
                line = line & Space(35 + 16 * (I - 1) - Len(line))
                line = line & "|"
                If TotSum3 <> 0 Then
                    ' Each cell is its sum as a share of the grand sum TotSum3. The total cell
                    ' shows RowSum3 the same way.
                    Percent = Sum3(J, I) / TotSum3 * 100
                    If Percent <> 0 Then
                        line = line & Format(Percent, "    ###.##")
                        line = line & "%    "
                    End If
                End If
            Next I
            line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
            If TotSum3 <> 0 Then
                Percent = RowSum3(J) / TotSum3 * 100
                If Percent <> 0 Then
                    line = line & Format(Percent, "    ###.##")
                    line = line & "%    "
                Else
                    line = line & Space(15)
                End If
            Else
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Type7_Row_Cells rtn failed: " & ex.ToString())
        end try
    End Sub

    ''' <summary>
    ''' Writes the row count as a percent of Cases and closes the row with "|". Rfreq 10 with Cases
    ''' 40 gives 25.00%. It is blank when either value is zero.
    ''' </summary>
    Sub Prt_Total_Percent_By_Row()
        Try
            If Cases <> 0 Then
                Percent = Rfreq(J) / Cases * 100
                If Percent <> 0 Then
                    line = line & Format(Percent, "    ###.##")
                    line = line & "%    "
                Else
                    line = line & Space(15)
                End If
            Else
                line = line & Space(15)
            End If
            line = line & "|"
        Catch ex as Exception
            MsgBox("Prt_Total_Percent_By_Row rtn failed: " & ex.ToString())
        end try

    End Sub
End Class
