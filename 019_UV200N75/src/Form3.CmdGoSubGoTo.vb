Option Explicit On
Imports System.IO

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

#Region "Mechanism to set arg_ind() for calling parm in procedure level variable section"
#End Region

#Region "ErStat, ErMsg, EOFile, Eoc, Process_SelDelOffOn, and b_max_base_rcds, b_read_count set"
    'Active ISASs

#End Region

#Region "Cmd_CopyMS rtn"


    Public Sub Cmd_CopyMS()
        Try
            ' Debug tracing runs only while the file named by almond_file exists in the
            ' executable's folder.
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_CopyMS"
                Form1.Process_Debug()
            End If
            ' Argument 2 is the source and argument 1 the destination, so the value read for
            ' argument 1 is replaced by the source value before the write.
            which_arg = 1
            '  arg_ind(2) is a Storage Area
            '  arg_value(2-n) are either Constants or FNs numbers
            '  arg_ind(3) is Created Var that always will be a Storage Area
            '  arg_value(3) is returned DD nr.  The data is going to the
            '               Storage Area pointed to for arg_ind(3)
            '               Or going to the variable number in arg_value(3) 2 - n
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            Get_Storage_Value()
            temp_arg2 = temp_arg

            '  set temp_arg1 = temp_arg2 and set
            '  set _value into update_arg_value and back into temp_arg
            temp_arg1 = temp_arg2

            which_arg = 1
            update_arg_value = temp_arg1
            ' The flag is set only for the duration of the write, so Update_Storage_Value can tell
            ' a copy from other updates.
            doing_a_copy_cmd = True
            Update_Storage_Value()  'without this,temp_arg isn't set by calling subroutine 
            doing_a_copy_cmd = False
        Catch ex As Exception
            ' Every command reports any exception and then calls Quit_Valgen, so a failure stops
            ' the run instead of continuing with the next command.
            MsgBox("Cmd_CopyMS rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_Display rtn"
    Public Sub Cmd_Display()
        ' this rtn removed from File_Functions.vb
        ' since we need to set the respective displayed char's attributes
        ' passed parms:
        ' input string
        ' row 1 - 24
        ' column 1 - 80
        ' assumes screen arrays have been loaded 
        ' while the source comes from a  file.

        Dim row, column As Integer
        Dim temp_string As String
        Dim temp_string1 As String
        Dim temp_string2 As String
        Dim temp_string3 As String
        Dim temp_point As Integer
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Display"
                Form1.Process_Debug()
            End If
            '
            temp_string = " "
            ' Get the text to be displayed for this Display cmd
            which_arg = 1
            Get_Storage_or_Absolute_Value()
            ' determine if the field to be displayed is a number or an alpha
            If InStr("123456789", arg_ind(which_arg)) > 0 Then ' This is a number type
                Select Case Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                    Case 1
                        temp_string = temp_arg.ToString
                    Case 2, 3, 4, 5, 7, 9
                        temp_string = RTrim(Format(temp_arg, Form1.nr_format(Form1.nf_format(arg_ind(which_arg) - 1, arg_value(which_arg) - 1))))
                    ' Types 6 and 8, and any unlisted type, leave temp_string as the single space
                    ' set above.
                    Case 6
                    Case 8
                    Case Else
                End Select
            Else    ' this is a string type
                temp_string = temp_arg.ToString
            End If
            which_arg = 2
            '  arg_ind(2) is Absolute Value
            '  arg_value(2) is a Storage Address nr of a DD
            Get_Storage_or_Absolute_Value()
            temp_point = temp_arg
            which_arg = 3
            Get_Storage_or_Absolute_Value()
            column = temp_arg
            row = temp_point
            ' Row and column are clamped, not rejected, so out-of-range positions land on the
            ' nearest screen edge. disp_line must hold an entry at index 24.
            If row < 1 Then row = 1
            If row > 24 Then row = 24
            If column < 1 Then column = 1
            If column > 80 Then column = 80
            ' Keeps the part of the line before the column. If the line is shorter than column -
            ' 1, the text is appended straight after the existing characters rather than at the
            ' column, because no padding is added.
            temp_string1 = Mid(disp_line(row), 1, column - 1)
            ' Skips as many existing characters as the new text is long, so the text overwrites
            ' rather than inserts. Example: column 5 and "ABC" keep characters 1-4, then "ABC",
            ' then characters 8 onward.
            temp_string2 = Mid(disp_line(row), column + Len(temp_string))
            temp_string3 = temp_string1 & temp_string & temp_string2
            ' Cuts the rebuilt line back to the 80-column screen width, so text running past
            ' column 80 is lost.
            disp_line(row) = Mid(temp_string3, 1, 80)
            Display_Lines()     ' as defined in Display_Lines rtn
            ' This rtn will write the single line if not found
            ' in the disp_lines screen.
        Catch ex As Exception
            MsgBox("Cmd_Display rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_GetSelfil rtn"
    Public Sub Cmd_GetSelfil()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_GetSelfil"
                Form1.Process_Debug()
            End If

            Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, Form1.temp_selfil_line, Form1.temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)

            ' Abort is an Integer, so any nonzero value counts. Abort is tested before EOFile, and
            ' both jump to the label in argument 1.
            If Abort Or user_abort Then
                which_arg = 1
                Find_Label()
                If udl > 0 Then
                    ' The first five characters of the label entry give the command number to
                    ' resume at.
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                Else
                    disp_error_msg_txt = "You have hit a EOF condition with an invalid Label, check logic." & _
                      "  Falling thru to next statement."
                    disp_error_msg_variable = ""
                    Display_Error_Msg()
                End If
                Exit Sub
            End If

            If EOFile Then
                which_arg = 1
                Find_Label()
                If udl > 0 Then
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                Else
                    disp_error_msg_txt = "You have hit a EOF condition with an invalid Label, check logic." & _
                      "  Falling thru to next statement."
                    disp_error_msg_variable = ""
                    Display_Error_Msg()
                End If
                Exit Sub
            End If

            'Progress Bar Processing - choose progress_Bar_type
            '  this is a results processing run
            If progress_bar_max_set Then
            Else
                progress_bar_max_set = True
                If Form1.u011_find_nr < b_max_base_rcds Then
                    ProgressBar1.Maximum = Form1.u011_find_nr
                Else
                    ProgressBar1.Maximum = b_max_base_rcds
                End If
                ' In batch runs the bar is sized but never shown or brought forward.
                If Not(doing_batch_processing) Then
                    ProgressBar1.Value = 1
                    ProgressBar1.Refresh()
                    ProgressBar1.Update()
                    ProgressBar1.BringToFront()
                    Me.Activate()
                    Me.Visible = True
                End If
            End If

            'OK - not a results file processing run
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ' When the find limit is the bound, each call counts one record. Otherwise it
                ' advances by the records SelFil reports as processed.
                If Form1.u011_find_nr < b_max_base_rcds Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                Else
                    ProgressBar1.Value = Math.Min(ProgressBar1.Value + b_processed_count, ProgressBar1.Maximum)
                End If
            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("Cmd_GetSelfil rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_GoSub rtn"
    Public Sub Cmd_GoSub()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_GoSub"
                Form1.Process_Debug()
            End If
            '
            which_arg = 1
            Get_Absolute_Value()
            Find_Label()
            ' udl of zero means the label was not found. The branch is then silently skipped and
            ' execution continues with the next command.
            If udl Then
                return_level += 1
                ' Label entry layout: characters 1-5 hold the label's command sequence number,
                ' 12-13 the return level and 14-17 the caller's sequence number. Example: level 2
                ' and command 37 are stored as "02" and "0037". The Mid statement keeps only as
                ' many characters as the slot holds, so a level of 100 is stored as "10".
                Mid(univers_data_label(udl), 12, 2) = Format(return_level, "00")
                Mid(univers_data_label(udl), 14, 4) = Format(current_command_seq_nr, "0000")
                current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
            End If
        Catch ex As Exception
            MsgBox("Cmd_GoSub rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_ConditionalGoSub rtn"
    Public Sub Cmd_ConditionalGoSub()

        '  get x, get operator, get y, get label to branch to
        '  if conditions are met, set op up for next command to be executed
        '  to be the one after the Label.
        '  NOTE!  This works only if the Label space immediately follows the
        '         GT command.
        Dim work As Integer
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_ConditionalGoSub"
                Form1.Process_Debug()
            End If
            '
            '  arg_ind(1) is an Absolute Value
            '  arg_value(1) is a Storage Address of first DD
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            '  arg_ind(2) is Absolute Value
            '  arg_value(2) ='s or <s or >s or something like >=
            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            '  arg_ind(3) is Storage Adress of second DD
            '  or an Absolute number
            '  This can be a numeric for a character variable.
            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg

            '  arg_ind(4) is an Absolute Value
            '  arg_value(4) = where to branch to --> specifically a Label nr
            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            '  if temp_arg1 = nothing, GT undefined Dummy Data
            '  if temp_arg3 ="someting", do comparison
            '  if temp_arg3 =nothing, have to see if DD types
            '    * both numeric, Undefined Dummy Data <=not doing
            '    * if one numeric and other not, if alpha, then
            '      convert temp_arg3 from Undefined Dummy Data
            '      to "" or right fill with "" which is the same thing
            '      if temp_arg1 yields a numeric or 0 for temp_arg3
            '      temp_arg3 was Undefined Dummy Data
            If temp_arg1 = Nothing Then
                ' do nothing * no comparison is to be done
            ElseIf temp_arg3 = Nothing Then
                ' do nothing
            ElseIf temp_arg1.GetType.Name = "String" _
              AndAlso temp_arg3.GetType.Name = "String" _
              AndAlso Len(temp_arg1) <> Len(temp_arg3) Then
                If Len(temp_arg1) > Len(temp_arg3) Then
                    For work = 1 To Len(temp_arg1) - Len(temp_arg3)
                        temp_arg3 = temp_arg3 & " "
                    Next
                Else
                    For work = 1 To Len(temp_arg3) - Len(temp_arg1)
                        temp_arg1 = temp_arg1 & " "
                    Next
                End If
            End If

            Dim cond_op As String
            ' Object comparison is late bound, so a number can be compared with a string. Nothing
            ' equals 0 or "", so those values skip the padding above.
            If temp_arg1 = temp_arg3 Then
                cond_op = "="
            ElseIf temp_arg1 > temp_arg3 Then
                cond_op = ">"
            Else
                cond_op = "<"
            End If

            Dim did_conditional_gt_happen As Boolean
            did_conditional_gt_happen = False

            ' The actual relation is found first, then checked against the requested operator. An
            ' operator not listed here never branches, and "<>" branches on both ">" and "<".
            Select Case cond_op
                Case "="

                    If temp_arg2 = "=" _
                      Or temp_arg2 = ">=" _
                      Or temp_arg2 = "<=" Then
                        did_conditional_gt_happen = True
                    End If

                Case ">"

                    If temp_arg2 = ">" _
                      Or temp_arg2 = ">=" _
                      Or temp_arg2 = "<>" Then
                        did_conditional_gt_happen = True
                    End If

                Case Else   ' "<"

                    If temp_arg2 = "<" _
                      Or temp_arg2 = "<=" _
                      Or temp_arg2 = "<>" Then
                        did_conditional_gt_happen = True
                    End If
            End Select

            If did_conditional_gt_happen Then
                which_arg = 4
                Find_Label()
                ' Records a return point like Cmd_GoSub does, so a later return can resume after
                ' this command.
                If udl Then
                    return_level += 1
                    Mid(univers_data_label(udl), 12, 2) = Format(return_level, "00")
                    Mid(univers_data_label(udl), 14, 4) = Format(current_command_seq_nr, "0000")
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                End If
            End If
            '

        Catch ex As Exception
            MsgBox("Cmd_ConditionalGoSub rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_ConditionalGoTo rtn"
    Public Sub Cmd_ConditionalGoTo()

        Dim work As Integer
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_ConditionalGoTo"
                Form1.Process_Debug()
            End If
            '
            '  arg_ind(1) is a Storage Area
            '  arg_value(1) is a Storage Address of first DD
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            '  arg_ind(2) is Absolute Value
            '  arg_value(2) ='s or <s or >s or something like >=
            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            '  arg_ind(3) may be a Storage Area
            '  arg_value(3) may be a Storage Address of second DD
            '               or an Absolute number
            '               This can be a numeric for a character variable.
            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg

            '  arg_ind(4) is an Absolute Value
            '  arg_value(4) = where to branch to --> specifically a Label nr
            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            '  if temp_arg1 = nothing, GT undefined Dummy Data
            '  if temp_arg3 ="someting", do comparison
            '  if temp_arg3 =nothing, have to see if DD types
            '    * both numeric, Undefined Dummy Data <=not doing
            '    * if one numeric and other not, if alpha, then
            '      convert temp_arg3 from Undefined Dummy Data
            '      to "" or right fill with "" which is the same thing
            '      if temp_arg1 yields a numeric or 0 for temp_arg3
            '      temp_arg3 was Undefined Dummy Data
            If temp_arg1 = Nothing Then
                ' do nothing * no comparison is to be done
            ElseIf temp_arg3 = Nothing Then
                ' do nothing
            ElseIf temp_arg1.GetType.Name = "String" _
              AndAlso temp_arg3.GetType.Name = "String" _
              AndAlso Len(temp_arg1) <> Len(temp_arg3) Then
                If Len(temp_arg1) > Len(temp_arg3) Then
                    For work = 1 To Len(temp_arg1) - Len(temp_arg3)
                        temp_arg3 = temp_arg3 & " "
                    Next
                Else
                    For work = 1 To Len(temp_arg3) - Len(temp_arg1)
                        temp_arg1 = temp_arg1 & " "
                    Next
                End If
            End If

            Dim cond_op As String
            If temp_arg1 = temp_arg3 Then
                cond_op = "="
            ElseIf temp_arg1 > temp_arg3 Then
                cond_op = ">"
            Else
                cond_op = "<"
            End If

            Dim did_conditional_gt_happen As Boolean
            did_conditional_gt_happen = False

            Select Case cond_op
                Case "="

                    If temp_arg2 = "=" _
                      Or temp_arg2 = ">=" _
                      Or temp_arg2 = "<=" Then
                        did_conditional_gt_happen = True
                    End If

                Case ">"

                    If temp_arg2 = ">" _
                      Or temp_arg2 = ">=" _
                      Or temp_arg2 = "<>" Then
                        did_conditional_gt_happen = True
                    End If

                Case Else   ' "<"

                    If temp_arg2 = "<" _
                      Or temp_arg2 = "<=" _
                      Or temp_arg2 = "<>" Then
                        did_conditional_gt_happen = True
                    End If
            End Select


            If did_conditional_gt_happen Then
                which_arg = 4
                Find_Label()
                ' Unlike the GoSub forms, no return level or caller number is written, so this
                ' branch cannot be returned from.
                If udl Then
                    '  We need the op to start looking in the Univers Data Label space
                    '  one entry after the Label space pointed to by udl
                    current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                End If
            End If
            '
        Catch ex As Exception
            MsgBox("Cmd_ConditionalGoTo rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_IncludeTable rtn"
    Public Sub Cmd_IncludeTable()


        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_IncludeTable"
                Form1.Process_Debug()
            End If
            '
            which_arg = 1
            Get_Absolute_Value()
            ' Val returns 0 for text that does not start with a number. A result beyond the Short
            ' range raises an exception, which the handler below turns into Quit_Valgen.
            uit_current_pointer = Val(temp_arg)

            Load_Include_Table()

        Catch ex As Exception
            MsgBox("Cmd_IncludeTable rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

#Region "Cmd_Label"
    ''' <summary>
    ''' Does nothing at run time, because labels are registered when the script is loaded.
    ''' </summary>
    Public Sub Cmd_Label()

        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Label"
                Form1.Process_Debug()
            End If
            ' These labels are single param only
            ' this op is a place holder for a label when no other 3 letter ops 
            ' are encountered.  DO NOTHING here since process_command sets
            ' up the Label DD - at load execution time, so to speak.
        Catch ex As Exception
            MsgBox("Cmd_Label rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region

End Class
