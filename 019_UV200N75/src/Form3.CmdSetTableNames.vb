' Runs one command each for a small command interpreter: storing a typed value, looking up or
' interpolating a table entry, jumping to a label, fetching a factor or level name, prompting the
' user, and taking a substring. Each handler sets which_arg before calling a Get_* routine, which
' leaves its result in temp_arg; the handler copies that into a temp_argN before resolving the
' next argument. Results go into update_arg_value, and Update_Storage_Value writes them to the
' location of whichever argument which_arg names at that moment. Validation failures go through
' Display_Error_Msg, and any exception shows a message box and calls Quit_Valgen.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports UniversRtns.clsUniversRtns
Partial Public Class Form3
    Inherits System.Windows.Forms.Form
#Region "Universstudio v7.0 declarations and code"

    Public Sub Cmd_Set()
        Try
            ' A debug trace runs only while the file named by Form1.exe_path and Form1.almond_file
            ' exists.
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Set"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Absolute_Value()
            temp_arg1 = temp_arg
            which_arg = 2
            ' Find_Storage is called only for a non-digit indicator on argument 2, such as " ",
            ' "@" or "C"; digit indicators skip it.
            If InStr("123456789", arg_ind(2)) <= 0 Then Find_Storage(which_arg)
            which_arg = 3
            Get_Absolute_Value()
            temp_arg3 = temp_arg
            'REM -- handle command SET VALUE TRUE or SET VALUE FALSE by clicking on VALUE in logic window
            If doing_batch_processing Then
                ' During batch processing, MS slots 20 and 21 are left untouched and the command
                ' does nothing.
                If udms = 20 Or udms = 21 Then
                    Exit Sub
                End If
            End If
            ' Blank and "@" indicators write straight into univers_data_ms(udms) and return, so
            ' Update_Storage_Value is never reached on this path.
            If arg_ind(2) = " " Or arg_ind(2) = "@" Then
                'REM -- updating MS location for SET FOO TRUE and SET FOO FALSE
                'REM -- clicking VALUE in logic window invokes this function with same arg_ind and arg_value settings
                If udms > 0 Then
                    ' temp_arg1 is reused here and the value of argument 1 is dropped; the third
                    ' character of the command line selects the type the value is converted to.
                    ' Codes not listed below leave the slot unchanged.
                    temp_arg1 = Mid(current_command_line, 3, 1)
                    Select Case temp_arg1
                        Case 1, 5            'REM -- character, logical
                            ' A missing value stores a blank for character or logical slots and a
                            ' zero of the slot's type in the numeric cases below.
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = " "
                            Else
                                univers_data_ms(udms) = temp_arg3.ToString
                            End If
                        Case 2
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = CShort(0)
                            Else
                                ' CShort throws for values outside -32768 to 32767; the Catch then
                                ' shows the message and quits.
                                univers_data_ms(udms) = CShort(temp_arg3)
                            End If
                        Case 3
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = 0.0F
                            Else
                                univers_data_ms(udms) = CSng(temp_arg3)      'REM -- float
                            End If
                        Case 4
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = 0.0R
                            Else
                                univers_data_ms(udms) = CDbl(temp_arg3)      'REM -- double
                            End If
                        Case 7
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = CByte(0)
                            Else
                                ' CByte accepts only 0 to 255, so 300 or -1 throws and ends the
                                ' run through the Catch.
                                univers_data_ms(udms) = CByte(temp_arg3)    'REM -- ubyte
                            End If
                        Case 9
                            If temp_arg3 = Nothing Then
                                univers_data_ms(udms) = 0
                            Else
                                univers_data_ms(udms) = CInt(temp_arg3)      'REM -- int32
                            End If
                    End Select
                Else
                    ' A udms of zero or less means no MS location was found.
                    disp_error_msg_txt = "Couldn't find MS location."
                    disp_error_msg_variable = arg_value(2)
                    Display_Error_Msg()
                End If
                Exit Sub
            End If
            If InStr("123456789C", arg_ind(2)) > 0 Then
                which_arg = 2
                ' which_arg is 2, so the value from argument 3 is stored at the location of
                ' argument 2.
                update_arg_value = temp_arg3
                Update_Storage_Value()
            Else
                disp_error_msg_txt = "Invalid Argument Indicator"
                disp_error_msg_variable = arg_ind(2)
                Display_Error_Msg()
            End If
        Catch objException As Exception
            MsgBox("Cmd_Set rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Arguments 2 to 5 drive Find_Table_Element, which sets uit, uit_found_row and uit_found_col
    ''' or raises found_table_lookup_error; argument 6 is an optional label to jump to on a failed
    ''' lookup.
    ''' </summary>
    Public Sub Cmd_Table()
        Dim rng, pct As Double
        Dim interpolate As Boolean
        Dim yb, xb, ya, xa As Object
        Dim th As Double
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Table"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Absolute_Value()
            temp_arg1 = temp_arg
            which_arg = 2
            Get_Storage_or_Absolute_Value()
            temp_arg2 = temp_arg
            which_arg = 3
            Get_Storage_or_Absolute_Value()
            temp_arg3 = temp_arg
            which_arg = 4
            Get_Storage_or_Absolute_Value()
            temp_arg4 = temp_arg
            which_arg = 5
            Get_Storage_or_Absolute_Value()
            temp_arg5 = temp_arg
            which_arg = 6
            Get_Absolute_Value()
            temp_arg6 = temp_arg
            Find_Table_Element()
            If found_table_lookup_error Then
                ' The flag is cleared so the next TABLE command starts clean. With no label, the
                ' command simply ends.
                found_table_lookup_error = False
                which_arg = 6
                If temp_arg6 = Nothing Then Exit Sub
                bypass_find_label_err_msg = True
                Find_Label()
                bypass_find_label_err_msg = False
                ' A nonzero udl counts as found; Val of the label entry's first five characters
                ' becomes the next command sequence number.
                If udl Then current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
                Exit Sub
            End If
            ' The looked-up value is written to the location of argument 2.
            which_arg = 2
            interpolate = False
            xb = Nothing
            xa = Nothing
            yb = Nothing
            ya = Nothing
            ' Search method 4 interpolates between the found row or column and the next one. The
            ' row setting is checked first, so it wins when both use method 4. The next row or
            ' column must exist, or the array access throws and the handler quits.
            If uit_row_search_method(uit) = 4 Then
                interpolate = True
                ' temp_arg5 is 1-based, so 1 selects plane 0 of the fourth dimension.
                ya = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
                yb = uit_element(uit, uit_found_row + 1, uit_found_col, temp_arg5 - 1)
                xa = uit_row_hdr_value(uit, uit_found_row)
                xb = uit_row_hdr_value(uit, uit_found_row + 1)
                th = temp_arg3
            ElseIf uit_col_search_method(uit) = 4 Then
                interpolate = True
                ya = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
                yb = uit_element(uit, uit_found_row, uit_found_col + 1, temp_arg5 - 1)
                xa = uit_col_hdr_value(uit, uit_found_col)
                xb = uit_col_hdr_value(uit, uit_found_col + 1)
                ' Column interpolation uses argument 4 as its x value, while row interpolation
                ' uses argument 3.
                th = temp_arg4                                                  'REM -- value of table? arg 4
            End If
            If interpolate Then
                interpolate = False
                ' Linear interpolation, e.g. xa=10, xb=20, th=15, ya=100, yb=200 gives rng=10,
                ' pct=0.5 and 100*0.5+100=150. Equal headers make rng zero, and the Double
                ' division then gives Infinity or NaN instead of throwing.
                rng = xb - xa
                pct = (th - xa) / rng
                update_arg_value = ((yb - ya) * pct) + ya
            Else
                update_arg_value = uit_element(uit, uit_found_row, uit_found_col, temp_arg5 - 1)
            End If
            Update_Storage_Value()
        Catch objException As Exception
            MsgBox("Cmd_Table rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Transfer()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Transfer"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Absolute_Value()
            ' Error messages are suppressed, so an unknown label quietly leaves execution at the
            ' next command in sequence.
            bypass_find_label_err_msg = True
            Find_Label()
            bypass_find_label_err_msg = False
            If udl Then current_command_seq_nr = Val(Mid(univers_data_label(udl), 1, 5))
        Catch objException As Exception
            MsgBox("Cmd_Transfer rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_FactorName()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_FactorName"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            which_arg = 2
            ' Only a card indicator "C" or a digit 1-9 can address a factor.
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = arg_ind(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If
            If arg_ind(which_arg) = "C" Then
                ' For "C", the resolved address holds the first index in character 1 and the
                ' second in characters 2-5, both made 0-based, e.g. "30012" gives nf_name(2, 11).
                update_arg_value = Form1.nf_name(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                ' For a digit indicator, the digit is the first index and the argument value the
                ' second, both 1-based in the command.
                update_arg_value = Form1.nf_name(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If
            ' The name is stored at the location of argument 1.
            which_arg = 1
            Update_Storage_Value()
        Catch objException As Exception
            MsgBox("Cmd_FactorName rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_LevelName()
        Dim ncl As Byte
        Dim level_seg As Short
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_LevelName"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            which_arg = 2
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = arg_ind(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If
            If arg_ind(which_arg) = "C" Then
                ' Type 5 is required; the error text calls it categorical.
                If Form1.nf_type(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1) <> 5 Then
                    disp_error_msg_txt = "Card-Item is not Categorical Type"
                    disp_error_msg_variable = arg_ind(which_arg)
                    Display_Error_Msg()
                    Exit Sub
                End If
            Else
                If Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1) <> 5 Then
                    disp_error_msg_txt = "Card-Item is not Categorical Type"
                    disp_error_msg_variable = arg_ind(which_arg)
                    Display_Error_Msg()
                    Exit Sub
                End If
            End If
            If arg_ind(which_arg) = "C" Then
                ' level_seg picks the item's block of level names and ncl gives its number of
                ' levels.
                level_seg = Form1.nf_level_seg(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
                ncl = Form1.nf_cat_levels(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                level_seg = Form1.nf_level_seg(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                ncl = Form1.nf_cat_levels(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If
            ' Levels are 0-based, so ncl=3 accepts 0, 1 and 2 only.
            If arg_resolved_value(which_arg) < 0 Or arg_resolved_value(which_arg) >= ncl Then
                disp_error_msg_txt = "Level Value outside Item's Level Count"
                disp_error_msg_variable = arg_resolved_value(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If
            'REM -- get character name
            update_arg_value = Form1.nl_name(level_seg - 1, arg_resolved_value(which_arg))
            which_arg = 1
            Update_Storage_Value()
        Catch objException As Exception
            MsgBox("Cmd_LevelName rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Solicit()
        Dim ccl As String
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Solicit"
                Form1.Process_Debug()
            End If
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg
            ' The status text is saved and restored around the modal dialog so the prompt state
            ' does not stick.
            ccl = lbl_status.Text
            lbl_status.Text = "Status = Awaiting Response"
            ' The length of the target in argument 1 caps how many characters the user may type.
            Dialog1.txt_response.MaxLength = VB.Len(temp_arg1)
            Dialog1.txt_response.Focus()
            Dialog1.ShowDialog()
            lbl_status.Text = ccl
            Me.Refresh()
            If Dialog1.DialogResult = DialogResult.OK Then
                update_arg_value = Dialog1.txt_response.Text
            Else
                ' Cancelling stores spaces of the target's length, e.g. five spaces for a
                ' five-character field.
                update_arg_value = Space(VB.Len(temp_arg1))
            End If
            ' Clearing the shared dialog's text box keeps the old reply from showing at the next
            ' prompt.
            Dialog1.txt_response.Text = ""
            Update_Storage_Value()
        Catch objException As Exception
            MsgBox("Cmd_Solicit rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Argument 1 receives the substring, argument 2 is the source, and arguments 3 and 4 give the
    ''' start and length.
    ''' </summary>
    Public Sub Cmd_Midstring()
        Dim a As String
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Midstring"
                Form1.Process_Debug()
            End If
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
            ' Mid is 1-based, e.g. "ABCDEF", 2, 3 gives "BCD"; a start below 1 or a negative
            ' length throws, and the Catch then quits.
            a = Mid(temp_arg2, temp_arg3, temp_arg4)
            which_arg = 1
            update_arg_value = a
            Update_Storage_Value()
        Catch objException As Exception
            MsgBox("Cmd_Midstring rtn failed: " & objException.ToString)
            Quit_Valgen()
        End Try
    End Sub
#End Region
End Class
