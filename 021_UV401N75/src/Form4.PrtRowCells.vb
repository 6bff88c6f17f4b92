Partial Public Class Form4
	Inherits System.Windows.Forms.Form

	Public Sub Prt_High_Vertical_Break_Value_not_Type1()
		Try
			' Takes the break value after row J from the first row of Brks; the loop drops a
			' character only while Mid returns an empty string, so a non-empty value passes
			' unchanged.
			Tbrk = Brks(1, J + 1)
			Do
0026500:		B = 1
			If Mid(Tbrk, B, 1) <> "" Then Exit Do
			Tbrk = Mid(Tbrk, 2)
			Loop
			' Codes 2, 5, 7 and 9 print a whole number, 3 and 4 print two decimals, and any other
			' code appends nothing.
			Select Case Typ(1)
				Case 2, 5, 7, 9
					line = line & Format(Val(Tbrk), "######    ")
				Case 3, 4
					line = line & Format(Val(Tbrk), "############.##")
			End Select
		Catch ex As Exception
			MsgBox("Prt_High_Vertical_Break_Value_not_Type1 rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type1_Row_Cells()
		Try
			' Pads the row label to 32 characters so the letter taken from Rtyp at position T
			' lands at character 33.
			line = line & Space(32 - Len(line)) & Mid(Rtyp, T, 1)
			' With Swj11(2)=4 there are three cells, whose bars fall at characters 34, 50 and 66,
			' and the total bar is at 82. Zero counts stay blank because the next Space call pads
			' from the current length.
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Freq(J, I) <> 0 Then
					line = line & Format(Freq(J, I), "     #####     ")
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			If Rfreq(J) <> 0 Then
				line = line & Format(Rfreq(J), "     #####     ")
			Else
				line = line & Space(15)
			End If
			' Longer lines get the bar directly; shorter ones are padded so the closing bar is
			' character 131.
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type1_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type2_Row_Cells()
		Try
			' Here 32 spaces are always added, so the letter reaches character 33 only when line
			' is empty on entry.
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Cases <> 0 Then
					' Share of all cases: 3 of 12 gives 25. A zero Cases leaves every cell blank
					' instead of dividing.
					Percent = Freq(J, I) / Cases * 100
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			' The total cell and closing bar come from Prt_Total_Percent_By_Row.
			Prt_Total_Percent_By_Row()

		Catch ex As Exception
			MsgBox("Prt_Type2_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type3_Row_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Rfreq(J) <> 0 Then
					' Row percentage: a count of 2 in a row totalling 8 gives 25.
					RowPercent = Freq(J, I) / Rfreq(J) * 100
					If RowPercent <> 0 Then
						line = line & Format(RowPercent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			If Rfreq(J) <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type3_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type4_Row_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Cfreq(I) <> 0 Then
					' Column percentage: 5 of a column total of 20 gives 25.
					ColumnPercent = Freq(J, I) / Cfreq(I) * 100
					If ColumnPercent <> 0 Then
						line = line & Format(ColumnPercent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			Prt_Total_Percent_By_Row()

		Catch ex As Exception
			MsgBox("Prt_Type4_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type5_Row_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Sum3(J, I) <> 0 Then
					line = line & Format(Sum3(J, I), "############.##")
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			If RowSum3(J) <> 0 Then
				line = line & Format(RowSum3(J), "############.##")
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type5_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type6_Row_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If Freq(J, I) <> 0 Then
					' Mean per case: Sum3 of 30 over 4 cases gives 7.5. Empty cells and zero means
					' stay blank.
					Mean3 = Sum3(J, I) / Freq(J, I)
					If Mean3 <> 0 Then
						line = line & Format(Mean3, "############.##")
					End If
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
			If Rfreq(J) <> 0 Then
				Mean3 = RowSum3(J) / Rfreq(J)
				If Mean3 <> 0 Then
					line = line & Format(Mean3, "############.##")
				Else
					line = line & Space(15)
				End If
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type6_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type7_Row_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space(34 + (16 * (I - 1)) - Len(line))
				line = line & "|"
				If TotSum3 <> 0 Then
					' Share of the grand sum: 50 of a TotSum3 of 200 gives 25.
					Percent = Sum3(J, I) / TotSum3 * 100
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next
			line = line & Space(34 + (16 * (Swj11(2) - 1)) - Len(line)) & "|"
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
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Type7_Row_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Total_Percent_By_Row()
		Try
			If Cases <> 0 Then
				' Row total over all cases, e.g. 6 of 24 gives 25. The callers write the
				' total-column bar first; this routine then closes the row.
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
			If Len(line) > 129 Then
				line = line & "|"
			Else
				line = line & Space(130 - Len(line)) & "|"
			End If
		Catch ex As Exception
			MsgBox("Prt_Total_Percent_By_Row rtn failed: " & ex.ToString)
		End Try
	End Sub
End Class
