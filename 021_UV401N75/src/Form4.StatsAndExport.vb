Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Form4
	Inherits System.Windows.Forms.Form
	'This module contains Univariate Stats Rtns.  It is contained in
	'Form4.FRM, although when this program moved to windows.  I
	'created a separate window for the results to be printed to.
	
	
	Sub Set_Pointer_on_Hit_2()
		Dim TheError As Exception
		
		Try
			For RC = 1 To TotCell
				' Each cell is half-open: the lower break is included and the upper is not. Brks
				' needs TotCell+1 breaks for row H, and a value equal to the last break is not a
				' hit.
				If Val(Data(H)) >= Val(Brks(H, RC)) And Val(Data(H)) < Val(Brks(H, RC + 1)) Then
					hit = True
					' Leaving the loop here keeps RC at the index of the matching cell.
					Exit Sub
				End If
			Next RC
			hit = False
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Set_Pointer_on_Hit_2 rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	Sub Calc_Factor_Line_Stats()
		Dim TheError As Exception
		'This rtn calculates the means, standard deviations, correlations and
		'error statuses for the data.
		
		Try
			' The row and column totals are built before the factor statistics below.
			Call Calc_Row_and_Column_Totals()
			
			For H = 1 To 3
				' Items flagged in NoStat keep whatever Mean and Std they held before.
				If NoStat(H) = -1 Then
				ElseIf Cases < 2 Then 
					'If there is only one case, set the standard deviation to zero,
					'otherwise you will divide by zero in the next step.
					Mean(H) = Sum(H)
					Std(H) = 0
				Else 
					Mean(H) = Sum(H) / Cases
					' This is the sum of squares less n times the mean squared. For values 2 and
					' 4: Sum=6, Ss=20, Cases=2, Mean=3, Div=20-18=2, Std=Sqrt(2/1)=1.414. Rounding
					' can make Div slightly negative, so that case sets Stdf rather than taking a
					' square root.
					Div = Ss(H) - (Cases * (Mean(H) ^ 2))
					If Div < 0 Then
						Stdf(H) = -1
						Std(H) = 0
					Else
						Std(H) = Math.Sqrt(Div / (Cases - 1))
					End If
				End If
25070:		Next H
			
			' Only items 1 and 2 are correlated; item 3 gets a mean and standard deviation only.
			If NoStat(1) = -1 Or NoStat(2) = -1 Then
				NoCorrf = -1
			Else
				If Std(1) = 0 Or Std(2) = 0 Or Cases <= 1 Then
					'If the standard deviations are zero or the number of cases
					'is one, set the correlation error status to true to avoid
					'dividing by zero.
					Corf = -1
				Else
					'corr=(sp-n*mean(1)*mean(2))/((n-1)*std(1)*std(2))
					Corr = (Sp - (Cases * Mean(1) * Mean(2))) / ((Cases - 1) * Std(1) * Std(2))
					' Rounding can push the result just past plus or minus 1, so it is clamped.
					If Corr > 1 Then
						Corr = 1
					ElseIf Corr < -1 Then 
						Corr = -1
					End If
				End If
			End If
25100:		Exit Sub
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Calc_Factor_Line_Stats rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	Sub Calc_Row_and_Column_Totals()
		Dim TheError As Exception
		'This rtn calculates the row and column totals of the
		'contingency table.
		
		Try
			' Indices start at 1 and stop one short of Swj11, so the last row and column are not
			' totalled. The totals are added to what the arrays already hold, so they must be zero
			' before the call.
			For J = 1 To Swj11(1) - 1
				For I = 1 To Swj11(2) - 1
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
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Calc_Row_and_Column_Totals rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	
	
	
	Sub Export_Data(ByVal which_card As Object, ByVal which_item As Object)
		Dim TheError As Exception
		
		Dim temp_string As String
		Dim temp_byte As Byte
		Dim temp_integer As Short
		Dim temp_true_integer As Integer
		Dim temp_single As Single
		Dim temp_double As Double
		Dim temp_data_format As String
		Dim temp_export_format As String
		
		Try
			' Cleared first so that types 6 and 8, unlisted types, or a failure leave Nothing
			' instead of the previous field's value.
			temp_export_field = Nothing
			
			If Form1.rtn.DBuf(which_card) = Nothing Then 'This record is blank.
				temp_export_field = "No Data Available"
				Exit Sub
			End If
			
			' which_card and which_item count from 1, but the nf_ tables count from 0.
			Select Case Form1.nf_type(which_card - 1, which_item - 1)
				
				'Extract the appropiate data type from the central record and
				'convert it to a string.
				Case 0 'Hollerith
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_export_field = Form1.rtn.Convert_String_to_Hex(temp_string)
					If which_card = 1 Then
						'When accessing data from a record, use this temp_string!
						temp_export_format = Mid(temp_string, 3, 1)
						temp_export_format = temp_export_format & Mid(temp_string, 2, 1)
						temp_export_format = temp_export_format & Mid(temp_string, 1, 1)
						temp_export_format = temp_export_format & Chr(0)
						temp_true_integer = Form1.rtn.Convert_String_to_True_Integer(temp_export_format)
						temp_export_field = temp_true_integer
					End If
					
				Case 1 'Character
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_string = Form1.rtn.WipeOut(temp_string)
					' The added space is removed again by RTrim, so the field never ends in
					' spaces.
					temp_export_field = Mid(temp_string, 1, Form1.nf_size(which_card - 1, which_item - 1)) & " "
					temp_export_field = RTrim(temp_export_field)
					
				Case 2 'Integer
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_integer = Form1.rtn.Convert_String_to_Integer(temp_string)
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_integer
					
				Case 3 'Single (Real*4)
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_single = Form1.rtn.Convert_String_to_Single(temp_string)
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_single
					
				Case 4 'Double (Real*8)
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_double = Form1.rtn.Convert_String_to_Double(temp_string)
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_double
					
				Case 5 'Extensible byte (1 byte)  To align to word boundary.
					' Asc reads only the first character of the slice, and an empty slice raises
					' an error that the Catch reports.
					temp_byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)))
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_byte
					
				Case 7 'Byte
					temp_byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1)))
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_byte
					
				Case 6 ' Extensible Integer (1,2,or 4 bytes, always word aligned
					
				Case 8 'Extensible Real (4 or 8 bytes depending on A Flag.
					
				Case 9 'Extensible Integer
					temp_string = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_item - 1), Form1.nf_size(which_card - 1, which_item - 1))
					temp_true_integer = Form1.rtn.Convert_String_to_True_Integer(temp_string)
					temp_data_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_item - 1)))
					temp_export_field = temp_true_integer
					
			End Select
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Export_Data rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	
	Function Prep_Format(ByVal temp_data_format As Object) As Object
		Dim TheError As Exception
		'This rtn converts a nr_format into a string that can be used in the
		'vb-string.format rtn.
		
		Dim temp_pos As Integer
		Dim temp_portion_of_format As String
		
		Try
			temp_pos = InStr(temp_data_format, ".")
			If temp_pos = 0 Then
				Prep_Format = RTrim(temp_data_format)
				Exit Function
			End If
			temp_portion_of_format = Mid(temp_data_format, 1, temp_pos - 1)
			' Replace with a start position returns only the text from that position on, so only
			' the decimal part has # turned into 0. For example, "###.##" gives "###" & ".00" =
			' "###.00".
			temp_portion_of_format = temp_portion_of_format & Replace(temp_data_format, "#", "0", temp_pos)
			Prep_Format = RTrim(temp_portion_of_format)
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Prep_Format rtn failed: " & TheError.ToString)
			Prep_Format = "err"
		End Try
	End Function
	
	Sub Prep_Name_Headers()
		Dim TheError As Exception
		'This rtn simply lays out the spacing for headers at the top of the
		'column inversion column listing.
		
		Try
			line = line & "Breaks  Valid  % Diff.  Breaks  Valid"
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Prep_Name_Headers rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	
	Sub Prep_Dash_Headers()
		Dim TheError As Exception
		
		Try
			' This replaces line, while Prep_Name_Headers appends to it.
			line = StrDup(129, "-")
			
		Catch ex As Exception
			TheError = ex
			MsgBox("Prep_Dash_Headers rtn failed: " & TheError.ToString)
		End Try
	End Sub
	
	
	Sub what_page_to_print()
		Dim TheError As Exception
		
		Try
			'This rtn determines if the current page is within the
			'range of pages to print (if PrintRangeNum = 2)
			do_i_print_this_page = True
			' A FromPage of 0 means no range was chosen, so every page prints.
			If PrintDialog1.PrinterSettings.FromPage = 0 Then Exit Sub
			' The range is inclusive at both ends.
			If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
				If PrintDialog1.PrinterSettings.ToPage < what_page_am_i_on Then do_i_print_this_page = False
			Else
				do_i_print_this_page = False
			End If
			
		Catch ex As Exception
			TheError = ex
			MsgBox("what_page_to_print rtn failed: {0} " & TheError.ToString & " ABORTING")
		End Try
	End Sub
End Class
