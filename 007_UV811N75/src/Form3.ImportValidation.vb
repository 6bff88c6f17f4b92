' Validates, converts and stores imported field data, and drives the sample preview and quit
' controls of the import screen. Import_Validation compares import_record_field(irf) with the low
' and high limits on Form2 for the item chosen by Form2.ud_card_type and ud_item_nr. It compares
' as text for nf_type 1 and as values for the numeric types. On failure it calls
' Import_Validation_Failed, which puts in the default and raises the flag that stops record
' output, and then builds a message. Update_Card_Item_Data writes a value, encoded by nf_type,
' into Form1's card buffer, and Populate_lb_Sample_Data previews up to ten records of the chosen
' file.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Public Sub Import_Validation()
        Try
            '  Check Low and High range limits for an imported field.
            Dim x, len_Source, src_low_range_length As Integer
            Dim failing_source_data As Object
            Dim num_low_range, num_high_range As Object
            Dim ud_low_limit, ud_high_limit, ud_default_limit As Object
            ud_low_limit = Form2.ud_low_limit
            ud_high_limit = Form2.ud_high_limit
            ud_default_limit = Form2.ud_default_limit
            ' nf_type is indexed from zero, so the card type and item number from Form2 are taken
            ' as counting from one. Type 1 is compared as text here; every other type goes on to
            ' the numeric path below.
            If Form1.nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1) = 1 Then
                Dim src_low_range, src_high_range As String
                Dim src_default As String
                src_low_range = Form2.ud_low_limit
                src_high_range = Form2.ud_high_limit
                len_Source = Len(import_record_field(irf))
                src_low_range_length = Len(src_low_range)
                ' Widens both limits to the field's length so that the field's extra characters
                ' are compared against padding: Chr(0) under the low limit and Chr(255) over the
                ' high one. Example: field "ABC" with low "A" and high "M" gives "A" plus two
                ' Chr(0) and "M" plus two Chr(255).
                If len_Source > src_low_range_length Then           ' if len_Source > src_low_range_length ( push out low limit with null's and high limit with x"ff"
                    For x = 1 To len_Source - src_low_range_length
                        src_low_range = src_low_range & Chr(0)
                        src_high_range = src_high_range & Chr(255)
                    Next
                Else
                    ' Otherwise the field itself is padded with spaces to the low limit's length.
                    ' For example, field "AB" against low "AAAA" becomes "AB" plus two spaces.
                    ' Equal lengths add nothing.
                    For x = 1 To src_low_range_length - len_Source
                        import_record_field(irf) = import_record_field(irf) & " "
                    Next
                End If
                If import_record_field(irf) >= src_low_range Then
                    If import_record_field(irf) <= src_high_range Then
                        ' Accepted. The spaces added above, and any trailing spaces the field
                        ' already had, are trimmed before the field is used.
                        import_record_field(irf) = RTrim(import_record_field(irf))
                        Exit Sub
                    Else
                        ' The failing value is captured before Import_Validation_Failed overwrites
                        ' the field with the default. A padded field is captured with its added
                        ' spaces.
                        failing_source_data = import_record_field(irf).ToString
                        Import_Validation_Failed()
                        import_record_validation_failed_msg = "High Range Exceeded. "
                    End If
                Else
                    failing_source_data = import_record_field(irf).ToString
                    Import_Validation_Failed()
                    import_record_validation_failed_msg = "Low Range Failed. "
                End If
                ' Only the first character is tested. A limit that was empty before padding, or
                ' that starts with Chr(0) or Chr(255), is shown by name.
                If Mid(src_low_range, 1, 1) = Chr(0) Then                ' Display Null values and x"ff"
                    src_low_range = "Low Values"
                End If
                If Mid(src_high_range, 1, 1) = Chr(255) Then
                    src_high_range = "High Values"
                End If
                ' The default is read from Form2's raw value, because the field now holds the
                ' trimmed default set by Import_Validation_Failed.
                If Mid(Form2.ud_default_limit, 1, 1) = Chr(0) Then
                    src_default = "Low Values"
                Else
                    src_default = Trim(Form2.ud_default_limit)
                End If
                import_record_validation_failed_msg = import_record_validation_failed_msg & "Data=" & failing_source_data & ", " & "Low=" & src_low_range & ", High=" & src_high_range & ", " & "Default=" & src_default
                Exit Sub
            End If
            ' Reached only for types other than 1. For a type not listed below, both limits stay
            ' Nothing.
            num_low_range = Nothing                 ' For Character range values, process is different.
            num_high_range = Nothing
            ' Every listed type takes its limits from Form2 unchanged. The comparisons below work
            ' on Object values and are resolved at run time.
            Select Case Form1.nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1)
                Case 2
                    num_low_range = Form2.ud_low_limit
                    num_high_range = Form2.ud_high_limit
                Case 3
                    num_low_range = Form2.ud_low_limit
                    num_high_range = Form2.ud_high_limit
                Case 4
                    num_low_range = Form2.ud_low_limit
                    num_high_range = Form2.ud_high_limit
                Case 5, 7                                      ' 1 Char byte Format type
                    num_low_range = Form2.ud_low_limit
                    num_high_range = Form2.ud_high_limit
                Case 9                                         ' 4 Byte True Integer Format type
                    num_low_range = Form2.ud_low_limit
                    num_high_range = Form2.ud_high_limit
            End Select
            If import_record_field(irf) >= num_low_range Then
                If import_record_field(irf) <= num_high_range Then
                    Exit Sub
                Else
                    failing_source_data = import_record_field(irf).ToString
                    ' Import_Validation_Failed must run before the message is built, because it
                    ' sets import_num_default_value, and the message reports that value.
                    Import_Validation_Failed()
                    import_record_validation_failed_msg = "High Limit Exceeded. Data=" & failing_source_data & ", " & "Low=" & num_low_range.ToString & ", High=" & num_high_range.ToString & ", " & "Default=" & import_num_default_value.ToString
                End If
            Else
                failing_source_data = import_record_field(irf).ToString
                Import_Validation_Failed()
                import_record_validation_failed_msg = "Low Limit Failed. Data=" & failing_source_data & ", " & "Low=" & num_low_range.ToString & ", High=" & num_high_range.ToString & ", " & "Default=" & import_num_default_value.ToString
            End If
            Exit Sub
        Catch ex As Exception
            ' Any exception shows its full text and then ends the whole import through
            ' Quit_Import. Each routine below handles errors the same way.
            MsgBox("Import_Validation rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    Public Sub Import_Validation_Failed()
        Try
            '  Set the veto'd value to the default value.  Their will be no record written when logging rules errors.
            import_record_validation_failed = True                      'Flag so that no records will be output.
            ' Cleared first, so that for type 1 or an unlisted type the numeric default is Nothing
            ' rather than a value left from an earlier failure.
            import_num_default_value = Nothing                          'Set default value
            Select Case Form1.nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1)
                ' Character defaults are trimmed on both sides. Numeric defaults go both into the
                ' field and into import_num_default_value, which Import_Validation puts in its
                ' message.
                Case 1 : import_record_field(irf) = Trim(Form2.ud_default_limit)      'Character nf
                Case 2 : import_num_default_value = Form2.ud_default_limit : import_record_field(irf) = import_num_default_value
                Case 3 : import_num_default_value = Form2.ud_default_limit : import_record_field(irf) = import_num_default_value
                Case 4 : import_num_default_value = Form2.ud_default_limit : import_record_field(irf) = import_num_default_value
                Case 5, 7 : import_num_default_value = Form2.ud_default_limit : import_record_field(irf) = import_num_default_value
                Case 9 : import_num_default_value = Form2.ud_default_limit : import_record_field(irf) = import_num_default_value
            End Select
            Exit Sub
        Catch ex As Exception
            MsgBox("Import_Validation_Failed rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    Public Sub Import_EBCDIC_Conversion()
        Try
            Dim len_import_record_field, I As Integer
            len_import_record_field = Len(import_record_data)
            ' Keeps the untranslated record in ebcdic_record before the record is rewritten in
            ' place.
            ebcdic_record = import_record_data
            For I = 1 To len_import_record_field
                ' Each character's code is used as an index into ebcdic_char, and that entry
                ' becomes the new character. The length is unchanged, and an empty record loops
                ' zero times.
                Mid(import_record_data, I, 1) = Chr(ebcdic_char(Val(Asc(Mid(import_record_data, I, 1)))))
            Next
            Exit Sub
        Catch ex As Exception
            MsgBox("Import_EBCDIC_Conversion rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    '  Update data records by card and card item.
    Public Sub Update_Card_Item_Data(ByVal passed_card_nr, ByVal passed_item_nr, ByVal passed_arg)
        Try
            ' Does nothing when no buffer is loaded for the card. DBuf is indexed by the card
            ' number as given, while the nf_ tables use card and item minus one.
            If Form1.rtn.DBuf(passed_card_nr) = Nothing Then Exit Sub
            Dim temp_object As Object = passed_arg                                                                 ' Arg is passed as object type
            Select Case Form1.nf_type(passed_card_nr - 1, passed_item_nr - 1)                                      ' Case on the nf_type
                Case 1                                                                                             ' User modification of "Alpha" data.
                    ' Trailing spaces are removed before Pad_With_Nulls brings the value to the
                    ' item size.
                    passed_arg = RTrim(passed_arg)
                    passed_arg = Form1.rtn.Pad_With_Nulls((passed_arg), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1))
                    ' The Mid statement replaces at most nf_size characters, starting at the
                    ' one-based nf_pos, and never lengthens DBuf. A shorter replacement leaves the
                    ' rest of the field as it was.
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = passed_arg
                Case 2                                                                                             ' User modification of "Short" data.
                    ' CShort, CSng, CDbl, CByte and CInt throw on a value that does not fit, which
                    ' sends control to the handler and quits the import. The encoded strings pass
                    ' through shared temp_ variables.
                    temp_integer_string = Form1.rtn.Convert_Integer_to_String(CShort(passed_arg))
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_integer_string
                Case 3                                                                                               ' User modification of "Single" data.
                    temp_single_string = Form1.rtn.Convert_Single_to_String(CSng(passed_arg))                        ' Convert the single floating point value to a string value.
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_single_string
                Case 4                                                                                            ' User modification of "Float or Double" data.
                    temp_double_string = Form1.rtn.Convert_Double_to_String(CDbl(passed_arg))                    ' Convert the double floating point value to a string value.
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_double_string
                Case 5, 7                                                                                       ' User modification of "UChar or Char" data.
                    ' Types 5 and 7 store one character. For example, 65 becomes Chr(65), and a
                    ' value outside 0 to 255 fails in CByte.
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = Chr(CByte(passed_arg))
                Case 9                                              ' user update of 4 byte True Integer format
                    temp_true_integer_string = Form1.rtn.Convert_True_Integer_to_String(CInt(passed_arg))
                    Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_true_integer_string
            End Select
            Exit Sub
        Catch ex As Exception
            MsgBox("Update_Card_Item_Data rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    Private Sub Button_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Browse.Click
        Dim dlg As New OpenFileDialog()
        Try
            ' With no path typed, the dialog starts in the remembered InitialDirectory. Otherwise
            ' it starts from Filename.
            If txt_import_pathfile.Text = Nothing Then
                dlg.InitialDirectory = InitialDirectory
            Else
                dlg.InitialDirectory = Filename
            End If
            If dlg.ShowDialog() = DialogResult.OK Then
                txt_import_pathfile.Text = dlg.FileName
                ' The remembered folder is taken from Filename, not from the dialog's result.
                InitialDirectory = IO.Path.GetDirectoryName(Filename)
            End If
            ' The preview is refreshed whether or not a file was picked.
            Populate_lb_Sample_Data()
            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Browse rtn failed. Exception : " & ex.Message)
            Quit_Import()
            Exit Sub
        End Try

    End Sub

    Private Sub txt_import_pathfile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_import_pathfile.Leave
        Try
            ' A typed path is previewed when focus leaves the box.
            Populate_lb_Sample_Data()
            Exit Sub
        Catch ex As Exception
            MsgBox("txt_import_pathfile_Leave rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    Public Sub Populate_lb_Sample_Data()
        Try
            Dim y, i_100 As Integer
            Dim wrk_char, next_char As String
            ' The first BeginUpdate and EndUpdate pair only clears the list. The second pair stays
            ' open until reading ends or the file is found missing, so each normal exit calls
            ' EndUpdate.
            lb_sample_data.BeginUpdate()
            lb_sample_data.Items.Clear()
            lb_sample_data.EndUpdate()
            lb_sample_data.BeginUpdate()
            ' Writes the typed path into characters 51 to 200 of univers_control_data_buffer. LSet
            ' pads it with spaces or cuts it to exactly 150 characters, so the rest of the buffer
            ' does not shift.
            Mid(univers_control_data_buffer, 51, 150) = LSet(txt_import_pathfile.Text, 150)
            If IO.File.Exists((Filename)) Then
            Else
                lb_sample_data.Items.Add(" File not Found")
                lb_sample_data.EndUpdate()
                Exit Sub
            End If
            ' File number 2 is opened in binary mode, and import_file_opened stays True until the
            ' FileClose below.
            FileOpen(2, Filename, OpenMode.Binary)
            import_file_opened = True
            import_bytes_read = 0
            ' At most ten records are previewed, and reading stops early at end of file.
            For y = 0 To 9
                If EOF(2) Then Exit For
                import_record_eor = Nothing
                If cb_cr_lf_present.Checked = True Then
                    Do While import_record_eor = Nothing
                        If EOF(2) Then Exit Do
                        ' Giving wrk_char one character makes FileGet read one byte.
                        wrk_char = " "
                        FileGet(2, wrk_char)
                        import_bytes_read = import_bytes_read + 1       ' Allow for cr or lf with a character to check of lf = "x0a"
                        ' A CR ends the record only when an LF follows, and that pair is not kept.
                        ' A lone CR stays in the record, and Seek moves back so the byte after it
                        ' is read again as the next character.
                        If wrk_char = vbCr Then
                            next_char = " "
                            FileGet(2, next_char)
                            import_bytes_read = import_bytes_read + 1   ' Allow for cr or lf with a character to check of lf = "x0a"
                            If next_char = vbLf Then
                                import_record_eor = True
                                Exit Do
                            Else
                                Seek(2, import_bytes_read)
                            End If
                        End If
                        import_record_data = import_record_data & wrk_char
                    Loop
                    ' Translation runs after the record is split, so the CR LF search works on the
                    ' raw bytes.
                    If cb_ebcdic_conversion.Checked = True Then
                        Import_EBCDIC_Conversion()
                    End If
                    ' Empty lines are left out of the preview in this mode. A record cut short by
                    ' end of file is still shown.
                    If import_record_data = Nothing Then
                    Else
                        lb_sample_data.Items.Add(import_record_data)
                    End If
                    import_record_data = Nothing
                Else
                    ' Fixed-length mode reads num_source_rcd_lgth bytes per record, one byte at a
                    ' time, and adds the record even when it is empty.
                    For i_100 = 1 To num_source_rcd_lgth.Value
                        wrk_char = " "
                        FileGet(2, wrk_char)
                        import_record_data = import_record_data & wrk_char
                    Next
                    If cb_ebcdic_conversion.Checked = True Then
                        Import_EBCDIC_Conversion()
                    End If
                    lb_sample_data.Items.Add(import_record_data)
                    import_record_data = Nothing
                End If
            Next
            FileClose(2)
            import_file_opened = False
            lb_sample_data.EndUpdate()
            Exit Sub
        Catch ex As Exception
            MsgBox("Populate_lb_Sample_Data rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            Dim ans As MsgBoxResult
            ' A visible progress bar means an import is running, so the user must confirm, and
            ' user_abort is set before Process_Quit_Button. With no import running, the quit goes
            ' ahead without a prompt.
            If ProgressBar1.Visible = True Then
                ans = MsgBox("Do you really want to quit?", vbYesNo, "Import in Progress")
                If ans = vbYes Then
                    user_abort = True
                Else
                    Exit Sub
                End If
            End If
            Process_Quit_Button()
            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
            Quit_Import()
            Exit Sub
        End Try
    End Sub

End Class
