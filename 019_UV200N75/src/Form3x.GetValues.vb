Option Strict Off
Option Explicit On
Partial Public Class Form3x
	Inherits System.Windows.Forms.Form
	
	Sub Cmd_Midstring()
		'INPUTS: arg1:storage (result), arg2:storage (src string), arg3:storage/absolute (pos), arg4:storage/absolute (size)
		'results go into arg1
		
		Try
			
			'get passed args
			which_arg = 1
			Get_Storage_Value()
			temp_arg1 = temp_arg
			
			which_arg = 2
			Get_Storage_Value()
			temp_arg2 = temp_arg
			
			which_arg = 3
			Get_Storage_or_Absolute_Value()
			temp_arg3 = temp_arg
			
			which_arg = 4
			Get_Storage_or_Absolute_Value()
			temp_arg4 = temp_arg
			
			' Mid is 1-based. A position past the end gives "", and a position below 1 raises an
			' error that stops the run.
			update_arg_value = Mid(temp_arg2, temp_arg3, temp_arg4)
			' The getters above left which_arg at 4; it goes back to 1 because the result belongs
			' to arg1.
			which_arg = 1
			Update_Storage_Value()
			
		Catch ex As Exception
			MsgBox("Cmd_Midstring rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
	
	Sub Get_Card_Item_Data(ByVal passed_card_nr As Object, ByVal passed_item_nr As Object, ByVal passed_arg As Object)
		'refer to universal db
		'nf_type 1=s1; 2=i2; 3=f4; 4=d8; 5=b; 7=n1; 9=n2
		
		'error conditions
		'page nr was blank
		
		Try
			
			'get data from array
			If Form1.rtn.DBuf(passed_card_nr) = Nothing Then
				arg_resolved_value(passed_arg) = 0
			Else
				' Item "000" asks only whether the card exists: 1 if it does, 0 (above) if its
				' buffer is empty.
				If passed_item_nr = "000" Then
					arg_resolved_value(passed_arg) = 1
				Else
					' nf_type, nf_pos and nf_size are zero-based, while DBuf is indexed by the
					' card number itself.
					Select Case Form1.nf_type(passed_card_nr - 1, (passed_item_nr - 1))
						Case 1 '"s1"
							temp_string = Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))
							arg_resolved_value(passed_arg) = Form1.rtn.WipeOut(temp_string)
						Case 2 '"i2"
							temp_integer_string = Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))
							arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Integer(temp_integer_string)
						Case 3 '"f4"
							temp_single_string = Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))
							arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Single(temp_single_string)
						Case 4 '"d8"
							temp_double_string = Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))
							arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Double(temp_double_string)
						Case 5, 7 'b, N1
							' Asc takes only the first character of the field, so these types hold
							' one byte.
							arg_resolved_value(passed_arg) = CByte(Asc(Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))))
						Case 9 'n2
							temp_integer_string = Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, (passed_item_nr - 1)), Form1.nf_size(passed_card_nr - 1, (passed_item_nr - 1)))
							arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_True_Integer(temp_integer_string)
					End Select
				End If
			End If
		Catch ex As Exception
			MsgBox("Get_Card_Item_Data rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
	
	Function Prep_Format(ByVal temp_data_format As Object) As Object
		
		Dim decimal_pos As Integer
		Dim temp_format As String
		
		Try
			
			'replace all #s with 0s after '.'
			decimal_pos = InStr(temp_data_format, ".") ' find . in format
			If decimal_pos = 0 Then
				Prep_Format = RTrim(temp_data_format)
			Else
				' Replace with a start position returns only the text from that position on, so
				' the part before the '.' is put back in front. "##.##" gives "##" & ".00" =
				' "##.00".
				temp_format = Mid(temp_data_format, 1, decimal_pos - 1) & Replace(temp_data_format, "#", "0", decimal_pos)
				Prep_Format = RTrim(temp_format)
			End If
		Catch ex As Exception
			MsgBox("Prep_Format rtn failed: " & ex.ToString)
			' Callers get "err" instead of a format and the run is not stopped.
			Prep_Format = "err"
		End Try
	End Function
	
	Sub Find_Storage(ByVal passed_arg As Object)
		'INPUT: passed_arg
		'return: udv (collating seq nr of storage variable), error msg if udv = 0 (not found)
		
		Dim temp_storage_variable_collating_seq_nr As String
		Dim temp_storage_variable_collating_seq_nr_for_C_card As String
		
		Try
			
			'capture variable name collating seq nr
			temp_storage_variable_collating_seq_nr = Nothing
			Select Case arg_ind(passed_arg)
				Case " "
					For udv = 1 To udv_max + 1
						If univers_data_variable(udv) = Nothing Then
							udv = 0 ' should not happen because before last
							Exit For
						End If
						If Mid(univers_data_variable(udv), 12, 3) = arg_value(passed_arg) Then
							If Mid(univers_data_variable(udv), 11, 1) = " " Then
								' variable naming collating seq nr is not defined
								'exit for with udv pointing to variable
							ElseIf Mid(univers_data_variable(udv), 11, 1) = "@" Then 'this is indirect ms style variable
								' save actual variable collating seq nr
								temp_storage_variable_collating_seq_nr = Format(univers_data_variable_storage(udv), "000")
							End If
							Exit For
						End If
					Next udv
					'get stg variable
					If Mid(univers_data_variable(udv), 11, 1) = "@" Then 'this is indirect ms style variable
						For udv = 1 To udv_max
							If univers_data_variable(udv) = Nothing Then
								udv = 0 ' should not happen because before last
								Exit For
							End If
							If Mid(univers_data_variable(udv), 12, 3) = (temp_storage_variable_collating_seq_nr) Then
								If Mid(univers_data_variable(udv), 11, 1) = " " Then
									Exit For
								ElseIf Mid(univers_data_variable(udv), 11, 1) = "@" Then
									disp_error_msg_txt = "Cant do more than 1 level of indirect addressing. Stop and Correct."
									disp_error_msg_variable = ""
									If bypass_find_storage_err_msg = True Then
										Exit For
									End If
									Display_Error_Msg()
									Exit For
								End If
								Exit For
							End If
						Next udv
					End If
				Case "@" 'indirect using address directly
					For udv = 1 To udv_max
						If univers_data_variable(udv) = Nothing Then
							udv = 0 ' should not happen because before last
							Exit For
						End If
						' arg_value is padded the same way, so "7" and "007" name the same
						' variable.
						If Mid(univers_data_variable(udv), 12, 3) = Format(arg_value(passed_arg), "000") Then
							If Mid(univers_data_variable(udv), 11, 1) = " " Then 'normal variable
								temp_storage_variable_collating_seq_nr = Format(univers_data_variable_storage(udv), "000")
								Exit For
							ElseIf (Mid(univers_data_variable(udv), 11, 1) = "@") Or (Mid(univers_data_variable(udv), 11, 1) = "C") Then 'another level of indirect addressing. Cant do this.
								disp_error_msg_txt = "Cant do more than 1 level of indirect addressing. Stop and Correct."
								disp_error_msg_variable = ""
								If bypass_find_storage_err_msg = True Then
									Exit For
								End If
								Display_Error_Msg()
								Exit For
							End If
							Exit For
						End If
					Next udv
					' Set only when a normal variable matched, so the second lookup is skipped on
					' a missing or rejected address.
					If temp_storage_variable_collating_seq_nr = Nothing Then
						Exit Select ' this is error condition above
					End If
					'get stg variable
					If Mid(univers_data_variable(udv), 11, 1) = " " Then 'normal variable
						For udv = 1 To udv_max
							If univers_data_variable(udv) = Nothing Then
								udv = 0 ' should not happen because before last
								Exit For
							End If
							If Mid(univers_data_variable(udv), 12, 3) = (temp_storage_variable_collating_seq_nr) Then
								If Mid(univers_data_variable(udv), 11, 1) = " " Then
									Exit For
								ElseIf (Mid(univers_data_variable(udv), 11, 1) = "@") Or (Mid(univers_data_variable(udv), 11, 1) = "C") Then ' found more than 1 level of indirect address
									disp_error_msg_txt = "Cant do more than 1 level of indirect addressing. Stop and Correct."
									disp_error_msg_variable = ""
									If bypass_find_storage_err_msg = True Then
										Exit For
									End If
									Display_Error_Msg()
									Exit For
								End If
								Exit For
							End If
						Next udv
					ElseIf (Mid(univers_data_variable(udv), 11, 1) = "@") Or (Mid(univers_data_variable(udv), 11, 1) = "C") Then 'found more than 1 level of indirect address
						disp_error_msg_txt = "Cant do more than 1 level of indirect addressing. Stop and Correct."
						disp_error_msg_variable = ""
						If bypass_find_storage_err_msg Then
							Exit Select
						End If
						Display_Error_Msg()
					End If
				Case "C" 'indirect addressing using CAAA card storage (MS01)
					For udv = 1 To udv_max
						If univers_data_variable(udv) = Nothing Then
							udv = 0 ' should not happen because before last
							Exit For
						End If
						temp_storage_variable_collating_seq_nr_for_C_card = Nothing
						If Mid(univers_data_variable(udv), 12, 3) = Format(arg_value(passed_arg), "000") Then
							If Mid(univers_data_variable(udv), 11, 1) = " " Then 'normal variable
								temp_storage_variable_collating_seq_nr = Format(univers_data_variable_storage(udv), "0000")
								Exit For
							ElseIf (Mid(univers_data_variable(udv), 11, 1) = "@") Or (Mid(univers_data_variable(udv), 11, 1) = "C") Then 'another level of indirect addressing. Cant do this.
								disp_error_msg_txt = "Cant do more than 1 level of indirect addressing. Stop and Correct."
								disp_error_msg_variable = ""
								If bypass_find_storage_err_msg Then
									Exit For
								End If
								Display_Error_Msg()
								Exit For
							End If
							Exit For
						End If
					Next udv
					If temp_storage_variable_collating_seq_nr = Nothing Then
						Exit Select
					Else
						temp_storage_variable_collating_seq_nr_for_C_card = temp_storage_variable_collating_seq_nr
						' A stored value of 10000 or more, or a negative one, formats to five
						' characters and is rejected here.
						If Len(temp_storage_variable_collating_seq_nr_for_C_card) <> 4 Then
							disp_error_msg_txt = "Invalid format for CAAA card indirect addressing. Stop and Correct."
							disp_error_msg_variable = (temp_storage_variable_collating_seq_nr_for_C_card)
							Display_Error_Msg()
						Else
							' The "0000" format makes a four-digit code: the first digit is the
							' card number and digits 2 to 4 are the item number. A stored value of
							' 3012 gives "3012", which reads card 3, item 12. Item 0 only tests
							' whether the card exists.
							Get_Card_Item_Data(CInt(Val(Mid(temp_storage_variable_collating_seq_nr_for_C_card, 1, 1))), CInt(Val(Mid(temp_storage_variable_collating_seq_nr_for_C_card, 2, 4))), passed_arg)
						End If
					End If
			End Select
			
			' udv is 0 only when a scan reached an empty entry.
			If udv = 0 Then
				If bypass_find_storage_err_msg Then
					Exit Sub
				End If
				disp_error_msg_txt = "MS is undefined."
				disp_error_msg_variable = arg_value(which_arg)
				Display_Error_Msg()
			End If
		Catch ex As Exception
			MsgBox("Find_Storage rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
	
	Sub Get_Storage_Value()
		'get storage; retval into temp_arg
		
		Try
			
			temp_arg = Nothing
			' A digit 1-9 in arg_ind is a card number, and arg_value is then the item number on
			' that card.
			If InStr("123456789", arg_ind(which_arg)) > 0 Then
				If arg_value(which_arg) = "000" Then
					temp_arg = arg_resolved_value(which_arg)
				Else
					' Both branches return the value already resolved for this argument. An item
					' number past the card's table raises an error, which stops the run.
					Select Case Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
						Case 1 '"s1"
							temp_arg = arg_resolved_value(which_arg)
						Case 2, 3, 4, 5, 7, 9 '"i2", "f4", "d8", b, n1, n2
							temp_arg = arg_resolved_value(which_arg)
					End Select
				End If
			Else
				temp_arg = arg_resolved_value(which_arg)
			End If
		Catch ex As Exception
			MsgBox("Get_Storage_Value rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
	
	Sub Get_Storage_or_Absolute_Value()
		'get storage; retval into temp_arg
		
		Try
			
			'its either a valid declared storage variable, or an absolute number or can be a string in quotes
			temp_arg = Nothing
			If InStr("123456789", arg_ind(which_arg)) > 0 Then 'its a storage variable
				If arg_value(which_arg) = "000" Then
					temp_arg = arg_resolved_value(which_arg)
				Else
					Select Case Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
						Case 1 '"s1"
							temp_arg = arg_resolved_value(which_arg)
						Case 2, 3, 4, 5, 7, 9 '"i2", "f4", "d8", b, n1, n2
							temp_arg = arg_resolved_value(which_arg)
					End Select
				End If
			Else
				' An absolute argument is returned as written, without the resolved value.
				If arg_ind(which_arg) = "a" Then '"a" = absolute
					temp_arg = arg_value(which_arg)
				Else
					temp_arg = arg_resolved_value(which_arg)
				End If
			End If
		Catch ex As Exception
			MsgBox("Get_Storage_or_Absolute_Value rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
	
	Sub Get_Absolute_Value()
		'get absolute value; retval into temp_arg
		
		Try
			
			temp_arg = Nothing
			temp_arg = arg_value(which_arg)
		Catch ex As Exception
			MsgBox("Get_Absolute_Value rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub
End Class
