Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form4x
	Inherits System.Windows.Forms.Form
	' Record Analysis1
    Dim I As Object
    Dim J As Object
    Dim RC As Object
    Dim TotCell As Object
    Dim Row As Object
    Dim column As Object
   
    Dim Corf, NoCorrf As Object
    Dim Cases As Object
	
	Public Sub Calc_Record_Stats()
		Try
			If (Datf(1) = -1) Or (Datf(2) = -1) Then Exit Sub
			
			If Typ(1) = 1 Then NoStat(1) = -1
			If Typ(2) = 1 Then NoStat(2) = -1
			' The search reads Brks(H, RC + 1), so Swj11 holds the number of breaks and there is
			' one fewer bin.
			TotCell = Swj11(1) - 1

			' H tells the shared bin search routines which factor to read.
			H = 1
			If Typ(1) = 1 Then
				Call Set_Pointer_on_Hit_1()
				' A record outside every bin is dropped before anything is accumulated.
				If hit = False Then Exit Sub
			Else
				Call Set_Pointer_on_Hit_2()
				If hit = False Then Exit Sub
			End If
			
			' Save the row bin now, because the second bin search overwrites RC.
			Row = RC

			TotCell = Swj11(2) - 1
			
			H = 2

			If Typ(2) = 1 Then
				Call Set_Pointer_on_Hit_1()
				If hit = False Then Exit Sub
			Else
				Call Set_Pointer_on_Hit_2()
				If hit = False Then Exit Sub
			End If
			
			column = RC
			Freq(Row, column) += 1
			Cases += 1
			Factor3 = Val(Data(3))
			Sum3(Row, column) = Sum3(Row, column) + Factor3
			TotSum3 = TotSum3 + Factor3
			If Factor3 < LowValue3 Then LowValue3 = Factor3
			If Factor3 > HighValue3 Then HighValue3 = Factor3
			'UPGRADE_WARNING: Lower bound of array NoStat was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE8-89BF-4843-BF86-F391E4F55417"'
			For H = 1 To 3
				If NoStat(H) = -1 Then
				Else
					Sum(H) = Sum(H) + Val(Data(H))
					Ss(H) = Ss(H) + (Val(Data(H)) ^ 2)
				End If
22200:		Next H
			' The cross product is summed only when both factors are numeric.
			If (NoStat(1) <> -1) And (NoStat(2) <> -1) Then
				Sp += Val(Data(1)) * Val(Data(2))
			End If
			Exit Sub
			
		Catch excep As Exception
			MsgBox("Calc_Record_Stats rtn failed: " & excep.ToString)
		End Try
	End Sub
	
	Public Sub Set_Pointer_on_Hit_1()
		Try
			'UPGRADE_WARNING: Lower bound of array Brks was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE8-89BF-4843-BF86-F391E4F55417"'
			For RC = 1 To TotCell
				' Category factor: the record falls in bin RC when its text sorts at or after
				' Brks(H, RC) and before Brks(H, RC + 1), compared as strings.
				If (Brks(H, RC) <= Data(H)) And (Brks(H, RC + 1) > Data(H)) Then
					hit = True
					Exit Sub
				End If
			Next RC
			hit = False
		Catch excep As Exception
			MsgBox("Set_Pointer_on_Hit_1 rtn failed: " & excep.ToString)
		End Try
	End Sub
	
	Public Sub Set_Pointer_on_Hit_2()
		' Changed and corrected for possibility of no Category 1 values 09/26/06
		Try
			'UPGRADE_WARNING: Lower bound of array Brks was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE8-89BF-4843-BF86-F391E4F55417"'
			For RC = 1 To TotCell
				' Numeric bins are half-open, so a value equal to the last break gets no hit and
				' the record is not counted.
				If (Val(Data(H)) >= Val(Brks(H, RC))) And (Val(Data(H)) < Val(Brks(H, RC + 1))) Then
					hit = True
					Exit Sub
				End If
			Next RC
			hit = False
		Catch excep As Exception
            MsgBox("Set_Pointer_on_Hit_2 rtn failed: " & excep.ToString)
        End Try
    End Sub

    Public Sub Calc_Factor_Line_Stats()
		Try
			Calc_Row_and_Column_Totals()
			'UPGRADE_WARNING: Lower bound of array NoStat was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE8-89BF-4843-BF86-F391E4F55417"'
			For H = 1 To 3
				If NoStat(H) = -1 Then
'Do Nothing
				ElseIf Cases < 2 Then 
					' With 0 or 1 case the mean is just the sum.
					Mean(H) = Sum(H)
					Std(H) = 0
				Else
					Mean(H) = Sum(H) / Cases
					' Div is Ss - n*mean^2. For values 2 and 4: Ss 20, mean 3, Div 2, Std
					' sqrt(2/1) = 1.414. A negative Div sets the Stdf flag and sets Std to
					' zero.
					Div = Ss(H) - (Cases * Mean(H) ^ 2)
					If Div < 0 Then
						Stdf(H) = -1
						Std(H) = 0
					Else
						Std(H) = System.Math.Sqrt(Div / (Cases - 1))
					End If
				End If
25070:		Next H

            If (NoStat(1) = -1) Or (NoStat(2) = -1) Then
                NoCorrf = -1
            ElseIf (Std(1) = 0) Or (Std(2) = 0) Or (Cases <= 1) Then
                Corf = -1
            Else
                Corr = (Sp - (Cases * Mean(1) * Mean(2))) / ((Cases - 1) * Std(1) * Std(2))

                ' Rounding can push Corr slightly past +/-1.
                If Corr > 1 Then
					Corr = 1
				ElseIf Corr < - 1 Then 
					Corr = -1
				End If
			End If
25100:		Exit Sub
			
		Catch excep As Exception
			MsgBox("Calc_Factor_Line_Stats rtn failed: " & excep.ToString)
		End Try
		
	End Sub
	
	Public Sub Calc_Row_and_Column_Totals()
		Try
			For J = 1 To Swj11(1) - 1
				For I = 1 To Swj11(2) - 1
					' Totals are added onto existing values, so they must start at zero.
					Rfreq(J) = Rfreq(J) + Freq(J, I)
					RowSum3(J) = RowSum3(J) + Sum3(J, I)
				Next I
			Next J
			For I = 1 To Swj11(2) - 1
				For J = 1 To Swj11(1) - 1
					Cfreq(I) = Cfreq(I) + Freq(J, I)
					ColSum3(I) = ColSum3(I) + Sum3(J, I)
				Next J
			Next I
			
			Exit Sub
			
		Catch excep As Exception
			MsgBox("Calc_Row_and_Column_Totals rtn failed: " & excep.ToString)
		End Try
		
	End Sub
End Class
