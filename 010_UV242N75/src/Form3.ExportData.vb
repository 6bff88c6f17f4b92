' Converts one field of a card record held in Form1.rtn.DBuf between its stored form and text.
' Export_Data reads the field picked by the shared which_card and which_factor, decodes it by its
' Form1.nf_type code and leaves the text in temp_export_field. Update_Live_Data does the reverse:
' it encodes update_live_data_text and writes it over the same characters. Both find the field
' through Form1.nf_pos and nf_size, so which_card and which_factor must be set before either call.
' Failures are shown in a message box rather than raised.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form


    Public Sub Export_Data()

        Try
            ' Cleared first so that an early exit, a type with no branch (Date, GPS) or an
            ' exception leaves no text from an earlier field.
            temp_export_field = vbNullString

            Dim which_factor_number As Integer = which_factor

            ' DBuf is indexed by the 1-based card number, while the nf_* tables below use (card -
            ' 1, factor - 1). A buffer that is vbNullString or empty exits here, because VB treats
            ' the two as equal.
            If Form1.rtn.DBuf(which_card) = vbNullString Then Exit Sub

            ' Each branch cuts the field with Mid, which is 1-based: nf_pos is the first character
            ' and nf_size the character count.
            Select Case Form1.nf_type(which_card - 1, which_factor_number - 1)

                Case 0     'New

                    Dim temp_name As String
                    ' The Convert_String_to_Hex result set just below is replaced in both branches
                    ' of the If that follows.
                    temp_name = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))
                    temp_export_field = Form1.rtn.Convert_String_to_Hex(temp_name)
                    If which_card = 1 Then
                        Dim my_data As String
                        Dim temp_data As Integer

                        ' Card 1 reverses characters 1 to 3 and adds Chr(0) as a fourth. For a
                        ' field "ABC" the string passed on is "CBA" & Chr(0).
                        my_data = (Mid(temp_name, 3, 1))
                        my_data = my_data & (Mid(temp_name, 2, 1))
                        my_data = my_data & (Mid(temp_name, 1, 1)) & Chr(0)
                        temp_data = Form1.rtn.Convert_String_to_True_Integer(my_data)

                        temp_export_field = temp_data.ToString
                    Else
                        ' Other cards keep the fifth character's code in temp_series_card and use
                        ' characters 2 to 4 in reverse, so "xABCS" gives "CBA" & Chr(0).
                        temp_series_card = Asc(Mid(temp_name, 5, 1))

                        Dim my_data As String
                        Dim temp_data As Integer

                        my_data = (Mid(temp_name, 4, 1))
                        my_data = my_data & (Mid(temp_name, 3, 1))
                        my_data = my_data & (Mid(temp_name, 2, 1)) & Chr(0)
                        temp_data = Form1.rtn.Convert_String_to_True_Integer(my_data)

                        temp_export_field = temp_data.ToString
                    End If

                Case 1     'Alpha

                    Dim temp_name As String
                    temp_name = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))
                    ' The slice is cut again to nf_size after WipeOut. The space added and then
                    ' removed by RTrim means an empty field exports as an empty string.
                    temp_name = Form1.rtn.WipeOut(temp_name)
                    temp_export_field = Mid(temp_name, 1, Form1.nf_size(which_card - 1, which_factor_number - 1)) & " "
                    temp_export_field = RTrim(temp_export_field)

                Case 2     'Integer

                    Dim temp_integer_string As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))

                    Dim temp_integer As Short
                    ' The stored bytes are read as a 16-bit Short, not the 32-bit Integer used by
                    ' the True Integer case.
                    temp_integer = Form1.rtn.Convert_String_to_Integer(temp_integer_string)

                    Dim temp_format As String
                    ' nf_format is an index into Form1.nr_format, and Prep_Format turns that entry
                    ' into the pattern that Format uses. Every numeric case below looks up its
                    ' format the same way.
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_integer, temp_format))

                Case 3     'Single

                    Dim temp_single_string As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))
                    Dim temp_single As Single
                    temp_single = Form1.rtn.Convert_String_to_Single(temp_single_string)

                    Dim temp_format As String
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_single, temp_format))

                Case 4     'Double

                    Dim temp_double_string As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))
                    Dim temp_double As Double
                    temp_double = Form1.rtn.Convert_String_to_Double(temp_double_string)

                    Dim temp_format As String
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_double, temp_format))

                Case 5     'Yes/No

                    Dim temp_byte As Byte
                    ' Only the first character's code is used. An empty slice makes Asc throw, and
                    ' a code over 255 overflows the Byte. Either error ends in the Catch.
                    temp_byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1)))
                    Dim temp_format As String
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_byte, temp_format))

                Case 6     'Date

                Case 7     'Option
                    Dim temp_byte As Byte
                    temp_byte = Asc(Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1)))
                    Dim temp_format As String
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_byte, temp_format))

                Case 8     'GPS

                Case 9     'True Integer

                    Dim temp_true_integer_string As String = Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor_number - 1), Form1.nf_size(which_card - 1, which_factor_number - 1))

                    Dim temp_true_integer As Integer
                    temp_true_integer = Form1.rtn.Convert_String_to_True_Integer(temp_true_integer_string)

                    Dim temp_format As String
                    temp_format = Prep_Format(Form1.nr_format(Form1.nf_format(which_card - 1, which_factor_number - 1)))
                    temp_export_field = RTrim(Format(temp_true_integer, temp_format))


            End Select


        Catch ex As Exception
            ' Reports the failure and keeps the cleared value, so the caller still reads
            ' temp_export_field.
            MsgBox("Export_Data rtn failed: " & ex.ToString)
        End Try


    End Sub


    Public Sub Update_Live_Data()

        Try

            If Form1.rtn.DBuf(which_card) = vbNullString Then Exit Sub

            ' Types 0, 6 and 8 have no branch, so those fields are never written back.
            Select Case Form1.nf_type(which_card - 1, which_factor - 1)

                Case 1     'Alpha

                    update_live_data_text = RTrim(update_live_data_text)
                    ' The Mid statement never changes DBuf's length. Nulls pad a shorter text up
                    ' to nf_size, and longer text is cut off at nf_size, so the characters after
                    ' the field are not touched.
                    update_live_data_text = Form1.rtn.Pad_With_Nulls(update_live_data_text, Form1.nf_size(which_card - 1, which_factor - 1))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = update_live_data_text

                Case 2     'Integer

                    Dim new_integer_string As String
                    ' CShort throws on text that is not numeric or lies outside -32768 to 32767.
                    ' The Catch then reports it and DBuf stays unchanged.
                    new_integer_string = Form1.rtn.Convert_Integer_to_String(CShort(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = new_integer_string

                Case 3     'Single

                    Dim new_single_string As String
                    new_single_string = Form1.rtn.Convert_Single_to_String(CSng(update_live_data_text))
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = new_single_string

                Case 4     'Double

                    Dim new_double_string As String
                    new_double_string = Form1.rtn.Convert_Double_to_String(CDbl(update_live_data_text))
                    Dim some_string As String
                    some_string = Mid(Form1.rtn.DBuf(1), 4, 6)
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = new_double_string

                Case 5     'Yes/No
                    ' CByte accepts 0 to 255, and Chr turns the value into the single character
                    ' that Export_Data reads back with Asc.
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = Chr(CByte(update_live_data_text))

                Case 7     'Option
                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = Chr(CByte(update_live_data_text))


                Case 9     'True Integer
                    ' True Integer stuff
                    Dim temp_true_integer_string As String
                    ' CInt allows the full 32-bit range, unlike the Short used by the Integer
                    ' case.
                    temp_true_integer_string = Form1.rtn.Convert_True_Integer_to_String(CInt(update_live_data_text))

                    Mid(Form1.rtn.DBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = temp_true_integer_string

            End Select


        Catch ex As Exception
            ' The buffer is changed only by the final Mid statement in each branch, so a
            ' conversion that fails leaves it as it was.
            MsgBox("Update_Live_Data rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
