' Resolves the arguments of a parsed statement into values by reading fields out of per-card data
' buffers held on Form1, working through form-level state that its methods share.
' Get_Card_Item_Data finds an item inside a card's buffer using Form1's position, size and type
' tables, converts that slice by its type and stores it in arg_resolved_value for the argument.
' Find_Storage sets udms from an argument and, for a "C" indicator, reads a four-character
' card/item code from univers_data_ms and passes it to Get_Card_Item_Data. The three Get_..._Value
' methods then copy into temp_arg either that resolved value or the raw arg_value of the argument
' chosen by which_arg, and callers read temp_arg afterwards. Each method writes a trace through
' Form1.Process_Debug when the file named by Form1.exe_path and Form1.almond_file exists, and most
' failures show a message box and call Quit_Valgen.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    '****************************************************************************************
    '****************************************************************************************
    Public Sub Get_Card_Item_Data(ByVal passed_card_nr As Object, _
                           ByVal passed_item_nr As Object, _
                           ByVal passed_arg As Object)
        ' Reads one item of one card into arg_resolved_value(passed_arg), converting the text
        ' slice according to the item's type code.
        Dim univers_address As Integer
        Dim univers_size As Integer
        Dim univers_type As Integer

        Dim almond_data(7) As Byte

        Try

            ' Tracing only: the file's presence switches it on, and its content is not read here.
            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Get_Card_Item_Data"
                Form1.Process_Debug()
            End If

            ' A card with no buffer resolves to 0. The pseudo-item "000" resolves to 1, so it
            ' works as a test for whether the card is present. Neither case touches the type
            ' tables.
            If Form1.rtn.DBuf(passed_card_nr) = Nothing Then
                arg_resolved_value(passed_arg) = 0

            ElseIf passed_item_nr = "000" Then
                arg_resolved_value(passed_arg) = 1
            Else

                ' Card and item numbers are 1-based while the nf_ tables are indexed from zero,
                ' hence the -1. For card 2, item 15, the type, position and size come from row 1,
                ' column 14. A type code not listed below leaves arg_resolved_value unchanged.
                univers_type = Form1.nf_type(passed_card_nr - 1, passed_item_nr - 1)

                Select Case univers_type

                    'Type Ident StrList Card(500); {1 Ascii coded string Aaa}
                    Case 1
                        ' nf_pos is a 1-based character offset, as Mid expects, and nf_size is the
                        ' field width in characters.
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        temp_string = Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)
                        arg_resolved_value(passed_arg) = Form1.rtn.WipeOut(temp_string)

                        'Type POpr    Card(752); {2 Integer (16bit, signed) POpr}
                    Case 2
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        temp_integer_string = Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)
                        arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Integer(temp_integer_string)

                        'Type RealNr Card(628); {3 Single Real}
                        'Type RealHNr Card(629); {3 Single Real}
                    Case 3
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        temp_single_string = Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)
                        arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Single(temp_single_string)

                        'Type RealTot Card(29); {4 Real}
                        'Type Time Card(36); {4 Real}
                    Case 4
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        temp_double_string = Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)
                        arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_Double(temp_double_string)

                        'Type On/Off    Card(1000); {5 Boolean - OnOff (1=On 0=Off)}
                        'Type OpenBox   Card(1013); {7 Boolean - OpenBox (1=Open 0=Close)}
                    Case 5, 7
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        ' Only the first character of the slice counts. Its character code becomes
                        ' the byte value, so a field holding character code 1 yields 1 and code 0
                        ' yields 0.
                        arg_resolved_value(passed_arg) = CByte(Asc(Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)))

                        'Type YesNoB Card(1304); {9 Byte - YES/NO (0=Yes 1=No)}
                    Case 9
                        univers_address = Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1)
                        univers_size = Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)
                        temp_integer_string = Mid(Form1.rtn.DBuf(passed_card_nr), univers_address, univers_size)
                        arg_resolved_value(passed_arg) = Form1.rtn.Convert_String_to_True_Integer(temp_integer_string)
                End Select
            End If

        Catch ex As Exception
            ' Any failure, such as an out-of-range card or item index, ends the run through
            ' Quit_Valgen after showing the message.
            MsgBox("Get_Card_Item_Data rtn failed: " & ex.ToString)
            Me.Quit_Valgen()
        End Try
    End Sub
    '****************************************************************************************
    '****************************************************************************************
    Public Function Prep_Format(ByVal temp_data_format As Object) As Object
        ' Turns the fractional part of a number format into fixed digits: each # after the first
        ' period becomes 0, the part before it keeps its # placeholders, and trailing blanks are
        ' trimmed. On failure this returns "err" rather than quitting.
        Dim period_found As Integer
        Dim work_string As String
        Dim temp_format As String

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Prep_Format"
                Form1.Process_Debug()
            End If

            period_found = InStr(temp_data_format, ".")

            ' With no period there is nothing to fix, so "### " comes back as "###".
            If period_found = 0 Then
                temp_format = RTrim(temp_data_format)
                Return (temp_format)
            End If

            work_string = Mid(temp_data_format, 1, period_found - 1)

            ' Replace with a start position returns only the text from that position on, which is
            ' why the prefix before the period is added back. For "##.## " the period is at 3, the
            ' prefix is "##" and the tail is ".00 ", giving "##.00".
            temp_format = work_string & Replace(temp_data_format, "#", "0", period_found)

            Return (RTrim(temp_format))

        Catch ex As Exception
            MsgBox("Prep_Format rtn failed: " & ex.ToString)
            Return "err"
        End Try
    End Function
    '****************************************************************************************
    '****************************************************************************************
    Public Sub Find_Storage(ByVal passed_arg As Object)

        ' Sets udms from the argument according to its indicator, or for "C" resolves a card item
        ' into arg_resolved_value. Indicators other than " ", "@" and "C" change nothing.
        Dim temp_univers_data_string As String

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Find_Storage"
                Form1.Process_Debug()
            End If

            temp_univers_data_string = Nothing

            Select Case arg_ind(passed_arg)
                Case " "

                    ' Direct form: the argument's value is the slot number itself, and non-numeric
                    ' text gives 0 through Val.
                    udms = Val(arg_value(passed_arg))
                    Exit Sub

                Case "@"

                    ' Double lookup: the slot named by the argument holds another slot number, and
                    ' udms ends as the content of that second slot. If the argument is 5 and
                    ' univers_data_ms(5) is 12, udms becomes univers_data_ms(12).
                    udms = Val(arg_value(passed_arg))
                    temp_univers_data_string = univers_data_ms(udms).ToString
                    udms = univers_data_ms(Val(temp_univers_data_string))
                    Exit Sub

                Case "C"

                    udms = Val(arg_value(passed_arg))
                    temp_univers_data_string = univers_data_ms(udms).ToString

                    ' The slot must hold exactly four characters: the first is the card number and
                    ' the remaining three are the item number. "2015" therefore asks for card 2,
                    ' item 15, with the result going to arg_resolved_value(passed_arg).
                    If Len(temp_univers_data_string) = 4 Then
                        Get_Card_Item_Data(CInt(Val(Mid(temp_univers_data_string, 1, 1))), _
                                           CInt(Val(Mid(temp_univers_data_string, 2, 4))), _
                                           (passed_arg))
                    Else
                        ' Any other length is reported without quitting, and arg_resolved_value is
                        ' left as it was.
                        disp_error_msg_txt = "Invalid format for CAAA card indirect addressing. Stop and Correct."
                        disp_error_msg_variable = temp_univers_data_string
                        Me.Display_Error_Msg()
                    End If


            End Select

        Catch ex As Exception
            MsgBox("Find_Storage rtn failed: " & ex.ToString)
            Me.Quit_Valgen()
        End Try
    End Sub
    '****************************************************************************************
    '****************************************************************************************
    Public Sub Get_Storage_Value()
        ' Copies into temp_arg the value for the argument chosen by which_arg. It expects
        ' arg_resolved_value to be filled beforehand, for instance by Get_Card_Item_Data through
        ' Find_Storage.
        Dim temp_ind As Integer

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Get_Storage_Value"
                Form1.Process_Debug()
            End If

            ' Cleared first so that a card item whose type code is not handled below leaves
            ' temp_arg as Nothing.
            temp_arg = Nothing

            ' A digit indicator names a card, and arg_value then holds that card's item number.
            If InStr("123456789", arg_ind(which_arg)) > 0 Then

                If arg_value(which_arg) = "000" Then
                    temp_arg = arg_resolved_value(which_arg)
                    Exit Sub
                End If

                ' The string indicator and value are converted implicitly to numbers for the
                ' zero-based tables: "3" with "007" reads row 2, column 6.
                temp_ind = Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)

                Select Case temp_ind

                    'Type Ident StrList Card(500); {1 Ascii coded string Aaa}
                    Case 1
                        temp_arg = arg_resolved_value(which_arg)

                        'Type On/Off    Card(1000); {5 Boolean - OnOff (1=On 0=Off)}
                        'Type OnOff    Card(1119); {5 Boolean - OnOff (1=On 0=Off)}
                        'Type CurPulse Card(1169); {5 Boolean - OnOff (1=On 0=Off)}
                        'Type OpenBox   Card(1013); {7 Boolean - OpenBox (1=Open 0=Close)}
                        'Type YesNoB Card(1304); {9 Byte - YES/NO (0=Yes 1=No)}
                    Case 2, 3, 4, 5, 7, 9
                        temp_arg = arg_resolved_value(which_arg)

                End Select

            Else
                temp_arg = arg_resolved_value(which_arg)
            End If


        Catch ex As Exception
            MsgBox("Get_Storage_Value rtn failed: " & ex.ToString)
            Me.Quit_Valgen()
        End Try
    End Sub
    '****************************************************************************************
    '****************************************************************************************
    Public Sub Get_Storage_or_Absolute_Value()
        ' Behaves like Get_Storage_Value except that the non-card indicator "a" yields the literal
        ' argument text instead of a resolved value.
        Dim temp_ind As Integer

        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Get_Storage_or_Absolute_Value"
                Form1.Process_Debug()
            End If

            temp_arg = Nothing

            If InStr("123456789", arg_ind(which_arg)) > 0 Then

                If arg_value(which_arg) = "000" Then
                    temp_arg = arg_resolved_value(which_arg)
                    Exit Sub
                End If

                temp_ind = Form1.nf_type(arg_ind(which_arg) - 1, arg_value(which_arg) - 1)

                Select Case temp_ind

                    'Type Ident StrList Card(500); {1 Ascii coded string Aaa}
                    Case 1
                        temp_arg = arg_resolved_value(which_arg)

                    Case 2, 3, 4, 5, 7, 9
                        temp_arg = arg_resolved_value(which_arg)

                End Select
            Else
                ' "a" marks an absolute operand, so the text of arg_value is used as written.
                If arg_ind(which_arg) = "a" Then
                    temp_arg = arg_value(which_arg)
                Else
                    temp_arg = arg_resolved_value(which_arg)
                End If
            End If


        Catch ex As Exception
            MsgBox("Get_Storage_or_Absolute_Value rtn failed: " & ex.ToString)
            Me.Quit_Valgen()
        End Try
    End Sub
    '****************************************************************************************
    '****************************************************************************************
    Public Sub Get_Absolute_Value()
        ' Always takes the literal text of arg_value, ignoring the indicator and any resolved
        ' value.
        Try

            If System.IO.File.Exists(Form1.exe_path & Form1.almond_file) Then
                Form1.debug_string1 = "Get_Absolute_Value"
                Form1.Process_Debug()
            End If

            temp_arg = Nothing
            temp_arg = arg_value(which_arg)
        Catch ex As Exception
            MsgBox("Get_Absolute_Value rtn failed: " & ex.ToString)
            Me.Quit_Valgen()
        End Try
    End Sub

End Class
