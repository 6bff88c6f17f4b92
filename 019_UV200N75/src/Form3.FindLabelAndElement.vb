' Keeps Univers records and lookup tables in step with the Valgen emulation. One routine writes an
' item's value into its card record at the position and width held in Form1's nf_ arrays. Two
' routines scan the data-label list for a label or a return level, and a lookup resolves a table,
' row and column from temp_arg1, temp_arg3, temp_arg4 and temp_arg5. The lookup sets
' uit_row_processing and then calls Find_TE_Direct or Find_TE_NonDirect, once for the row and once
' for the column. Results pass back through shared fields such as udl, uit, uit_found_row,
' uit_found_col and found_table_lookup_error rather than return values, and failures end in
' Display_Error_Msg or Quit_Valgen.
Imports System.Windows.Forms
Imports UniversRtns.Univers

Partial Public Class Form3
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Card and item numbers are 1-based while the nf_type, nf_pos and nf_size arrays are 0-based,
    ''' so card 3 item 5 reads nf_type(2, 4). Each case overwrites part of DBuf in place with the
    ''' Mid statement, which replaces at most nf_size characters starting at nf_pos and never
    ''' changes the record's length.
    ''' </summary>
    Public Sub Update_Card_Item_Data(ByVal passed_card_nr As Object, ByVal passed_item_nr As Object, ByVal passed_arg As Object)

        'This routine moves the current value of the item (passed_arg) to the proper place in the appropriate univers record (rtn.DBuf)

        'First this data item is changed to the appropriate format for Univers

        'Then the entire record is broken down into items and the associated updated item replaced in rtn.DBuf

        Try

            ' Tracing is switched on by the presence of a file at Form1.exe_path & almond_file;
            ' when it exists, the routine's name is handed to Form1.Process_Debug, and every
            ' routine here repeats this check.
            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Update_Card_Item_Data"
                Form1.Process_Debug()
            End If

            ' A card whose record buffer is empty has nothing to patch, so the value is dropped.
            If Form1.rtn.DBuf(passed_card_nr) = vbNullString Then
                Exit Sub
            End If

            ' Item number "000" means there is no item to update; it is compared as text here
            ' before it is used as a number in the index arithmetic below.
            If passed_item_nr = "000" Then
                Exit Sub
            End If

            ' The item's stored type decides how the value is converted to record text before it
            ' is written.
            Select Case Form1.nf_type(passed_card_nr - 1, passed_item_nr - 1)

                ' Text is right-trimmed and then padded with nulls to the item's full width, so
                ' shorter new text wipes out any leftover characters from the old value.
                Case 1
                    passed_arg = RTrim(passed_arg)
                    'Assign to record
                    passed_arg = Form1.rtn.Pad_With_Nulls(passed_arg, Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1))
                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = passed_arg

                ' The value must fit in a Short, or CShort throws and the Catch below offers to
                ' quit.
                Case 2
                    temp_integer_string = Form1.rtn.Convert_Integer_to_String(CShort(passed_arg))
                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_integer_string

                Case 3

                    temp_single_string = Form1.rtn.Convert_Single_to_String(CSng(passed_arg))
                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_single_string

                Case 4

                    temp_double_string = Form1.rtn.Convert_Double_to_String(CDbl(passed_arg))
                    Dim temp_year As String
                    temp_year = Mid(Form1.rtn.DBuf(1), 4, 6)
                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_double_string

                ' Types 5 and 7 store a single character whose code is the value, which must fall
                ' between 0 and 255 for CByte to succeed.
                Case 5, 7

                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = Chr(CByte(passed_arg))

                Case 9 ' A STF Boolean 

                    temp_true_integer_string = Form1.rtn.Convert_True_Integer_to_String(CInt(passed_arg))
                    'Insert data into the univers record based on the item size and starting attribute
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_true_integer_string

            End Select

        Catch ex As Exception
            ' Any conversion or index failure ends up here, and the user can stop the emulation
            ' through Quit_Valgen.
            MsgBox("Update_Card_Item_Data rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' Scans the label list for the label named by arg_value(which_arg), compared with characters 9
    ''' through 11 of each entry. On a match, udl holds that entry's index; an empty entry marks the
    ''' end of the list, and udl is then left at 0 to signal that no label was found.
    ''' </summary>
    Public Sub Find_Label()

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_Label"
                Form1.Process_Debug()
            End If

            For udl = 1 To udl_max + 1
                If univers_data_label(udl) = vbNullString Then
                    ' bypass_find_label_err_msg lets a caller probe for a label without the user
                    ' seeing an error.
                    If Not bypass_find_label_err_msg Then
                        disp_error_msg_txt = "Undefined Label. Stop and Correct."
                        disp_error_msg_variable = arg_value(which_arg)
                        Display_Error_Msg()
                    End If
                    udl = 0
                    Exit Sub
                ElseIf arg_value(which_arg) = Mid(univers_data_label(udl), 9, 3) Then
                    Exit Sub
                End If
            Next udl

        Catch ex As Exception
            MsgBox("Find_Label rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' Works like Find_Label but matches return_level against the number in characters 12 and 13 of
    ''' each label. For example, an entry whose characters 12 and 13 are "03" matches return_level
    ''' 3; udl is left at 0 when the list ends without a match.
    ''' </summary>
    Public Sub Find_Latest_Return()

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_Latest_Return"
                Form1.Process_Debug()
            End If

            For udl = 1 To udl_max + 1
                If univers_data_label(udl) = vbNullString Then
                    disp_error_msg_txt = "Unable to find return label, check logic.  Falling thru to next statement"
                    disp_error_msg_variable = ""
                    Display_Error_Msg()
                    udl = 0
                    Exit Sub
                ElseIf return_level = Val(Mid(univers_data_label(udl), 12, 2)) Then
                    Exit Sub
                End If
            Next udl

        Catch ex As Exception
            MsgBox("Find_Latest_Return rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    Public Sub Display_Error_Msg()

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Display_Error_Msg"
                Form1.Process_Debug()
            End If

            ' The command sequence number is right-aligned in four characters, so command 7 shows
            ' as "   7" followed by the trimmed command line.
            Dim response As MsgBoxResult = MsgBox(disp_error_msg_txt & "  (" & disp_error_msg_variable & ")" & vbCr & "Current Command Line:" & _
                                                  vbCr & RSet(Format(current_command_seq_nr, "###0"), 4) & " " & RTrim(current_command_line) & vbCr & _
                                                  "Clicking Cancel will exit Valgen Emulation", MsgBoxStyle.OkCancel, "Valgen Exception Error")

            ' OK simply returns to the caller, which decides whether to continue; Cancel runs the
            ' quit command and its follow-up processing.
            If response = vbCancel Then
                'Cancel button was chosen
                Cmd_Quit()
                Process_Quit_Commands()
            End If

        Catch ex As Exception
            MsgBox("Display_Error_Msg rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' The debug-variables form is built and filled each time the button is checked, so it shows
    ''' current values, and it is only hidden when the button is unchecked.
    ''' </summary>
    Private Sub rb_display_variables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_display_variables.CheckedChanged

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "rb_display_variables_CheckedChanged"
                Form1.Process_Debug()
            End If

            If rb_display_variables.Checked Then
                Create_Form_Debug_Variables()
                Populate_Debug_Variables_Listbox()
                Form_Debug_Variables.Visible = True
            Else
                Form_Debug_Variables.Visible = False
            End If

        Catch ex As Exception
            MsgBox("rb_display_variables_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' Callers read the outcome from shared fields: uit is the table index, uit_found_row and
    ''' uit_found_col are 0-based positions, and found_table_lookup_error is True when any step
    ''' fails.
    ''' </summary>
    Public Sub Find_Table_Element()

        'Finds the correct table and the correct row and column

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_Table_Element"
                Form1.Process_Debug()
            End If

            'locate appropriate table
            found_table_lookup_error = True
            ' Table slots 0 to 99 are searched for the one whose pointer equals temp_arg1; if none
            ' match, the error flag set above stays True.
            uit = 0
            Do
                If uit_pointer(uit) = temp_arg1 Then
                    found_table_lookup_error = False
                    Exit Do
                End If
                uit += 1
            Loop Until uit > 99

            If found_table_lookup_error Then Exit Sub

            ' The first pass resolves the row and the second the column, and uit_row_processing
            ' tells the helper routines which header set and which argument to use.
            For i As Integer = 1 To 2
                Dim temp_search_method As Byte
                If i = 1 Then
                    uit_row_processing = True
                    temp_search_method = uit_row_search_method(uit)
                Else
                    uit_row_processing = False
                    temp_search_method = uit_col_search_method(uit)
                End If

                Select Case temp_search_method
                    Case 0
                        Find_TE_Direct()
                    Case 1, 2, 3, 4
                        Find_TE_NonDirect()
                    Case Else
                        'STOP*** Invalid Index Type
                        disp_error_msg_txt = "Invalid Index Type.  Falling thru to next statement"
                        If uit_row_processing Then
                            disp_error_msg_variable = uit_row_search_method(uit).ToString
                        Else
                            disp_error_msg_variable = uit_col_search_method(uit).ToString
                        End If
                        Display_Error_Msg()
                        Exit Sub
                End Select

                ' The helper may have flagged a failed search, so later steps must not run on a
                ' stale row or column.
                If found_table_lookup_error Then Exit Sub

                If i = 1 Then
                    ' Valid indexes run from 0 to count minus 1; a table with 5 rows accepts rows
                    ' 0 to 4.
                    If uit_found_row < 0 OrElse uit_found_row > (uit_row_count(uit) - 1) Then
                        'Row index below zero or exceeds row count.  Stop processing.
                        found_table_lookup_error = True
                        Exit Sub
                    End If
                Else
                    If uit_found_col < 0 OrElse uit_found_col > (uit_col_count(uit) - 1) Then
                        'Col index below zero or exceeds col count.  Stop processing.
                        found_table_lookup_error = True
                        Exit Sub
                    End If
                End If
            Next i

            ' temp_arg5 is the element number within the cell and must not exceed that cell's
            ' element count.
            If CInt(temp_arg5) > uit_cell_element_count(uit) Then
                'stop*** Table Element number exceeds element count for cell
                found_table_lookup_error = True
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Find_Table_Element rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' In direct indexing the argument itself is the 1-based position, so temp_arg3 = 1 gives row
    ''' 0. The flag found_table_lookup_error is not touched here, so it keeps the False set once the
    ''' table was found.
    ''' </summary>
    Public Sub Find_TE_Direct()

        'Processes direct search method when locating a table element

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_TE_Direct"
                Form1.Process_Debug()
            End If

            If uit_row_processing Then
                uit_found_row = CInt(temp_arg3) - 1
            Else
                uit_found_col = CInt(temp_arg4) - 1
            End If

        Catch ex As Exception
            MsgBox("Find_TE_Direct rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' Walks the row or column headers in order until it finds one equal to or greater than the
    ''' argument; temp_le_value keeps the last header that was smaller. Method 1 needs an exact
    ''' match, method 2 takes the nearest header, and methods 3 and 4 take the largest header not
    ''' above the argument. The scan therefore relies on the headers being in ascending order.
    ''' </summary>
    Public Sub Find_TE_NonDirect()

        'Processes 4 non-direct search methods when locating a table row or column element

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_TE_NonDirect"
                Form1.Process_Debug()
            End If

            Dim temp_le_value As Object = Nothing
            Dim temp_arg_value As Object = Nothing

            ' The argument is converted to the header type (1 integer, 2 single, 3 trimmed text)
            ' so that the late-bound comparisons below compare like with like; with any other
            ' header type the argument stays Nothing.
            If uit_row_processing Then
                Select Case uit_row_hdr_type(uit)
                    Case 1
                        temp_arg_value = CInt(temp_arg3)
                    Case 2
                        temp_arg_value = CSng(temp_arg3)
                    Case 3
                        temp_arg_value = RTrim(CStr(temp_arg3))
                End Select
            Else
                Select Case uit_col_hdr_type(uit)
                    Case 1
                        temp_arg_value = CInt(temp_arg4)
                    Case 2
                        temp_arg_value = CSng(temp_arg4)
                    Case 3
                        temp_arg_value = RTrim(CStr(temp_arg4))
                End Select
            End If

            Dim temp_exact_found As Boolean = False
            Dim temp_greater_found As Boolean = False
            Dim i As Integer

            ' When the loop leaves through Exit For, i is the index of the matching or first
            ' greater header; when no header stops it, i ends at 99.
            For i = 0 To 98
                If uit_row_processing Then
                    If uit_row_hdr_value(uit, i) = temp_arg_value Then
                        temp_exact_found = True
                        Exit For
                    End If
                    If uit_row_hdr_value(uit, i) > temp_arg_value Then
                        temp_greater_found = True
                        Exit For
                    End If
                    temp_le_value = uit_row_hdr_value(uit, i)
                End If

                If Not uit_row_processing Then
                    If uit_col_hdr_value(uit, i) = temp_arg_value Then
                        temp_exact_found = True
                        Exit For
                    End If
                    If uit_col_hdr_value(uit, i) > temp_arg_value Then
                        temp_greater_found = True
                        Exit For
                    End If
                    temp_le_value = uit_col_hdr_value(uit, i)
                End If
            Next i

            Dim temp_search_method As Byte
            If uit_row_processing Then
                temp_search_method = uit_row_search_method(uit)
            Else
                temp_search_method = uit_col_search_method(uit)
            End If
            ' The flag is cleared here so that a failure from an earlier pass cannot carry over;
            ' only the cases below set it again.
            found_table_lookup_error = False
            Select Case temp_search_method
                Case 1
                    If temp_exact_found Then
                        If uit_row_processing Then
                            uit_found_row = i
                        Else
                            uit_found_col = i
                        End If
                    Else
                        found_table_lookup_error = True
                    End If
                Case 2

                    If temp_exact_found Then
                        If uit_row_processing Then
                            uit_found_row = i
                        Else
                            uit_found_col = i
                        End If
                    Else
                        Dim temp_diff1 As Double
                        Dim temp_diff2 As Double

                        If uit_row_processing Then
                            ' With headers 10, 20, 30 and an argument of 24, the scan stops at i =
                            ' 2, diff1 = 30 - 24 = 6 and diff2 = 24 - 20 = 4, so row 1 (header 20)
                            ' is chosen. An argument of 26 gives diff1 = 4 and diff2 = 6, so row 2
                            ' is chosen, and a tie goes to the greater header.
                            temp_diff1 = uit_row_hdr_value(uit, i) - temp_arg_value
                            temp_diff2 = temp_arg_value - temp_le_value
                            ' At i = 0 no smaller header exists, so the first header is taken
                            ' whatever the differences are.
                            If i > 0 AndAlso temp_diff1 > temp_diff2 Then
                                uit_found_row = i - 1
                            Else
                                uit_found_row = i
                            End If
                        Else
                            temp_diff1 = uit_col_hdr_value(uit, i) - temp_arg_value
                            temp_diff2 = temp_arg_value - temp_le_value
                            If i > 0 AndAlso temp_diff1 > temp_diff2 Then
                                uit_found_col = i - 1
                            Else
                                uit_found_col = i
                            End If
                        End If
                    End If
                Case 3, 4
                    If temp_exact_found Then
                        If uit_row_processing Then
                            uit_found_row = i
                        Else
                            uit_found_col = i
                        End If
                    Else
                        ' With headers 10, 20, 30 and an argument of 24, the result is index 1
                        ' (header 20). An argument of 5 stops at i = 0 with nothing below it, so
                        ' the lookup fails.
                        If uit_row_processing Then
                            If i = 0 Then
                                found_table_lookup_error = True
                            Else
                                uit_found_row = i - 1
                            End If
                        Else
                            If i = 0 Then
                                found_table_lookup_error = True
                            Else
                                uit_found_col = i - 1
                            End If
                        End If
                    End If
                Case Else
                    found_table_lookup_error = True
            End Select

        Catch ex As Exception
            MsgBox("Find_TE_Exact rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub


    ''' <summary>
    ''' Each routine's Catch calls this prompt. Yes runs the same quit sequence as Cancel in
    ''' Display_Error_Msg; No returns and lets processing continue.
    ''' </summary>
    Public Sub Quit_Valgen()

        'This routine allows the user to quit Valgen after a critical error occurs
        '(Primarily used when VB can't support the invalid usage of a Valgen internal function)
        Dim response As MsgBoxResult

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Quit_Valgen"
                Form1.Process_Debug()
            End If

            response = MsgBox("A critical error has occurred." & vbCr & _
                              "It is STRONGLY recommended that you quit Valgen." & vbCr & _
                              "If you elect to proceed results will be unpredictable." & _
                              vbCr & "Do you wish to Quit Valgen Processing?", MsgBoxStyle.YesNo, "Critical Valgen Error")

            If response = MsgBoxResult.Yes Then
                'YES button was chosen
                Cmd_Quit()
                Process_Quit_Commands()
            Else
                'NO button was chosen, continue
            End If

        Catch ex As Exception
            ' This handler only reports the error, because calling Quit_Valgen from here would
            ' repeat the same prompt from inside itself.
            MsgBox("Quit_Valgen rtn failed: " & ex.ToString)
        End Try

    End Sub


End Class
