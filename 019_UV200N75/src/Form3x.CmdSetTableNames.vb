Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    '     universe file variables
    '     universe file variables
    '
    '
    '
    Sub Cmd_Round()
        Try

            '     Round to nearest significant digit
            '     Parse data string to get variable
            '
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            '
            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg
            '
            If temp_arg2 >= 0 Then
                If Val(temp_arg1) < 0 Then
                    ' Adding or subtracting 0.5 before truncating rounds halves away from zero.
                    ' For example, 1250 at digit 2 gives 12.5 + 0.5 = 13, then 1300, and -1250
                    ' gives -13, then -1300.
                    temp_arg1 = Str((Val(temp_arg1) / (10 ^ temp_arg2)) - 0.5)
                Else
                    temp_arg1 = Str((Val(temp_arg1) / (10 ^ temp_arg2)) + 0.5)
                End If
            Else
                If Val(temp_arg1) < 0 Then
                    ' A negative second argument keeps decimals instead. For example, 3.14159 with
                    ' -2 gives 314.159 + 0.5, truncated to 314, then 3.14.
                    temp_arg1 = Str((Val(temp_arg1) * (10 ^ -temp_arg2)) - 0.5)
                Else
                    temp_arg1 = Str((Val(temp_arg1) * (10 ^ -temp_arg2)) + 0.5)
                End If
            End If
            ' Str always writes a period as the decimal separator, so cutting at the first "."
            ' truncates toward zero in any locale. The appended "." keeps InStr from returning 0
            ' when there is no fraction, which would make the Left length -1.
            temp_arg1 = Strings.Left(temp_arg1, InStr(temp_arg1 + ".", ".") - 1)
            If temp_arg2 >= 0 Then
                temp_arg1 = Val(Str(Val(temp_arg1) * (10 ^ temp_arg2)))
            Else
                temp_arg1 = Val(Str(Val(temp_arg1) / (10 ^ -temp_arg2)))
            End If
            '
            which_arg = 1
            update_arg_value = temp_arg1
            Update_Storage_Value()
            '
        Catch ex As Exception
            ' Any failure in a command shows the full exception and calls Quit_Valgen instead of
            ' returning to the caller.
            MsgBox("Cmd_Round rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_Set()
        Try

            '     Set command
            '     Argument 1:store result in variable location
            '     Argument 2:if argument 1=MS,then select master segment
            '                if ind=0 store in absolute value, unless absolute
            '                value is greater than #of segments in data base
            '     Argument 3:value to be moved to variable
            '
            '     Parse data string to get variable
            '
            which_arg = 1
            Get_Absolute_Value()
            temp_arg1 = temp_arg
            '
            '     resolve absolute/indirect addressing for storage variable
            '     only; not numeric values
            '     segment info was assumed if 1-9, otherwise test for MS
            '
            which_arg = 2
            ' A blank, "@" or "C" indicator is looked up as a storage name. Digits 1 to 9 are
            ' taken as a segment number and need no lookup.
            If InStr("123456789", arg_ind(2)) <= 0 Then '    if field is not 1-9, find storage
                Find_Storage(which_arg)
            End If
            '
            which_arg = 3
            Get_Absolute_Value()
            temp_arg3 = temp_arg
            '
            If arg_ind(2) = " " Or arg_ind(2) = "@" Then        '     if it was a master segment
                '
                If udv > 0 Then
                    ' Only the ninth character of the entry changes. It records the type code that
                    ' Cmd_Zero later reads to choose the zero value.
                    Mid(univers_data_variable(udv), 9, 1) = temp_arg1 '     load storage var cat code (A,N,L,I)
                    ' Type codes 1 and 5 hold text, 2 Short, 3 Single, 4 Double, 7 Byte and 9
                    ' Integer. Any other code changes only the type character.
                    Select Case temp_arg1  '     load data content
                        Case 1, 5
                            ' Nothing, an empty string or a numeric 0 all compare equal to Nothing
                            ' here, so each stores the default for the type.
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = " "
                            Else
                                univers_data_variable_storage(udv) = temp_arg3.ToString()
                            End If
                        Case 2
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = CShort(0)
                            Else
                                ' A value out of range for the chosen type raises an overflow,
                                ' which ends the run through the Catch below.
                                univers_data_variable_storage(udv) = CShort(temp_arg3)
                            End If
                        Case 3
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = CSng(0)
                            Else
                                univers_data_variable_storage(udv) = CSng(temp_arg3)
                            End If
                        Case 4
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = CDbl(0)
                            Else
                                univers_data_variable_storage(udv) = CDbl(temp_arg3)
                            End If
                        Case 7
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = CByte(0)
                            Else
                                univers_data_variable_storage(udv) = CByte(temp_arg3)
                            End If
                        Case 9
                            If temp_arg3 = Nothing Then
                                univers_data_variable_storage(udv) = CInt(0)
                            Else
                                univers_data_variable_storage(udv) = CInt(temp_arg3)
                            End If
                    End Select
                Else
                    disp_error_msg_txt = "Couldn't find MS location."
                    disp_error_msg_variable = arg_value(2)
                    Call Display_Error_Msg()
                End If
                ' A master segment store ends here, and the indicator check below applies only to
                ' the other forms.
                Exit Sub
            End If
            '
            If InStr("123456789C", arg_ind(2)) > 0 Then
                which_arg = 2
                update_arg_value = temp_arg3
                Update_Storage_Value()
            Else
                disp_error_msg_txt = "Invalid Argument Indicator"
                disp_error_msg_variable = arg_ind(2)
                Call Display_Error_Msg()
            End If
            '
        Catch ex As Exception
            MsgBox("Cmd_Set rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_Table()
        Try
            '
            '     Table command (Find element location in array)
            '     ARG1:  Address of Table            (0001 thru 0100)
            '     ARG2:  Table row argument location (storage or absolute,MT)
            '     ARG3:  Table row argument number   (0001 thru 9999)
            '     ARG4:  Table col argument location (storage or absolute,MT)
            '     ARG5:  Table col argument number   (0001 thru 9999)
            '     ARG6:  Notfound cmd seq ref num    (0001 thru 9999)
            '

            '     Get table to work with
            '     Parse data string to get table number
            '
            which_arg = 1
            Get_Absolute_Value()
            temp_arg1 = temp_arg
            '
            '     Parse data string to get row argument location
            '
            which_arg = 2
            Get_Storage_or_Absolute_Value()
            temp_arg2 = temp_arg
            '
            '     Parse data string to get row argument number
            '
            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg
            '
            '     Parse data string to get col argument location
            '
            which_arg = 4
            Get_Storage_or_Absolute_Value()
            temp_arg4 = temp_arg
            '
            '     Parse data string to get col arg number
            '
            which_arg = 5
            Get_Storage_or_Absolute_Value()
            temp_arg5 = temp_arg
            '
            '     Parse data string to get Not_found cmd seq nr if given
            '
            which_arg = 6
            Get_Absolute_Value()
            temp_arg6 = temp_arg
            '
            '     find table element location
            '
            Call Find_Table_Element()
            ' The flag is cleared at once so a later command does not see this lookup's failure.
            If found_table_lookup_error Then                '     error status from Find_Table_Element
                found_table_lookup_error = False        '     reset error status
                ' Find_Label takes its label from the argument named by which_arg, so it must be 6
                ' here.
                which_arg = 6
                ' Without a not-found label the command ends and the target storage keeps its old
                ' value.
                If temp_arg6 = Nothing Then
                    Exit Sub                    '     no not found cmd seq arg locn, exit
                Else                          '     not found cmd seq arg locn given, find it
                    bypass_find_label_err_msg = True '     bypass "couldn't find label err msg
                    Call Find_Label()
                    bypass_find_label_err_msg = False '     reset default to show err msg
                    '
                    '     transfer to the not found command seq nr
                    '
                    If udl <> 0 Then
                        ' The first five characters of a label entry hold its command sequence
                        ' number. A udl of 0 leaves the number unchanged, so execution goes on in
                        ' sequence without a message.
                        current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                    End If
                    Exit Sub
                End If
            End If                            '     end of error recovery code
            '     no error occurred.  The row and column indices used by uts
            '     begin with 1 but the arrays here start with index 0.  temp_arg3
            '     and temp_arg5 were adjusted, so this programming handles the
            '     adjusting of the found row and column indexes.
            '
            which_arg = 2
            '
            '     check for interpolation
            '
            Dim interpolate As Boolean = False
            Dim uit_interpolate_value_low As Object = Nothing
            Dim uit_interpolate_value_high As Object = Nothing
            Dim uit_interpolate_element_low As Object = Nothing
            Dim uit_interpolate_element_high As Object = Nothing
            Dim uit_interpolate_value As Double
            Dim uit_interpolate_factor As Double
            Dim uit_interpolate_range As Double
            ' Row interpolation wins when both row and column use search method 4. The neighbour
            ' read is found_row + 1 (or found_col + 1), so the found index must have a next entry.
            If uit_row_search_method(uit) = 4 Then          '    interpolation
                interpolate = True
                ' The fourth index is the column argument number moved from 1-based to 0-based.
                uit_interpolate_element_low = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
                uit_interpolate_element_high = uit_element(uit, uit_found_row + 1, uit_found_col, temp_arg5 - 1)
                uit_interpolate_value_low = uit_row_hdr_value(uit, uit_found_row)
                uit_interpolate_value_high = uit_row_hdr_value(uit, uit_found_row + 1)
                uit_interpolate_value = temp_arg3
            ElseIf uit_col_search_method(uit) = 4 Then          '    interpolation
                interpolate = True
                uit_interpolate_element_low = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
                uit_interpolate_element_high = uit_element(uit, uit_found_row, uit_found_col + 1, temp_arg5 - 1)
                uit_interpolate_value_low = uit_col_hdr_value(uit, uit_found_col)
                uit_interpolate_value_high = uit_col_hdr_value(uit, uit_found_col + 1)
                uit_interpolate_value = temp_arg4
            End If
            If interpolate Then
                interpolate = False
                ' Equal neighbouring headers make the range zero. The division is done in Double,
                ' so it yields Infinity or NaN rather than raising an exception.
                uit_interpolate_range = uit_interpolate_value_high - uit_interpolate_value_low
                uit_interpolate_factor = (uit_interpolate_value - uit_interpolate_value_low) / uit_interpolate_range
                ' This is linear interpolation between the two neighbouring entries. For example,
                ' headers 10 and 20 holding 100 and 200, with a search value of 14, give a factor
                ' of 0.4 and a result of 140. Values outside the two headers extrapolate along the
                ' same line.
                update_arg_value = (uit_interpolate_element_high - uit_interpolate_element_low) * uit_interpolate_factor + uit_interpolate_element_low
            Else
                update_arg_value = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
            End If
            ' The result goes to the row argument location because which_arg is still 2 here.
            Call Update_Storage_Value()
            '
        Catch ex As Exception
            MsgBox("Cmd_Table rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_Transfer()
        Try

            '     Transfer to label
            '     Parse data string to get label
            '
            which_arg = 1
            Get_Absolute_Value()
            bypass_find_label_err_msg = True '     bypass "couldn't find label err msg
            Find_Label()
            bypass_find_label_err_msg = False '     reset default to show err msg
            '
            If udl <> 0 Then
                current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
            End If
            '
        Catch ex As Exception
            MsgBox("Cmd_Transfer rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_Zero()
        Try
            '
            '     Zero numeric variables
            '     Parse data string to get variable range
            '
            Dim range_from As Integer
            Dim ctr1 As Integer
            Dim range_thru As Integer
            which_arg = 1
            Get_Absolute_Value()
            temp_arg1 = temp_arg
            range_from = temp_arg1
            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg
            range_thru = temp_arg2
            ' A from value above thru zeroes nothing. Each number is looked up as a three-digit
            ' storage name, for example 7 as "007".
            For ctr1 = range_from To range_thru
                which_arg = 3                     '     find storage
                ' This overwrites the command's third argument slot, because Find_Storage reads
                ' the name from arg_value(3).
                arg_ind(3) = " "                  '     avoid error check (arg3 not required)
                arg_value(3) = Format(ctr1, "000")    '     let storage equal ctr1
                ' The flag is restored after each call because every other command expects the
                ' message to show.
                bypass_find_storage_err_msg = True    '     bypass error msg
                Find_Storage(3)
                bypass_find_storage_err_msg = False   '     restore default for all others
                ' Missing names are skipped without a message, and unlisted type codes keep their
                ' value. Text becomes a blank and numbers become a zero of their own type.
                If udv > 0 Then
                    Select Case Mid(univers_data_variable(udv), 9, 1) '     storage var cat code
                    Case 1, 5
                        univers_data_variable_storage(udv) = " "
                    Case 2
                        univers_data_variable_storage(udv) = CShort(0)
                    Case 3
                        univers_data_variable_storage(udv) = CSng(0)
                    Case 4
                        univers_data_variable_storage(udv) = CDbl(0)
                    Case 7
                        univers_data_variable_storage(udv) = CByte(0)
                    Case 9
                        univers_data_variable_storage(udv) = CInt(0)
                    End Select
                End If
            Next ctr1
            '
        Catch ex As Exception
            MsgBox("Cmd_Zero rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_FactorName()
        Try

            '     Factor name
            '     Parse data string to get variable and resolve addresses
            '
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            '
            '     if 2nd arg is ind=C, then resolve addresses
            '
            which_arg = 2
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = arg_ind(which_arg)
                Call Display_Error_Msg()
                Exit Sub
            End If
            '
            If arg_ind(which_arg) = "C" Then
                ' A resolved address holds the segment digit in character 1 and the item number in
                ' characters 2 to 5, both 1-based. For example, "20015" reads nf_name(1, 14).
                update_arg_value = Form1.nf_name(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                ' Without C, the indicator digit is the segment and the argument value is the
                ' item.
                update_arg_value = Form1.nf_name(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If
            '
            which_arg = 1
            Call Update_Storage_Value()
            '
        Catch ex As Exception
            MsgBox("Cmd_FactorName rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_LevelName()
        Try

            '     Level name
            '     Parse data string to get variable
            '
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            '
            '     check validity of arg indicator (1st level)
            '
            which_arg = 2
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = arg_ind(which_arg)
                Call Display_Error_Msg()
                Exit Sub
            End If
            '
            '     check if factor is categorical
            '
            If arg_ind(which_arg) = "C" Then                 '     resolve the factor addresses
                ' Type 5 marks a categorical item. Any other type stops the command before storage
                ' is written.
                If Form1.nf_type(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1) <> 5 Then
                    disp_error_msg_txt = "Card-Item is not Categorical Type"
                    disp_error_msg_variable = arg_ind(which_arg)
                    Call Display_Error_Msg()
                    Exit Sub
                End If
            ElseIf Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1) <> 5 Then
                disp_error_msg_txt = "Card-Item is not Categorical Type"
                disp_error_msg_variable = arg_ind(which_arg)
                Call Display_Error_Msg()
                Exit Sub
            End If
            '
            '     find the level name
            '
            Dim seg_nr As Short
            Dim nf_cat_levels As Byte
            If arg_ind(which_arg) = "C" Then
                seg_nr = Form1.nf_level_seg(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
                nf_cat_levels = Form1.nf_cat_levels(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                seg_nr = Form1.nf_level_seg(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                nf_cat_levels = Form1.nf_cat_levels(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If
            If arg_resolved_value(which_arg) < 0 Or arg_resolved_value(which_arg) >= nf_cat_levels Then
                disp_error_msg_txt = "Level Value outside Item's Level Count"
                disp_error_msg_variable = arg_resolved_value(which_arg)
                Call Display_Error_Msg()
                Exit Sub
            End If
            ' The segment number is 1-based, but the resolved level value indexes nl_name
            ' unchanged.
            update_arg_value = Form1.nl_name(seg_nr - 1, arg_resolved_value(which_arg))
            '
            which_arg = 1
            Call Update_Storage_Value()
            '
        Catch ex As Exception
            MsgBox("Cmd_LevelName rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
    Sub Cmd_Solicit()
        Try
            '     Solicit command
            '     Parse data string to get variable
            '
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            Dim old_message As String = lbl_status.Text
            lbl_status.Text = "Status = Awaiting Response"
            ' The response may be no longer than the current stored value, and a cancel stores
            ' that many spaces, so the stored width stays the same.
            Dialog1.txt_response.MaxLength = (Len(temp_arg1))
            Dialog1.txt_response.Focus()
            Dialog1.ShowDialog()
            lbl_status.Text = old_message
            Me.Refresh() ' repaint screen (to erase mark from job# counter)
            If Dialog1.DialogResult = DialogResult.OK Then
                update_arg_value = Dialog1.txt_response.Text
            Else
                update_arg_value = Space(Len(temp_arg1))
            End If
            ' The box is cleared so the next solicit starts empty.
            Dialog1.txt_response.Text = ""
            Call Update_Storage_Value()
            '
        Catch ex As Exception
            MsgBox("Cmd_Solicit rtn failed: " & ex.ToString)
            Call Quit_Valgen()
        End Try
    End Sub
End Class
