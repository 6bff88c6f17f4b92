Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    'Member Vars


    Sub Cmd_GetSelfil()
        ' by definition should be postioned at the '00402 ' line already...This findns will basically bump it
        ' then it will position at the next '00402 ' or EOF.
        '2011 no need for this anymore - gonna use the array approach.
        Try
            ' The flags, counters and Form1 fields are passed in and read back afterwards, so the
            ' branches below depend on what SelFil leaves in Abort, EOFile and b_processed_count.
            Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, Form1.temp_selfil_line, Form1.temp_chain_selfil_line, _
                             Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, _
                             b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)

            ' Abort and EOFile get the same handling: jump to the label named in argument 1,
            ' ending the selection loop.
            If Abort Then
                which_arg = 1
                Find_Label()
                If udl > 0 Then
                    ' Columns 1–5 of the label record hold the sequence number the command list
                    ' resumes at.
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                Else
                    ' With no matching label, the program counter is left alone, so execution
                    ' continues with the next command.
                    disp_error_msg_txt = "You have hit a EOF condition with an invalid Label, check logic.  Falling thru to next statement."
                    disp_error_msg_variable = ""
                    Display_Error_Msg()
                End If
            ElseIf EOFile Then
                which_arg = 1
                Find_Label()
                If udl > 0 Then
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                Else
                    disp_error_msg_txt = "You have hit a EOF condition with an invalid Label, check logic.  Falling thru to next statement."
                    disp_error_msg_variable = ""
                    Display_Error_Msg()
                End If

            Else
                'still have staff either in 00401 so display
                If progress_bar_max_set Then
                    '2010 do nothing...already setup
                Else 'set-it-up
                    ' The flag limits the setup to one time, so the bar is not reset while the
                    ' command is repeated through the loop.
                    progress_bar_max_set = True
                    ' The maximum is the smaller of the two counts. For example, find_nr 500 and
                    ' 2000 base records give a maximum of 500.
                    If Form1.u011_find_nr < b_max_base_rcds Then
                        ProgressBar1.Maximum = Form1.u011_find_nr
                    Else
                        ProgressBar1.Maximum = b_max_base_rcds
                    End If
                    ProgressBar1.Value = 1
                    ProgressBar1.Refresh()
                    ProgressBar1.Update()
                    ProgressBar1.BringToFront()
                    Me.Activate()
                    Me.Visible = True
                End If

                ' The check stops the value from passing Maximum, which the ProgressBar control
                ' does not allow.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    If Form1.u011_find_nr < b_max_base_rcds Then
                        ProgressBar1.Value = ProgressBar1.Value + 1
                    Else
                        ' Larger runs advance by the records SelFil reports as processed, clamped
                        ' to Maximum. For example, value 990, count 25 and maximum 1000 give 1000.
                        ProgressBar1.Value = Math.Min(ProgressBar1.Value + b_processed_count, ProgressBar1.Maximum)
                    End If
                End If

            End If

        Catch ex As Exception
            ' A failure here stops the whole run instead of letting the command list continue.
            MsgBox("Cmd_GetSelfil rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Calls a subroutine: the label is found from argument 1, the return depth and return address
    ''' are stored in that label's record, and control moves to the label.
    ''' </summary>
    Sub Cmd_GoSub()
        ' only got arg_1

        ' push the program counter for UIT Exec_Command routine
        ' load the appropriate label or Error out

        Try
            which_arg = 1
            Get_Absolute_Value()

            Find_Label()
            ' When no label is found, nothing changes and the next command runs.
            If udl <> 0 Then

                '2011 slightly different process (now the return level is formatted field per label.

                return_level += 1
                ' The nesting depth goes into columns 12–13 as two digits. For example, depth 0
                ' becomes 1 and is written as "01".
                Mid$(univers_data_label(udl), 12, 2) = Format(return_level, "00")
                ' The current sequence number goes into columns 14–17 as the return address. It
                ' must be saved before the next line overwrites the program counter. For example,
                ' 37 is written as "0037".
                Mid$(univers_data_label(udl), 14, 4) = Format(current_command_seq_nr, "0000")  'return-to address

                current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
            End If
        Catch ex As Exception
            MsgBox("Cmd_GoSub rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Compares argument 1 with argument 3 using the operator text in argument 2, and on a match
    ''' calls the subroutine labelled by argument 4, exactly as Cmd_GoSub does.
    ''' </summary>
    Sub Cmd_ConditionalGoSub()

        Try

            Dim a As String
            Dim b As Boolean
            Dim c As Integer

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg

            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            ' The padding only runs when both values are set and both are strings.
            If temp_arg1 = Nothing Then
            ElseIf temp_arg3 = Nothing Then
            Else
                If temp_arg1.GetType.Name = "String" Then
                    If temp_arg3.GetType.Name = "String" Then
                        ' The shorter string is padded with trailing spaces so two values that
                        ' differ only in trailing blanks compare equal. For example, "AB" against
                        ' "AB  " becomes "AB  " against "AB  ".
                        If Len(temp_arg1) <> Len(temp_arg3) Then
                            If Len(temp_arg1) > Len(temp_arg3) Then
                                For c = 1 To Len(temp_arg1) - Len(temp_arg3)
                                    temp_arg3 = temp_arg3 & " "
                                Next
                            Else
                                For c = 1 To Len(temp_arg3) - Len(temp_arg1)
                                    temp_arg1 = temp_arg1 & " "
                                Next
                            End If
                        End If
                    End If
                End If
            End If

            ' The comparison is first reduced to one of three outcomes. The operator is then
            ' checked against the set of operators that outcome satisfies.
            If temp_arg1 = temp_arg3 Then
                a = "="
            ElseIf temp_arg1 > temp_arg3 Then
                a = ">"
            Else
                a = "<"
            End If
            ' An operator text outside =, <>, <, >, <=, >= matches nothing, so no branch is taken.
            ' For example, 5 against 3 gives ">", which satisfies ">", ">=" and "<>".
            b = False
            If a = "=" Then
                If temp_arg2 = "=" Or temp_arg2 = ">=" Or temp_arg2 = "<=" Then
                    b = True
                End If
            ElseIf a = ">" Then
                If temp_arg2 = ">" Or temp_arg2 = ">=" Or temp_arg2 = "<>" Then
                    b = True
                End If
            Else
                If temp_arg2 = "<" Or temp_arg2 = "<=" Or temp_arg2 = "<>" Then
                    b = True
                End If
            End If
            ' The return bookkeeping below duplicates Cmd_GoSub, so a change to the label record
            ' layout has to be made in both places.
            If b Then
                '26-APR-2006 need to understand why the following code is not global and at cmd_call.

                which_arg = 4
                Find_Label()
                If udl <> 0 Then
                    '2011 slightly different process (now the return level is formatted field per label.

                    return_level += 1
                    Mid$(univers_data_label(udl), 12, 2) = Format(return_level, "00")
                    Mid$(univers_data_label(udl), 14, 4) = Format(current_command_seq_nr, "0000")  'return-to address

                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                End If
            End If
        Catch ex As Exception
            MsgBox("Cmd_ConditionalGoSub rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same comparison as Cmd_ConditionalGoSub, but on a match it only moves the program
    ''' counter to the label in argument 4 and records no return depth or address.
    ''' </summary>
    Sub Cmd_ConditionalGoTo()

        Try

            Dim a As String
            Dim b As Boolean
            Dim c As Integer

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg

            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            If temp_arg1 = Nothing Then
            ElseIf temp_arg3 = Nothing Then
            Else
                'might be working with two strings, test for length being equal , if not pad to longest.
                If temp_arg1.GetType.Name = "String" Then
                    If temp_arg3.GetType.Name = "String" Then
                        If Len(temp_arg1) <> Len(temp_arg3) Then
                            If Len(temp_arg1) > Len(temp_arg3) Then
                                For c = 1 To Len(temp_arg1) - Len(temp_arg3)
                                    temp_arg3 = temp_arg3 & " "
                                Next
                            Else
                                For c = 1 To Len(temp_arg3) - Len(temp_arg1)
                                    temp_arg1 = temp_arg1 & " "
                                Next
                            End If
                        End If
                    End If
                End If
            End If

            If temp_arg1 = temp_arg3 Then
                a = "="
            ElseIf temp_arg1 > temp_arg3 Then
                a = ">"
            Else
                a = "<"
            End If
            b = False
            If a = "=" Then
                If temp_arg2 = "=" Or temp_arg2 = ">=" Or temp_arg2 = "<=" Then
                    b = True
                End If
            ElseIf a = ">" Then
                If temp_arg2 = ">" Or temp_arg2 = ">=" Or temp_arg2 = "<>" Then
                    b = True
                End If
            Else
                If temp_arg2 = "<" Or temp_arg2 = "<=" Or temp_arg2 = "<>" Then
                    b = True
                End If
            End If
            ' which_arg is reset to 4 because Find_Label reads the slot selected by which_arg.
            If b Then
                which_arg = 4
                Find_Label()
                If udl <> 0 Then
                    'ok point the list pointer at the label
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                End If
            End If
        Catch ex As Exception
            MsgBox("Cmd_ConditionalGoTo rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Sets uit_current_pointer from argument 1 and then loads the include table from that
    ''' position.
    ''' </summary>
    Sub Cmd_IncludeTable()
        ' only got arg_1
        ' not sure if value should be tested to be numeric of not (i think yes!)

        Try
            which_arg = 1
            Get_Absolute_Value()
            ' Val reads the leading numeric part of the text. Text with no leading digits gives 0.
            uit_current_pointer = CDbl(Val(temp_arg))
            Load_Include_Table()

        Catch ex As Exception
            MsgBox("Cmd_IncludeTable rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' The Try block is empty, so running this command only continues to the next command.
    ''' </summary>
    Sub Cmd_Label()
        'NADA - nothing do ... all ready loaded 
        Try

        Catch ex As Exception
            MsgBox("Cmd_Label rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the stored value of a given level of a categorical item and writes it into the
    ''' storage variable in argument 1.
    ''' </summary>
    Sub Cmd_LevelValue()
        'assign variable a value associated with specified level of a categorical card-item
        'assume that LevelValue is never called for non-PP runs and only once per loop

        Try

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            which_arg = 2
            ' Only the indicator characters 1–9 and C are accepted. Any other indicator reports an
            ' error and leaves argument 1 unchanged.
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = CStr(arg_ind(which_arg))
                Display_Error_Msg()
                Exit Sub
            End If
            'data arg_ind>0 for base data; arg_ind<0 for other special processing instructions; 
            'to be more robust should maybe split between method of addressing single or multiple valued 
            'card-item ids (but these would need to be processed differently for base- versus standard-
            'based procesing.
            If arg_ind(which_arg) = "C" Then
                'only check for data cat if base-file processing, else assume test has been done by above call
                If Form1.nf_type(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1) <> 5 Then
                    ' With indicator C, the resolved address is split into a table row (character
                    ' 1) and a column (characters 2–5), each converted to a zero-based index. For
                    ' example, "20015" checks nf_type(1, 14), which must be type 5.
                    disp_error_msg_txt = "Card-Item is not Categorical Type"
                    disp_error_msg_variable = CStr(arg_ind(which_arg))
                    Display_Error_Msg()
                    Exit Sub
                End If
            ElseIf Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1) <> 5 Then
                disp_error_msg_txt = "Card-Item is not Categorical Type"
                disp_error_msg_variable = CStr(arg_ind(which_arg))
                Display_Error_Msg()
                Exit Sub
            End If

            Dim temp_cat_levels As Byte
            Dim temp_level_seg As Short

            If arg_ind(which_arg) = "C" Then
                'like above, only valid if "C" means base-file processing, else assume test has been 
                'done by above call
                temp_level_seg = Form1.nf_level_seg(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
                temp_cat_levels = Form1.nf_cat_levels(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                temp_level_seg = Form1.nf_level_seg(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                temp_cat_levels = Form1.nf_cat_levels(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If
            ' Valid levels run from 0 to the level count minus 1. For example, a count of 4 allows
            ' levels 0–3.
            If arg_resolved_value(which_arg) < 0 Or arg_resolved_value(which_arg) >= temp_cat_levels Then
                disp_error_msg_txt = "Level Value outside Item's Level Count"
                disp_error_msg_variable = arg_resolved_value(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If
            ' The level segment is one-based, so it is reduced by 1 before indexing nl_value. The
            ' level itself is used as given.
            update_arg_value = Form1.nl_value(temp_level_seg - 1, arg_resolved_value(which_arg))
            ' which_arg must point back at argument 1 because Update_Storage_Value writes
            ' update_arg_value into that slot.
            which_arg = 1
            Update_Storage_Value()
        Catch ex As Exception
            MsgBox("Cmd_LevelValue rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the print file on first use, fetches four arguments, and lets argument 3 choose the
    ''' formatting routine. All four routines read the temp_arg fields set here.
    ''' </summary>
    Sub Cmd_Print()

        Try
            If Not print_file_open Then
                Cmd_Print_Open_File()
            End If

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            which_arg = 3
            Get_Absolute_Value()
            temp_arg3 = temp_arg

            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            ' Codes 256, 257 and 258 each have their own routine. Every other code is taken as an
            ' index into the number-format table.
            Select Case temp_arg3
                Case "256"
                    Cmd_Print_256_Processing()

                Case "257"
                    Cmd_Print_257_Processing()

                Case "258"
                    Cmd_Print_258_Processing()

                Case Else
                    Cmd_Print_1_255_Processing()

            End Select
        Catch ex As Exception
            MsgBox("Cmd_Print rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Appends argument 1 to the print buffer as a fixed-width field. The width is the length of
    ''' the format string chosen by argument 3.
    ''' </summary>
    Sub Cmd_Print_1_255_Processing()

        Try
            ' Val turns the code text into the table index. For example, "12" selects
            ' nr_format(12).
            Dim temp_nr_format As String = Form1.nr_format(Val(temp_arg3))
            Dim temp_len As Integer = Len(temp_nr_format)

            ' RSet right-justifies the formatted value within the format's length and keeps only
            ' the leftmost characters if it is longer. For example, format "##0.00" (width 6) and
            ' 3.14159 give "  3.14".
            print_buffer = print_buffer & RSet(Format(temp_arg1, temp_nr_format), temp_len)
            ' The column counter advances by the field width, keeping it in step with the text
            ' just appended.
            last_print_pos = last_print_pos + temp_len

        Catch ex As Exception
            MsgBox("Cmd_Print_1_255_Processing rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

End Class
