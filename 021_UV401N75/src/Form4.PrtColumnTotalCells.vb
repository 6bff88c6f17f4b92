' Builds the column-total row of a printed table by appending to the shared string line, with one
' routine per report type. Each routine pads to column 32 and adds the character of Rtyp at
' position T. It then writes Swj11(2)-1 cells, each 16 characters wide and opened by a bar,
' followed by a total cell and a closing bar. Cells are read from the shared Cfreq, ColSum3, Cases
' and TotSum3, so these must be filled before a call. Errors are caught and shown in a message
' box, leaving line as far as it was built.
Option Strict Off
Option Explicit On
Partial Public Class Form4
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Writes raw counts: each column's Cfreq(I), then Cases as the total.
	''' </summary>
	Public Sub Prt_Type1_Column_Total_Cells()
		Try
			line = line & Space(32 - Len(line)) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				' Padding is only added when line has not already passed the cell's start column.
				If (34 + (16 * (I - 1)) - Len(line)) >= 1 Then
					line = line & Space((34 + (16 * (I - 1))) - Len(line))
				End If
				line = line & "|"
				If Cfreq(I) <> 0 Then line = line & Format(Cfreq(I), "     #####     ")
			Next I
			' The total cell starts after the last column cell; with Swj11(2)=4, the column cells
			' pad to 34, 50 and 66 characters and the total bar goes at 82.
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
			line = line & Format(Cases, "     #####     ")
			' The closing bar is padded to fall after character 130 unless the row already
			' overflows, in which case it is simply appended.
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type1_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	''' <summary>
	''' Writes each column's count as a share of Cases, for example Cfreq 25 of 200 cases gives 12.5
	''' percent. When Cases is zero, all cells stay blank.
	''' </summary>
	Public Sub Prt_Type2_or_Type3_Column_Total_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space((34 + (16 * (I - 1))) - Len(line)) & "|"
				If Cases <> 0 Then
					Percent = (Cfreq(I) / Cases) * 100
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next I
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
			If Cases <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type2_or_Type3_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	''' <summary>
	''' Marks every non-empty column as 100.00 percent.
	''' </summary>
	Public Sub Prt_Type4_Column_Total_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space((34 + (16 * (I - 1))) - Len(line)) & "|"
				If Cfreq(I) <> 0 Then line = line & "    100.00%"
			Next I
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
			If Cases <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type4_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	''' <summary>
	''' Writes the column sums and the grand sum, leaving zeros blank.
	''' </summary>
	Public Sub Prt_Type5_Column_Total_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space((34 + (16 * (I - 1))) - Len(line)) & "|"
				If ColSum3(I) <> 0 Then line = line & Format(ColSum3(I), "############.##")
			Next I
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
			If TotSum3 <> 0 Then
				line = line & Format(TotSum3, "############.##")
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type5_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type6_Column_Total_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space((34 + (16 * (I - 1))) - Len(line)) & "|"
				If Cfreq(I) <> 0 Then
					' The column mean is its sum over its count, for example 450 over 9 gives 50;
					' columns with no count are skipped to avoid dividing by zero.
					Mean3 = ColSum3(I) / Cfreq(I)
					If Mean3 <> 0 Then line = line & Format(Mean3, "############.##")
				End If
			Next I
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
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
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type6_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
	Public Sub Prt_Type7_Column_Total_Cells()
		Try
			line = line & Space(32) & Mid(Rtyp, T, 1)
			For I = 1 To Swj11(2) - 1
				line = line & Space((34 + (16 * (I - 1))) - Len(line)) & "|"
				If TotSum3 <> 0 Then
					' The share is taken of the grand sum, but the total cell tests Cases, not
					' TotSum3.
					Percent = (ColSum3(I) / TotSum3) * 100
					If Percent <> 0 Then
						line = line & Format(Percent, "    ###.##")
						line = line & "%    "
					End If
				End If
			Next I
			line = line & Space((34 + (16 * (Swj11(2) - 1))) - Len(line)) & "|"
			If Cases <> 0 Then
				line = line & "    100.00%    "
			Else
				line = line & Space(15)
			End If
			If Len(line) > 129 Then
				line = line & "|"
				Exit Sub
			Else
				line = line & Space(130 - Len(line)) & "|"
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox("Prt_Type7_Column_Total_Cells rtn failed: " & ex.ToString)
		End Try
	End Sub
End Class
