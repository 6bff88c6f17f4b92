' Implements two interpreter commands on the form's shared argument state. The level-value command
' checks that argument 2 names a categorical card-item (type 5), bounds its resolved value by that
' item's level count, and stores the matching level-table entry into argument 1. The print command
' collects argument 1's stored value and the absolute values of arguments 2 to 4, then lets
' argument 3 pick the layout: 256 left-justifies, 257 right-justifies, 258 has its own routine,
' and any other code uses a numeric format. Each layout appends a field to print_buffer and
' advances last_print_pos by that field's width.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class Form3
	Inherits System.Windows.Forms.Form

    Public Sub Cmd_LevelValue()
        Try
            ' Tracing runs only when the debug file is present beside the executable, and every
            ' routine here makes the same check.
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_LevelValue"
                Form1.Process_Debug()
            End If

            ' Get_Storage_Value reads the argument chosen by which_arg into temp_arg, so which_arg
            ' must be set first and temp_arg copied before the next read overwrites it.
            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            which_arg = 2
            ' Only a card digit or C is accepted; C means the card-item comes from the resolved
            ' address, whose first character is the card and the next four the item.
            If InStr("123456789C", arg_ind(which_arg)) <= 0 Then		'98-621+
                disp_error_msg_txt = "Invalid Argument Indicator.  Must be C or 1-9"
                disp_error_msg_variable = arg_ind(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If

            If arg_ind(which_arg) = "C" Then
                ' Card and item numbers are 1-based, so one is subtracted from each before
                ' indexing the item tables.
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

            Dim cat_levels As Byte
            Dim level_seg As Short
            If arg_ind(which_arg) = "C" Then
                level_seg = Form1.nf_level_seg(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
                cat_levels = Form1.nf_cat_levels(Mid(arg_resolved_addr(which_arg), 1, 1) - 1, Mid(arg_resolved_addr(which_arg), 2, 4) - 1)
            Else
                level_seg = Form1.nf_level_seg(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
                cat_levels = Form1.nf_cat_levels(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)
            End If

            ' The level value is a 0-based index, so with a level count of 3, values 0 to 2 pass
            ' and 3 is rejected.
            If arg_resolved_value(which_arg) < 0 Or arg_resolved_value(which_arg) >= cat_levels Then
                disp_error_msg_txt = "Level Value outside Item's Level Count"
                disp_error_msg_variable = arg_resolved_value(which_arg)
                Display_Error_Msg()
                Exit Sub
            End If

            ' The item's level segment (1-based) selects the row, and argument 2's resolved value
            ' (0-based, below the item's level count) selects the level.
            update_arg_value = Form1.nl_value(level_seg - 1, arg_resolved_value(which_arg))

            ' Switching back to argument 1 makes Update_Storage_Value write update_arg_value into
            ' argument 1's storage.
            which_arg = 1
            Update_Storage_Value()
        Catch excep As Exception
            ' Any failure is reported with the routine name and ends the run through Quit_Valgen.
            MsgBox("Cmd_LevelValue rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Print()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Print"
                Form1.Process_Debug()
            End If

            ' The print file is opened on the first print command and stays open for later ones.
            If print_file_open = False Then
                Cmd_Print_Open_File()
            End If

            which_arg = 1
            Get_Storage_Value()
            temp_arg1 = temp_arg

            ' Arguments 2 to 4 are read as absolute values rather than from storage; argument 2
            ' supplies a width and argument 3 the layout code.
            which_arg = 2
            Get_Absolute_Value()
            temp_arg2 = temp_arg

            which_arg = 3
            Get_Absolute_Value()
            temp_arg3 = temp_arg

            which_arg = 4
            Get_Absolute_Value()
            temp_arg4 = temp_arg

            ' Each special layout exits after appending its field, so only the remaining codes
            ' reach the numeric format.
            Select Case temp_arg3
                Case "256"
                    Cmd_Print_256_Processing()
                    Exit Sub
                Case "257"
                    Cmd_Print_257_Processing()
                    Exit Sub
                Case "258"
                    Cmd_Print_258_Processing()
                    Exit Sub
            End Select

            ' 111117   MOVED ALL AFTER 258 INTO CMD_PRINT_1_255_PROCESSING

            Cmd_Print_1_255_Processing()

        Catch excep As Exception
            MsgBox("Cmd_Print rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Print_1_255_Processing()

        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Print_1_255_Processing"
                Form1.Process_Debug()
            End If

            '030130  SET UP A FORMAT TO USE
            Dim nr_formatstring As String
            Dim formatlength As Integer
            ' The length of the chosen format string serves as the field width.
            nr_formatstring = Form1.nr_format(CInt(Val(temp_arg3)))               'RETURNS 1-255
            formatlength = Len(nr_formatstring)

            ' RSet right-aligns the formatted number, padding on the left or keeping only the
            ' leftmost characters if it is too long; with format "##0.00" and value 3.5 the field
            ' is "  3.50", six characters wide.
            print_buffer = print_buffer & RSet(Format(temp_arg1, nr_formatstring), formatlength)
            last_print_pos = last_print_pos + formatlength

        Catch excep As Exception
            MsgBox("Cmd_Print_1_255_Processing rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Print_256_Processing()

        Dim display_length As Integer
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Print_256_Processing"
                Form1.Process_Debug()
            End If

            ' A width of "00" means the width comes from the item itself: its defined size for
            ' card-item references, otherwise the length of the value.
            If temp_arg2 = "00" Then
                Select Case arg_ind(1)
                    Case "C"
                        display_length = Form1.nf_size(Mid(arg_resolved_addr(1), 1, 1) - 1, Val(Mid(arg_resolved_addr(1), 2) - 1))
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        display_length = Form1.nf_size(arg_ind(1) - 1, arg_value(1) - 1)
                    Case Else
                        display_length = Len(temp_arg1)
                End Select
            Else
                ' An explicit width such as "05" gives Val 5.
                display_length = Val(temp_arg2)
            End If

            ' LSet pads on the right, or keeps only the leftmost characters, so the value "AB" in
            ' width 5 becomes "AB   ".
            print_buffer = print_buffer & LSet(temp_arg1, display_length)
            last_print_pos = last_print_pos + display_length

        Catch excep As Exception
            MsgBox("Cmd_Print_256_Processing rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Print_257_Processing()

        Dim display_length As Integer
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Cmd_Print_257_Processing"
                Form1.Process_Debug()
            End If

            ' The width is chosen exactly as in Cmd_Print_256_Processing; only the alignment
            ' differs.
            If temp_arg2 = "00" Then
                Select Case arg_ind(1)
                    Case "C"
                        display_length = Form1.nf_size(Mid(arg_resolved_addr(1), 1, 1) - 1, Val(Mid(arg_resolved_addr(1), 2) - 1))
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        display_length = Form1.nf_size(arg_ind(1) - 1, arg_value(1) - 1)
                    Case Else
                        display_length = Len(temp_arg1)
                End Select
            Else
                display_length = Val(temp_arg2)
            End If

            ' RSet pads on the left instead, so "AB" in width 5 becomes "   AB", and
            ' last_print_pos grows by the full width either way.
            print_buffer = print_buffer & RSet(temp_arg1, display_length)
            last_print_pos = last_print_pos + display_length

        Catch excep As Exception
            MsgBox("Cmd_Print_257_Processing rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try
    End Sub
End Class
