' Appends one column-total row to the shared string line for a tabulated report, with one routine
' per report type. Each routine first writes the type character taken from Rtyp at position T. It
' then writes a "|"-led cell for each column from 1 to Swj11(2)-1, a grand-total cell, and a
' closing bar. Cells are placed from the current length of line, using form-level Cfreq, Cases,
' ColSum3 and TotSum3, which must already hold the counts and sums. On an exception a message box
' is shown and line keeps whatever was appended.
Option Strict Off
Option Explicit On
Partial Public Class Form4x
	Inherits System.Windows.Forms.Form
	
	Public Sub Prt_Type1_Column_Total_Cells()
		Try
			' Unlike the other types, this pads relative to what line already holds, so the type
			' character lands at position 34 whether or not line is empty.
			line = line & Space(33 - Len(line)) & Mid(Rtyp, T, 1)
			
			For I = 1 To Swj11(2) - 1
				' Column I's bar goes at position 35+16*(I-1), e.g. 35 for I=1 and 51 for I=2. The
				' guard stops a negative Space count when the previous cell already reached that
				' point.
				If 35 + 16 * (I - 1) - Len(line) >= 1 Then
					line = line & Space(35 + 16 * (I - 1) - Len(line))
				End If
				line = line & "|"
				If Cfreq(I) <> 0 Then
					' The "#####" format drops leading zeros, so a count of 42 gives a
					' 12-character cell. The next step's padding makes up the gap.
					line = line & Format(Cfreq(I), "     #####     ")
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			line = line & Format(Cases, "     #####     ")
			
			' With many columns line can pass 130 characters; the bar is then appended directly
			' instead of being padded to position 132.
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type1_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	
	Public Sub Prt_Type2_or_Type3_Column_Total_Cells()
		Try
			line = line & Space(33) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(35 + 16 * (I - 1) - Len(line))
				line = line & "|"
				If Cases <> 0 Then
					' This is the column count as a share of Cases. For example, 25 of 200 gives
					' 12.5, written as "12.5" followed by "%".
					Percent = (Cfreq(I) / Cases * 100)
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			If Cases <> 0 Then
				' A nonzero case total is always shown as 100.00%.
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type2_or_Type3_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	
	Public Sub Prt_Type4_Column_Total_Cells()
		Try
			line = line & Space(33) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(35 + 16 * (I - 1) - Len(line))
				line = line & "|"
				If Cfreq(I) <> 0 Then
					' Every column that has any count is shown as 100.00%.
					line = line & "    100.00%"
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			If Cases <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type4_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	
	Public Sub Prt_Type5_Column_Total_Cells()
		Try
			line = line & Space(33) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(35 + 16 * (I - 1) - Len(line))
				line = line & "|"
				If ColSum3(I) <> 0 Then
					' Sums print with up to two decimals, and a zero sum leaves its cell blank.
					line = line & Format(ColSum3(I), "############.##")
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			If TotSum3 <> 0 Then
				line = line & Format(TotSum3, "############.##")
			Else
				line = line & Space(15)
			End If
			
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type5_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	
	Public Sub Prt_Type6_Column_Total_Cells()
		Try
			line = line & Space(33) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(35 + 16 * (I - 1) - Len(line))
				line = line & "|"
				If Cfreq(I) <> 0 Then
					' This is the column mean, e.g. 150 over 4 cases gives 37.5. Columns with no
					' cases are skipped, which avoids dividing by zero.
					Mean3 = ColSum3(I) / Cfreq(I)
					If Mean3 <> 0 Then
						line = line & Format(Mean3, "############.##")
					End If
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			If Cases <> 0 Then
				Mean3 = TotSum3 / Cases
				If Mean3 <> 0 Then
					line = line & Format(Mean3, "############.##")
				Else
					line = line & Space(15)
				End If
			Else
				line = line & Space(15)
			End If
			
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type6_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	
	Public Sub Prt_Type7_Column_Total_Cells()
		Try
			line = line & Space(33) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(35 + 16 * (I - 1) - Len(line))
				line = line & "|"
				If TotSum3 <> 0 Then
					' This is the column's share of the overall sum, e.g. 30 of 120 gives 25.
					Percent = ColSum3(I) / TotSum3 * 100
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next I
			line = line & Space(35 + 16 * (Swj11(2) - 1) - Len(line)) & "|"
			' The total cell is gated on Cases, not on TotSum3.
			If Cases <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			
			If Len(line) > 130 Then
				line = line & "|"
			Else
				line = line & Space(131 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type7_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
End Class
