' Runs a loaded command script one line per call to Execute_Commands. The line at
' current_command_seq_nr in univers_data is read, and its first character chooses the command.
' Parse_Arguments splits the rest of the line into the shared arg_ind, arg_value,
' arg_resolved_addr and arg_resolved_value slots, and the matching Cmd_ routine then reads those
' slots, so parsing has to come before dispatch. With debugging on, the debug forms follow each
' step, and a delay follows each command. Every routine here traces its own name when the marker
' file exists, and ends the program through Quit_Valgen if any exception occurs.
Imports System.Threading
Imports System.IO

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the debug variables list from univers_data_ms slots 1 to 999, with one entry per
    ''' slot in the form index, type label, value.
    ''' </summary>
    Public Sub Populate_Debug_Variables_Listbox()
        Try
            ' This trace only runs when the file named by Form1.almond_file exists in the program
            ' folder, so normal runs skip it.
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Populate_Debug_Variables_Listbox"
                Form1.Process_Debug()
            End If

            Dim variable_type As String

            ' The clear is wrapped in its own Begin/EndUpdate pair, and a second BeginUpdate then
            ' holds repainting while up to 999 entries are added.
            Form_Debug_Variables_Listbox.BeginUpdate()
            Form_Debug_Variables_Listbox.Items.Clear()
            Form_Debug_Variables_Listbox.EndUpdate()
            Form_Debug_Variables_Listbox.BeginUpdate()

            For m = 1 To 999

                ' Slots that compare equal to Nothing are left out. Under VB comparison rules this
                ' also covers values equal to their type's default.
                If univers_data_ms(m) = Nothing Then
                Else

                    Dim z As [Type] = univers_data_ms(m).GetType()

                    ' Maps the runtime type to a label in the older VB naming, so Int16 is shown
                    ' as Integer and Int32 as Long Integer.
                    Select Case z.Name
                        Case "String"
                            variable_type = "String"
                        Case "Int16"
                            variable_type = "Integer"
                        Case "Single"
                            variable_type = "Single"
                        Case "Double"
                            variable_type = "Double"
                        Case "Byte"
                            variable_type = "Byte"
                        Case "Int32"
                            variable_type = "Long Integer"
                        Case Else
                            variable_type = "Unknown"
                    End Select
                    ' RSet right-aligns the index in three columns, so slot 7 holding the string
                    ' "abc" is listed as "   7,String,abc".
                    Form_Debug_Variables_Listbox.Items.Add(" " & RSet(Format(m, "##0"), 3) & "," & variable_type & "," & RTrim(univers_data_ms(m)).ToString)
                End If

            Next m

            Form_Debug_Variables_Listbox.EndUpdate()

        Catch ex As Exception
            ' The same failure handling is used in every routine: it shows the full exception and
            ' then ends the program.
            MsgBox("Populate_Debug_Variables_Listbox rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    ''' <summary>
    ''' Splits current_command_line into numbered arguments. Each argument gets an indicator in
    ''' arg_ind (a space for a literal, "a" for an absolute number, or the token's first character)
    ''' and a value in arg_value, and lookups fill the resolved slots.
    ''' </summary>
    Public Sub Parse_Arguments()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Parse_Arguments"
                Form1.Process_Debug()
            End If

            ' Clears six slots so that arguments left over from the previous command do not leak
            ' into this one.
            For arg_index = 1 To 6
                arg_ind(arg_index) = Nothing
                arg_value(arg_index) = Nothing
                arg_resolved_addr(arg_index) = Nothing
                arg_resolved_value(arg_index) = Nothing
            Next arg_index

            Dim c_i As String
            Dim comma_found As Boolean = False
            Dim sub_comma_found As Boolean
            Dim len_command_line As Integer
            Dim strt_pos As Integer
            Dim temp_value As Object

            ' The appended space makes sure the last token also ends in a space, which the InStr
            ' searches below rely on.
            current_command_line &= " "
            current_arg = 1
            strt_pos = 1
            ' The limit leaves out the added space, so the loop stops once the position reaches
            ' the end of the original text.
            len_command_line = Len(current_command_line) - 1
            comma_found = False
            ' The command code is everything before the first space, and parsing of arguments
            ' starts right after it.
            c_i = Mid(current_command_line, strt_pos, InStr(current_command_line, " ") - 1)
            strt_pos = strt_pos + Len(c_i)

            While Not comma_found
                sub_comma_found = False
                ' Skips any run of spaces before the next token.
                While Not sub_comma_found
                    If Mid(current_command_line, strt_pos, 1) = " " Then
                        strt_pos += 1
                    Else
                        sub_comma_found = True
                    End If
                End While
                If c_i = "s" Then
                    ' For s, the third argument takes the rest of the line, so that value can
                    ' contain spaces.
                    If current_arg = 3 Then
                        temp_value = RTrim(Mid(current_command_line, strt_pos))
                    Else
                        temp_value = Mid(current_command_line, strt_pos, (InStr(Mid(current_command_line, strt_pos), " ") - 1))
                    End If
                ElseIf c_i = "P" Then
                    If current_arg = 4 Then
                        ' For P, the fourth argument is read from column 15 to the end of the
                        ' line, whatever the current position is.
                        temp_value = RTrim(Mid(current_command_line, 15))
                    Else
                        temp_value = Mid(current_command_line, strt_pos, (InStr(Mid(current_command_line, strt_pos), " ") - 1))
                    End If
                Else
                    temp_value = Mid(current_command_line, strt_pos, (InStr(Mid(current_command_line, strt_pos), " ") - 1))
                End If
                ' The position moves past the token just read. After a whole-rest token, this puts
                ' it at the end and ends the loop.
                strt_pos = strt_pos + Len(temp_value)

                ' Tokens are sorted by length: under 4, over 4, and exactly 4 characters. An
                ' over-4 token that matches no branch leaves its slot empty.
                If Len(temp_value) < 4 Then
                    If c_i = "s" Then
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                    ElseIf c_i = "P" And current_arg <> 1 Then
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                    ElseIf Mid(temp_value, 1, 1) = "a" Then
                        arg_ind(current_arg) = "a"
                        ' "a" followed by digits is an absolute number. For example, "a5" gives
                        ' indicator "a" and value 5.
                        arg_value(current_arg) = CShort(Val(Mid(temp_value, 2)))
                    Else
                        ' Any other short token, such as the operator "+", is kept as a literal. A
                        ' storage lookup is also tried with its error message turned off, and the
                        ' stored value is recorded only if one is found.
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                        bypass_find_storage_err_msg = True
                        Find_Storage(current_arg)
                        bypass_find_storage_err_msg = False
                        If udms > 0 Then
                            arg_resolved_value(current_arg) = univers_data_ms(udms)
                        Else
                            arg_resolved_value(current_arg) = Nothing
                        End If
                    End If
                End If

                If Len(temp_value) > 4 Then
                    ' For s and P, long tokens are always literals, such as text or a path.
                    If c_i = "s" Or c_i = "P" Then                      'added P so would display card num appropriate path to card figures in print code in Univers
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                    ElseIf Mid(temp_value, 1, 1) = "a" Then
                        arg_ind(current_arg) = "a"
                        arg_value(current_arg) = CShort(Val(Mid(temp_value, 2)))
                    End If
                End If

                If Len(temp_value) = 4 Then
                    If c_i = "s" And current_arg <> 2 Then
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                    ElseIf c_i = "P" And current_arg <> 1 Then  'skip P (print card * data value) code in Univers
                        arg_ind(current_arg) = " "
                        arg_value(current_arg) = temp_value
                    Else
                        ' A 4-character token is an indicator followed by a 3-digit number. For
                        ' example, "@012" gives indicator "@" and value 12, and "a005" gives "a"
                        ' and 5.
                        Dim temp As String = Mid(temp_value, 1, 1)
                        arg_ind(current_arg) = temp
                        arg_value(current_arg) = CShort(Val(Mid(temp_value, 2, 4)))
                        Select Case temp
                            ' A leading digit from 1 to 9 marks a field on a card, and
                            ' Get_Card_Item_Data resolves it.
                            Case "1" To "9"   'field nr on card index args
                                Get_Card_Item_Data(arg_ind(current_arg), arg_value(current_arg), current_arg)
                            Case "a"
                            Case "@"  '@ format =   @012   @ value last 3 digits of item name
                                ' "@" names a storage item. When Find_Storage sets udms above
                                ' zero, that slot's value becomes the resolved value. Otherwise
                                ' both resolved fields are set to 0.
                                Find_Storage(current_arg)
                                If udms > 0 Then
                                    arg_resolved_addr(current_arg) = Mid(current_command_line, 6, 3) 'can't use arg_value(current_arg) here because moved ms arrays to global variables, so arg value incorrectly = .txt file altered, need to use orig name save
                                    arg_resolved_value(current_arg) = univers_data_ms(udms)
                                Else
                                    arg_resolved_addr(current_arg) = 0
                                    arg_resolved_value(current_arg) = 0
                                End If
                            Case "C" 'Recoded to agree with Universp code.  "Replaced P ca nnnn  found in Universp.exe" debug message with Cnnnn -------------------------

                                '(where c is the card in card file number, nnnn is the card data item, it is hard coded+5 line number corrected as earlier in Cmd_Print()
                                Find_Storage(current_arg)
                                If udms > 0 Then
                                    ' For C, the stored value itself, as a string, becomes the
                                    ' resolved address, and the resolved value is left unset.
                                    arg_resolved_addr(current_arg) = univers_data_ms(udms).ToString
                                Else
                                    arg_resolved_addr(current_arg) = 0
                                    arg_resolved_value(current_arg) = 0
                                End If
                            Case Else
                                ' Any other indicator is reported, and parsing carries on with the
                                ' next token.
                                disp_error_msg_txt = "Something wrong with args."
                                disp_error_msg_variable = temp_value
                                Display_Error_Msg()
                        End Select
                    End If
                End If

                ' Parsing ends once the position reaches the length of the original line.
                If strt_pos >= len_command_line Then
                    comma_found = True
                End If
                current_arg += 1
            End While

        Catch ex As Exception
            MsgBox("Parse_Arguments rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    ''' <summary>
    ''' Runs exactly one script line per call: it checks and parses the line, refreshes the debug
    ''' forms, dispatches the command, and then moves current_command_seq_nr on.
    ''' </summary>
    Public Sub Execute_Commands()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Execute_Commands"
                Form1.Process_Debug()
            End If

            If debug_turned_on Then
                ' The debug forms are built on first use and only shown or hidden after that. The
                ' variables form exists only when its option was checked at creation time.
                If form_debug_code_created = False Then
                    Create_Form_Debug_Code()
                    Create_Form_Debug_Args()
                    If rb_display_variables.Checked Then
                        Create_Form_Debug_Variables()
                    End If
                    Populate_Debug_Code_Listbox()
                    form_debug_code_created = True
                Else
                    Form_Debug_Code.Visible = True
                    Form_Debug_Args.Visible = True
                    If rb_display_variables.Checked Then
                        Form_Debug_Variables.Visible = True
                    End If
                    Form_Debug_Code.Focus()
                End If
            Else
                If Form_Debug_Code.Visible Then
                    Form_Debug_Code.Visible = False
                    Form_Debug_Args.Visible = False
                    If rb_display_variables.Checked Then
                        Form_Debug_Variables.Visible = False
                    End If
                End If
            End If

            ' An empty script slot is treated as the end of the script, so the program quits
            ' without advancing.
            If univers_data(current_command_seq_nr) = Nothing Then
                Cmd_Quit()
                Exit Sub
            End If

            current_command_line = univers_data(current_command_seq_nr)
            ' Rejects any first character outside the known command set. Comment, clear, quit and
            ' return take no arguments, so they are not parsed.
            If InStr("!cQRAOfgGiI(LvPrstTzNnFM", Mid(current_command_line, 1, 1)) > 0 Then
                If InStr("!cQR", Mid(current_command_line, 1, 1)) <= 0 Then
                    Parse_Arguments()
                End If
            Else
                disp_error_msg_txt = "Invalid Command."
                disp_error_msg_variable = Mid(current_command_line, 1, 1)
                Display_Error_Msg()
                ' An invalid line is skipped by moving to the next line, so one bad command does
                ' not stall the run.
                current_command_seq_nr += 1
                Exit Sub
            End If

            'Update debug code listbox
            If debug_turned_on Then
                If form_debug_code_created Then
                    ' Highlights the current line in the code list, at index
                    ' current_command_seq_nr minus one.
                    Form_Debug_Code_Listbox.SelectedIndex = current_command_seq_nr - 1

                    Populate_Debug_Args_Listbox()

                    If rb_display_variables.Checked Then
                        Populate_Debug_Variables_Listbox()
                    End If
                    My.Application.DoEvents()
                    Me.Focus()
                End If
            ElseIf how_many_get_selfils > 0 Then
                how_many_get_selfils = 0
                My.Application.DoEvents()
                Me.Focus()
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
                Case "O"
                    Cmd_CopyMS()
                Case "f"
                    ' Display (f) and solicit (F) commands are skipped in batch processing, and
                    ' the line still advances.
                    If doing_batch_processing Then Exit Select
                    Cmd_Display()
                Case "g"
                    ' Writes any pending database update before the next g command reads a new
                    ' record, then clears the flag.
                    If update_database Then
                        Form1.rtn.Btrieve_Update(Abort, EOFile, Form1.u011_key_nr, Form1.u011_low_value, Form1.temp_selfil_line, 1, b_series_card_present)
                        update_database = False
                    End If
                    Cmd_GetSelfil()
                    how_many_get_selfils = how_many_get_selfils + 1
                Case "G"
                    Cmd_GoSub()
                Case "i"
                    Cmd_ConditionalGoSub()
                Case "I"
                    Cmd_ConditionalGoTo()
                Case "("
                    Cmd_IncludeTable()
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
                Case "t"
                    Cmd_Table()
                Case "T"
                    Cmd_Transfer()
                Case "z"
                    Cmd_Zero()
                Case "N"
                    Cmd_FactorName()
                Case "n"
                    Cmd_LevelName()
                Case "F"
                    If doing_batch_processing Then Exit Select
                    Cmd_Solicit()
                Case "M"
                    Cmd_Midstring()
                Case Else
                    disp_error_msg_txt = "Invalid Command."
                    disp_error_msg_variable = Mid(current_command_line, 1, 1)
                    Display_Error_Msg()
                    current_command_seq_nr += 1
                    Exit Sub
            End Select

            ' The increment also applies after commands that set current_command_seq_nr
            ' themselves, such as return, so execution resumes at the line after the one they set.
            current_command_seq_nr += 1

            If debug_turned_on Then
                ' The debug delay is 10 ms for fast, 1000 ms for normal and 2000 ms otherwise.
                If rb_debug_fast.Checked Then
                    Thread.Sleep(10)
                ElseIf rb_debug_normal.Checked Then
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

    ''' <summary>
    ''' Arithmetic or concatenation: argument 1 (storage) receives argument 2 combined with argument
    ''' 4 using the operator in argument 3.
    ''' </summary>
    Public Sub Cmd_Action()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Action"
                Form1.Process_Debug()
            End If

            ' Each Get_ routine reads the slot named by which_arg and leaves the result in
            ' temp_arg, so it has to be copied before the next read.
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

            ' For example, arguments 2 and 4 holding 3 and 5 with "+" give 8. With an operator not
            ' listed, temp_arg1 keeps the value read from argument 1, and that same value is
            ' written back.
            Select Case temp_arg3
                Case "+"
                    temp_arg1 = temp_arg2 + temp_arg4
                Case "-"
                    temp_arg1 = temp_arg2 - temp_arg4
                Case "*"
                    temp_arg1 = temp_arg2 * temp_arg4
                Case "/"
                    temp_arg1 = temp_arg2 / temp_arg4
                Case "^"
                    temp_arg1 = temp_arg2 ^ temp_arg4
                Case "&"
                    temp_arg1 = temp_arg2 & temp_arg4
            End Select

            which_arg = 1
            ' Update_Storage_Value writes update_arg_value into the storage item named by argument
            ' 1.
            update_arg_value = temp_arg1
            Update_Storage_Value()

        Catch ex As Exception
            MsgBox("Cmd_Action rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    ''' <summary>
    ''' Comment lines do nothing apart from the trace.
    ''' </summary>
    Public Sub Cmd_Comment()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Comment"
                Form1.Process_Debug()
            End If

        Catch ex As Exception
            MsgBox("Cmd_Comment rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    Public Sub Cmd_Clear()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Clear"
                Form1.Process_Debug()
            End If

            ' Blanks the screen buffer of 24 lines of 80 spaces, then redraws the display from it.
            For disp_index = 1 To 24
                disp_line(disp_index) = Space(80)
            Next disp_index

            Display_Lines()

        Catch ex As Exception
            MsgBox("Cmd_Clear rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    ''' <summary>
    ''' Ends the script: it marks that quit was processed, closes the database, and deals with any
    ''' open print file.
    ''' </summary>
    Public Sub Cmd_Quit()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Quit"
                Form1.Process_Debug()
            End If
            processed_quit = True

            Form1.rtn.Btrieve_Close(Abort, EOFile)

            If print_file_open Then
                ' If the user declines, the writer is closed and the print file is deleted.
                Dim result As MsgBoxResult = MsgBox("You have created a Print file.  " & vbCr & Chr(34) & print_pathfile & Chr(34) & vbCr & "Do you wish to Print it?", MsgBoxStyle.YesNo, "Valgen Report using UniversP")
                If result = MsgBoxResult.No Then
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else
                    sw.Close()
                    Dim shell_str As String = Form1.rtn.universp_exe & " /YES /VALGEN=" & Chr(34) & print_pathfile & Chr(34)
                    ' Runs the print program named in Form1.rtn.universp_exe on the print file,
                    ' and waits for it to exit because the Wait argument is True.
                    Shell(Form1.exe_path & "\" & shell_str, AppWinStyle.NormalFocus, True)
                End If
                ' Clearing the flag means a later call does not ask about the same file again.
                print_file_open = False
            End If

        Catch ex As Exception
            MsgBox("Cmd_Quit rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    ''' <summary>
    ''' Returns from a subroutine by jumping back to the line number stored in the newest active
    ''' return label.
    ''' </summary>
    Public Sub Cmd_Return()

        Try
            If File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Return"
                Form1.Process_Debug()
            End If

            ' With no subroutine active, the error is reported and execution simply carries on to
            ' the next line.
            If return_level = 0 Then
                disp_error_msg_txt = "You have hit a Return with no returning Label, check logic.  Falling thru to next statement."
                disp_error_msg_variable = ""
                Display_Error_Msg()
                Exit Sub
            End If

            Find_Latest_Return()

            If udl <> 0 Then
                ' Val reads the line number that starts at column 14 of the label entry. For
                ' example, a stored 0042 sets the line to 42, and Execute_Commands then moves it
                ' to 43.
                current_command_seq_nr = Val(Mid(univers_data_label(udl), 14, 17))
                ' Clears the label's level field at columns 12 and 13 and its line field at
                ' columns 14 to 17, so this return point is not found again.
                Mid(univers_data_label(udl), 12, 2) = "00"
                Mid(univers_data_label(udl), 14, 4) = "0000"
                return_level = return_level - 1
            End If

        Catch ex As Exception
            MsgBox("Cmd_Return rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

End Class
