Imports Univers
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO

Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    'v7.5

    '2/16/12 7.0.45 added code to support updating data UVAL DM_DATABASE, not LY$COMP

#Region " Windows Form Designer generated code "

#End Region

    Public Sub Parse_Arguments()

        'I don't know what to do if there arent' enough command line arguments.

        Try
            Dim i As Integer
            Dim done, done_slash_loop As Boolean
            Dim count As Integer
            Dim end_arg As Object
            Dim single_arg As String


            ' Slots 1 to 6 are cleared first, so an argument the line does not supply reads as
            ' Nothing, and so does a long argument not handled below.
            For i = 1 To 6
                arg_ind(i) = Nothing
                arg_value(i) = Nothing
                arg_resolved_addr(i) = Nothing
                arg_resolved_value(i) = Nothing
            Next

            ' A blank is appended so the last argument also ends at a space; without it InStr
            ' would find no terminator for the final argument.
            current_command_line = current_command_line & " "
            current_arg = 1
            i = 1
            ' count is the length before the appended blank; parsing stops once i reaches it.
            count = Len(current_command_line) - 1
            done = False

            ' The command word is the text before the first space, for example "s" or "P"; the
            ' rules below depend on it.
            single_arg = Mid(current_command_line, i, InStr(current_command_line, " ") - 1)
            i = i + Len(single_arg)

            While Not done

                'strip away all the blank spaces (extra ones) between args.
                done_slash_loop = False
                ' Runs of blanks between arguments are skipped.
                While Not done_slash_loop
                    If Mid(current_command_line, i, 1) = " " Then
                        i = i + 1
                    Else
                        done_slash_loop = True
                    End If
                End While

                '4/24/00 if its a s cmd, and the current_arg = 3 then take it to the end of
                'the line.  This allows for lower and mixed casing on the end of the line.
                If single_arg = "s" Then '1/7/09 added "1" as sub command of s, allow no spaces.
                    If current_arg = 3 Then
                        ' The third argument of an s command takes the rest of the line with
                        ' trailing blanks trimmed, so it may contain spaces and mixed case; i then
                        ' moves past the end and the loop stops.
                        end_arg = RTrim(Mid(current_command_line, i))
                    Else
                        end_arg = Mid(current_command_line, i, InStr(Mid(current_command_line, i), " ") - 1)
                    End If
                ElseIf single_arg = "P" Then '1/7/09 added the ability to handle mixed case on last two arguments of P cmd.
                    If current_arg = 4 Then
                        ' The fourth argument of a P command is always taken from column 15 to the
                        ' end of the line, whatever spacing came before it, so it can hold spaces
                        ' and mixed case.
                        end_arg = RTrim(Mid(current_command_line, 15))
                    Else
                        end_arg = Mid(current_command_line, i, InStr(Mid(current_command_line, i), " ") - 1)
                    End If
                Else
                    end_arg = Mid(current_command_line, i, InStr(Mid(current_command_line, i), " ") - 1)
                End If

                i = i + Len(end_arg)

                'for args that are 3 chars or less they are always a constants.
                'disp CONST) & "varname        " but if its not a SET cmd then make sure deci-value is 4 long.
                'dont't look for a match in the ConstantNames.
                If Len(end_arg) < 4 Then
                    If single_arg = "s" Then
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = end_arg
                    ElseIf single_arg = "P" And current_arg <> 1 Then 'if its a const, and not the filename isd the arg a constant.
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = end_arg
                    Else
                        'now handle the special case of the "array argument'.
                        If Mid(end_arg, 1, 1) = "a" Then
                            ' "a" followed by a number marks an array argument; only the number is
                            ' kept.
                            arg_ind(current_arg) = "a"
                            arg_value(current_arg) = CShort(Val(Mid(end_arg, 2)))
                        Else
                            arg_ind(current_arg) = " "
                            arg_value(current_arg) = end_arg
                            ' Error messages are suppressed only around this lookup, because a
                            ' short constant need not name a variable; udv > 0 means a match was
                            ' found.
                            bypass_find_storage_err_msg = True '1/7/09
                            Find_Storage(current_arg) ' 12/28/09
                            bypass_find_storage_err_msg = False '1/7/09
                            If udv > 0 Then
                                arg_resolved_value(current_arg) = univers_data_variable_storage(udv) '5/20/00 added for display arg purposes.
                            Else
                                arg_resolved_value(current_arg) = Nothing
                            End If
                        End If
                    End If
                End If

                If Len(end_arg) > 4 Then

                    If single_arg = "s" Or single_arg = "P" Then
                        'catch embedded strings in set  & or print cmds.  disp CONST) & "varname        " or disp VAR) & "varname        "
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = end_arg
                    Else
                        'now handle the special case of the "array argument'.
                        If Mid(end_arg, 1, 1) = "a" Then
                            arg_ind(current_arg) = "a"
                            arg_value(current_arg) = CShort(Val(Mid(end_arg, 2)))
                        End If
                    End If

                End If


                If Len(end_arg) = 4 Then

                    'past here end_arg length always 4 long.  We don't have to worry about anymore embedded strings.

                    'if it's a "s" command, and the current arg is not 2 then leave resolution until execute time., and will fall into ResolveIt).
                    If single_arg = "s" And current_arg <> 2 Then
                        'disp with absolute designators and with long desplayname. disp CONST) & "COMMONNAME    " or disp VAR) & "COMMON"
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = end_arg

                        'dont't look for a match in the ConstantNames.
                    ElseIf single_arg = "P" And current_arg <> 1 Then 'if its a const, and not the filename isd the arg a constant.
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = end_arg

                    Else

                        'the following discovers the first char. of end_arg as either a const or var.  The next 3 chars are always a number.
                        'now handle the special cases of the "array argument', 'disp to a column, and 'disp to a line.
                        Dim y As String
                        ' A 4-character argument is an indicator character plus a 3-digit number,
                        ' for example "1023" gives indicator "1" and value 23.
                        y = Mid(end_arg, 1, 1)
                        arg_ind(current_arg) = y
                        arg_value(current_arg) = CShort(Val(Mid(end_arg, 2, 4)))
                        Select Case y
                            Case 1 To 9
                                Get_Card_Item_Data(arg_ind(current_arg), arg_value(current_arg), current_arg)
                            Case "a"
                                'nop happens in resolveit.
                            Case "@"
                                'the next 2 lines of code were added 12/28/99.  It's done when display by col or row.
                                Find_Storage(current_arg)
                                If udv > 0 Then
                                    ' Columns 12 to 14 of the variable entry are kept as the
                                    ' resolved address for the debug display.
                                    arg_resolved_addr(current_arg) = Mid(univers_data_variable(udv), 12, 3) '5/20/00 added for display arg purposes.
                                    arg_resolved_value(current_arg) = univers_data_variable_storage(udv)
                                Else
                                    arg_resolved_addr(current_arg) = 0
                                    arg_resolved_value(current_arg) = 0
                                End If
                            Case "C" 'handles case #29 variables such as C1234)A  var name etc.
                                Find_Storage(current_arg)
                                If udv > 0 Then
                                    arg_resolved_addr(current_arg) = univers_data_variable_storage(udv).ToString '5/20/00 added for display arg purposes.
                                Else
                                    arg_resolved_addr(current_arg) = 0
                                    arg_resolved_value(current_arg) = 0
                                End If
                            Case Else
                                disp_error_msg_txt = "Something wrong with args."
                                disp_error_msg_variable = end_arg
                                Display_Error_Msg()
                        End Select
                    End If
                End If

                If i >= count Then
                    done = True
                End If

                current_arg = current_arg + 1
            End While
        Catch ex As Exception
            MsgBox("Parse_Arguments rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Execute_Commands()
        Try
            'v7.2 moved the code to create/show/hide debug windows to here.
            If debug_turned_on Then
                ' The debug windows are built only once; after that they are just shown again.
                If Not form_debug_code_created Then
                    Create_Form_Debug_Code()
                    Create_Form_Debug_Args()
                    If rb_display_variables.Checked = True Then
                        Create_Form_Debug_Variables()
                    End If
                    Populate_Debug_Code_Listbox()
                    form_debug_code_created = True
                Else
                    Form_Debug_Code.Visible = True
                    Form_Debug_Args.Visible = True
                    If rb_display_variables.Checked = True Then
                        Form_Debug_Variables.Visible = True
                    End If
                    Form_Debug_Code.Focus()
                End If
            Else
                If Form_Debug_Code.Visible Then
                    Form_Debug_Code.Visible = False
                    Form_Debug_Args.Visible = False
                    If rb_display_variables.Checked = True Then
                        Form_Debug_Variables.Visible = False
                    End If
                End If
            End If

            ' For a String, = Nothing is also true for an empty string, so a blank or missing line
            ' ends the script through Cmd_Quit.
            If univers_data(current_command_seq_nr) = Nothing Then
                Cmd_Quit()
                Exit Sub
            End If

            Dim command_line As String
            command_line = univers_data(current_command_seq_nr)
            current_command_line = command_line 'v7.2

            If InStr("!cQRAOfgGiI(LvPrstTzNnFM", Mid(current_command_line, 1, 1)) > 0 Then
                ' The commands !, c, Q and R take no arguments, so the argument slots are not
                ' parsed for them.
                If Not InStr("!cQR", Mid(current_command_line, 1, 1)) > 0 Then
                    Parse_Arguments()
                End If
            Else
                disp_error_msg_txt = "Invalid Command."
                disp_error_msg_variable = Mid(current_command_line, 1, 1)
                Display_Error_Msg()
            End If

            'control vis of code window to match grid, highlight/unhighlite in code window, change arg info.
            If form_debug_code_created Then
                ' The list box is zero-based while sequence numbers start at 1.
                Form_Debug_Code_Listbox.SelectedIndex = current_command_seq_nr - 1
                Populate_Debug_Args_Listbox()
                If rb_display_variables.Checked = True Then
                    Populate_Debug_Variables_Listbox()
                End If
                My.Application.DoEvents()
                Me.Focus()
            Else '3/14/12 7.0.47 added the code below to improve the use of the DoEvents.
                ' Without debug windows, events are pumped only after a g command has run, not on
                ' every line.
                If how_many_get_selfils > 0 Then
                    how_many_get_selfils = 0
                    My.Application.DoEvents()
                    Me.Focus()
                End If
            End If

            Select Case Mid(current_command_line, 1, 1)
                Case "!"
                    Cmd_Comment()
                Case "c"
                    Cmd_Clear()
                Case "Q"
                    Cmd_Quit()
                Case "R"
                    Cmd_Return()
                Case "A"
                    Cmd_Action()
                Case "O" 'copy one factor file to another cmd.
                    Cmd_CopyMS()
                Case "f"
                    Cmd_Display()
                Case "g" 'a 2 char. cmd, the second char is an integer.
                    If update_database Then '3/14/12 7.0.45
                        ' A pending database update is written before the next g command fetches
                        ' the next record, and only once, because the flag is then cleared.
                        Form1.rtn.Btrieve_Update(Abort, EOFile, Form1.u011_key_nr, Form1.u011_low_value, Form1.temp_selfil_line, 1, b_series_card_present)
                        update_database = False
                    End If
                    Cmd_GetSelfil()
                    how_many_get_selfils = how_many_get_selfils + 1 '3/14/12 7.0.47
                Case "G"
                    Cmd_GoSub()
                Case "i" 'a 2 char. cmd, the second char is an integer.
                    Cmd_ConditionalGoSub()
                Case "I" 'a 2 char. cmd, the second char is an integer.
                    Cmd_ConditionalGoTo()
                Case "("
                    Cmd_IncludeTable() '4/23/00.
                Case "L"
                    Cmd_Label()
                Case "v"
                    Cmd_LevelValue()
                Case "P"
                    Cmd_Print()
                Case "r"
                    Cmd_Round()
                Case "s"
                    Cmd_Set()
                Case "t" 'a 2 character cmd.
                    Cmd_Table() '5/20/00 added type t command.
                Case "T" 'single char. cmd, where T0 thru T9 is a common transfer area.
                    Cmd_Transfer()
                Case "z"
                    Cmd_Zero()
                Case "N"
                    Cmd_FactorName()
                Case "n"
                    Cmd_LevelName()
                Case "F"
                    Cmd_Solicit()
                Case "M"
                    Cmd_Midstring()
                Case Else
                    disp_error_msg_txt = "Invalid Command."
                    disp_error_msg_variable = Mid(current_command_line, 1, 1)
                    Display_Error_Msg()
                    Exit Sub
            End Select

            ' The number advances after the command runs, so a Return that loads a stored number
            ' resumes on the line after it. An invalid command exits before this and does not
            ' advance.
            current_command_seq_nr = current_command_seq_nr + 1

            If debug_turned_on Then
                If rb_debug_fast.Checked = True Then
                    Thread.Sleep(10)
                ElseIf rb_debug_normal.Checked = True Then
                    ' Step delay: 10 ms for fast, 1 second for normal, 2 seconds otherwise.
                    Thread.Sleep(1000)
                Else
                    Thread.Sleep(2000)
                End If
            End If
        Catch ex As Exception
            MsgBox("Execute_Commands rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_Action()
        Try

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Storage_or_Absolute_Value()
            temp_arg2 = temp_arg

            which_arg = 3
            Get_Absolute_Value()
            temp_arg3 = temp_arg

            which_arg = 4
            Get_Storage_or_Absolute_Value()
            temp_arg4 = temp_arg

            ' Argument 3 is the operator applied to arguments 2 and 4. With an unknown operator,
            ' argument 1 is written back with its own value.
            Select Case temp_arg3
                Case "+"
                    temp_arg1 = temp_arg2 + temp_arg4
                Case "-"
                    temp_arg1 = temp_arg2 - temp_arg4
                Case "*"
                    temp_arg1 = temp_arg2 * temp_arg4
                Case "/"
                    ' "/" always gives a floating result, even for whole-number operands.
                    temp_arg1 = temp_arg2 / temp_arg4
                Case "^"
                    temp_arg1 = temp_arg2 ^ temp_arg4
                Case "&"
                    temp_arg1 = temp_arg2 & temp_arg4
            End Select

            which_arg = 1
            update_arg_value = temp_arg1
            Update_Storage_Value()

        Catch ex As Exception
            MsgBox("Cmd_Action rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_Comment()
        Try

        Catch ex As Exception
            MsgBox("Cmd_Comment rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_Clear()
        Try
            ' Clears all 24 rows to 80 blanks; disp_line is used with rows 1 to 24.
            For disp_index = 1 To 24
                disp_line(disp_index) = Space(80)
            Next disp_index
            Display_Lines()
        Catch ex As Exception
            MsgBox("Cmd_Clear rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Quit()
        Try
            Dim response As MsgBoxResult, OS As String
            processed_quit = True

            ' The database is closed before the print prompt, so it is closed whichever answer is
            ' given.
            Form1.rtn.Btrieve_Close(Abort, EOFile) 'v7.2

            If print_file_open Then
                response = MsgBox("You have created a Print file.  Do you wish to Print it?", MsgBoxStyle.YesNo, "Valgen Report")
                If response = MsgBoxResult.No Then
                    ' The writer is closed before the file is deleted or handed on, so it is
                    ' complete and no longer locked.
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else
                    sw.Close()
                    '12/22/12 Added line below.
                    OS = Form1.rtn.universp_exe & " /YES /VALGEN=" & Chr(34) & print_pathfile & Chr(34)
                    ' The print program gets the file path in quotes, so spaces in the path
                    ' survive, and Shell waits for it to exit.
                    Shell(my_path & "\" & OS, AppWinStyle.NormalFocus, True)
                End If
                ' Reset so that a later quit does not offer to print again.
                print_file_open = False
            End If

        Catch ex As Exception
            MsgBox("Cmd_Quit rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_Return()
        Try
            ' With no pending return the error is shown and execution continues with the next
            ' line.
            If return_level = 0 Then
                disp_error_msg_txt = "You have hit a Return with no returning Label, check logic.  Falling thru to next statement."
                disp_error_msg_variable = ""
                Display_Error_Msg()
            Else
                Find_Latest_Return()
                ' If no label is found, the sequence number and return_level stay unchanged.
                If udl <> 0 Then
                    ' The label entry holds the return level in columns 12 to 13 and the return
                    ' sequence number from column 14; both are reset below once they are used.
                    current_command_seq_nr = CInt(Val(Mid(univers_data_label(udl), 14, 17)))
                    Mid(univers_data_label(udl), 12, 2) = "00"
                    Mid(univers_data_label(udl), 14, 4) = "0000"
                    return_level = return_level - 1
                End If
            End If
        Catch ex As Exception
            MsgBox("Cmd_Return rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_CopyMS()
        Try
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Storage_Value()
            temp_arg2 = temp_arg

            ' Argument 2's value replaces argument 1's.
            temp_arg1 = temp_arg2

            which_arg = 1
            update_arg_value = temp_arg1
            ' The flag is set only for this one update, so Update_Storage_Value can tell a copy
            ' from other writes.
            doing_a_copy_cmd = True
            Update_Storage_Value()
            doing_a_copy_cmd = False

        Catch ex As Exception
            MsgBox("Cmd_CopyMS rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
    Public Sub Cmd_Display()
        Try
            Dim row_nr_as_digit, col_nr_as_digit As Integer
            Dim temp_value, temp_disp_line As String
            Dim temp_disp_line1, temp_disp_line2 As String

            temp_value = " "
            which_arg = 1
            Get_Storage_or_Absolute_Value()

            If InStr("123456789", arg_ind(which_arg)) > 0 Then
                ' The type and format tables are zero-based, so the indicator digit and the number
                ' are each reduced by one.
                Select Case Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                    Case 1 'char. var.
                        temp_value = temp_arg.ToString
                    Case 2, 3, 4, 5, 7, 9 'int and decimal variables(to include money and date vars).
                        temp_value = RTrim(Format(temp_arg, Form1.nr_format(Form1.nf_format(arg_ind(which_arg) - 1, arg_value(which_arg) - 1))))
                    ' Types 6 and 8 leave temp_value as a single blank, so one space is written.
                    Case 6, 8 'RESERVED CODES.
                        'don't support reserved numbs or letters cmd that doesn't require a little program logic.
                End Select
            Else
                temp_value = temp_arg.ToString
            End If

            which_arg = 2
            Get_Storage_or_Absolute_Value()
            row_nr_as_digit = temp_arg

            which_arg = 3
            Get_Storage_or_Absolute_Value()
            col_nr_as_digit = temp_arg

            ' Row is clamped to 1..24 and column to 1..80 so disp_line and Mid stay in range.
            If row_nr_as_digit < 1 Then
                row_nr_as_digit = 1
            End If
            If row_nr_as_digit > 24 Then
                row_nr_as_digit = 24
            End If
            If col_nr_as_digit < 1 Then
                col_nr_as_digit = 1
            End If
            If col_nr_as_digit > 80 Then
                col_nr_as_digit = 80
            End If

            temp_disp_line1 = Mid(disp_line(row_nr_as_digit), 1, col_nr_as_digit - 1)
            ' This splices the value into the row: columns before col are kept, the value goes at
            ' col, and the rest resumes after it. For example, col 10 and "ABC" fill columns 10 to
            ' 12.
            temp_disp_line2 = Mid(disp_line(row_nr_as_digit), col_nr_as_digit + Len(temp_value))
            temp_disp_line = temp_disp_line1 & temp_value & temp_disp_line2

            ' The row is cut back to 80 characters, so a value starting near column 80 is
            ' truncated.
            disp_line(row_nr_as_digit) = Mid(temp_disp_line, 1, 80)
            Display_Lines()

        Catch ex As Exception
            MsgBox("Cmd_Display rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub


End Class
