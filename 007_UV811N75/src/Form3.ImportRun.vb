
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The path is trimmed so that spaces typed around it do not make File.Exists, FileLen or
    ''' FileOpen miss the file.
    ''' </summary>
    Public ReadOnly Property Filename() As String
        Get
            Return Trim(txt_import_pathfile.Text)
        End Get
    End Property

    ''' <summary>
    ''' Setting the path to Nothing makes the next read fall back to the current directory again.
    ''' </summary>
    Public Property InitialDirectory() As String
        Get
            ' The current directory is used only when no path has been set, and it is kept for
            ' later reads.
            If (Me.defaultPath Is Nothing) Then
                Me.defaultPath = My.Computer.FileSystem.CurrentDirectory
            End If
            Return Me.defaultPath
        End Get
        Set(ByVal Value As String)
            Me.defaultPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Stops a running import after an error: the import and print files are closed and the
    ''' progress bar hidden, so Quit leaves the form.
    ''' </summary>
    Public Sub Quit_Import()
        ' Setting user_abort makes the read loop in Button_Start_Click stop at its next test.
        user_abort = True
        ' File number 2 is shared by the import run and the sample preview, so the flag is checked
        ' before closing to avoid closing a number that is not open.
        If import_file_opened Then
            FileClose(2)
            import_file_opened = False
        End If
        ' Button_Quit_Click treats a visible progress bar as a running import, so hiding it stops
        ' a later Quit from asking for confirmation.
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the definition's options (U811Nnnn.CTL) and layout (U811Nnnn) for table Form1.ul.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' my_path loses its trailing backslash. exe_path and data_path keep theirs, because
            ' file names are appended to them directly.
            my_path = Form1.exe_path.TrimEnd("\"c)
            data_path = Form1.data_path
            exe_path = Form1.exe_path
            lsn = Form1.lsn
            ' The three-digit table number comes from Format. Example: ul = 7 gives the prefix
            ' followed by "007.CTL".
            univers_control_data_file_id = Form1.rtn.m811dat & Format(Form1.ul, "000") & ".CTL"
            univers_control_data_pathfile = data_path & univers_control_data_file_id
            ' The buffer starts as 200 spaces, so with no control file column 2 is a space and
            ' Split_Import_Record falls back to a comma delimiter.
            univers_control_data_buffer = Space(200)
            If File.Exists(univers_control_data_pathfile) Then
                FileOpen(3, univers_control_data_pathfile, OpenMode.Binary)
                ' In Binary mode FileGet fills as many characters as the string already holds, so
                ' up to 200 bytes are read.
                FileGet(3, univers_control_data_buffer, , False)
                FileClose(3)
            End If
            Form2.univers_data_file_id = Form1.rtn.m811dat & Format(Form1.ul, "000")
            Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
            ' decode_limits stays True while this form is open and is reset in Form3_FormClosed.
            Form2.decode_limits = True
            Form2.Load_Table()
            Populate_lb_Import_Data()
            Populate_Control_Buffer_Area()
        Catch ex As Exception
            ' After an error the form stays open with whatever had loaded before the failure.
            MsgBox("Form3_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Form3_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Form2.decode_limits = False
    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        ' Columns 51 to 200 of the buffer hold the path, padded with spaces or cut to 150
        ' characters. Columns 7 and 8 hold the record length as a two-character Short, and CShort
        ' throws above 32767.
        Mid(univers_control_data_buffer, 51, 150) = LSet(txt_import_pathfile.Text, 150)
        Mid(univers_control_data_buffer, 7, 2) = Form1.rtn.Convert_Integer_to_String(CShort(num_source_rcd_lgth.Value))
        Unload_Control_Buffer()
    End Sub

    ''' <summary>
    ''' Reads the outside file record by record (Cr/Lf ended, or fixed length with no delimiters),
    ''' splits it into fields by the delimiter and text qualifier (a field's starting position is
    ''' its column; with no delimiters its byte position and size), validates each field against
    ''' its limits and writes the values into the card records: update finds the parcel by its PPN
    ''' field (SYSTEM.INI PPN_2 of card 1), create inserts new records. A record with an error is
    ''' listed in the exception report and not written.
    ''' </summary>
    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Dim records_read, errors As Integer
        Dim c As Integer
        Try
            ' The check runs before anything is opened or saved, so a wrong path changes nothing.
            If Not File.Exists(Filename) Then
                MsgBox("Import file " & txt_import_pathfile.Text & " not found")
                Exit Sub
            End If
            ' The settings are saved first, so the control file matches what is actually imported.
            Button_Save_Click(sender, e)
            user_abort = False
            ReDim b_ppn_addr(9)
            ReDim valid_ppn_fields(9)
            For c = 1 To 9
                ' Val of an empty entry is 0, so a card with no PPN_2 keeps 0 and gets no address.
                ' Example: CARD_1 PPN_2 = 3 gives b_ppn_addr(1) = nf_pos(0, 2), because the nf_
                ' tables are zero-based.
                valid_ppn_fields(c) = Val(Form1.rtn.GetIniFileParm(exe_path & Form1.rtn.system_ini, "CARD_" & c, "PPN_2") & "")
                If valid_ppn_fields(c) > 0 Then b_ppn_addr(c) = Form1.nf_pos(c - 1, valid_ppn_fields(c) - 1)
            Next
            Dim ppn_ud As Integer = 0
            ' The list is cleared so that card types from an earlier run do not remain.
            Array.Clear(Form1.rtn.card_type, 0, Form1.rtn.card_type.Length)
            Form1.rtn.card_type(0) = 1
            Dim used As Integer = 0
            ' Slot 0 is always card 1. Each distinct card type above 1 takes the next slot in
            ' order of first appearance. Example: layout cards 1,3,3,2 give card_type 1,3,2,0….
            ' ppn_ud keeps the last layout position that is card 1's PPN item.
            For Form2.ud = 1 To Form2.ud_max_compiled
                Form2.Update_ud_Items_From_Table()
                If Form2.ud_card_type = 1 And Form2.ud_item_nr = valid_ppn_fields(1) Then ppn_ud = Form2.ud
                If Form2.ud_card_type > 1 And Array.IndexOf(Form1.rtn.card_type, CByte(Form2.ud_card_type)) < 0 Then
                    used = used + 1
                    Form1.rtn.card_type(used) = Form2.ud_card_type
                End If
            Next
            ' Creating does not need the PPN field. With ppn_ud = 0, no field is skipped in
            ' Write_Import_Record.
            If rb_updating.Checked And ppn_ud = 0 Then
                MsgBox("The layout has no PPN field (card 1 item " & valid_ppn_fields(1) & "): records can't be found for updating")
                Exit Sub
            End If

            ' The report name is data_path, the temp print prefix, "811." and the three-digit lsn.
            print_pathfile = data_path & Form1.rtn.temp_print_file & "811." & Format(lsn, "000")
            sw = New StreamWriter(print_pathfile)
            print_file_open = True
            sw.WriteLine("Import Exception Report  " & DateString & " " & TimeString & "  " & txt_import_pathfile.Text)

            ' The first read opens the tables the layout names (card_type) and leaves them open.
            temp_selfil_line = StrDup(305, Chr(0))
            Dim not_found As Boolean
            Form1.rtn.Btrieve_Normal_Read(btrnet.Cnst.OC.GETFIRST, Abort, EOFile, 1, StrDup(3, Chr(0)), b_max_base_rcds, not_found, 1, b_series_card_present)
            import_file_size = FileLen(Filename)
            ' The progress bar counts bytes. Its maximum is at least 1, so an empty file still
            ' gives a valid range.
            ProgressBar1.Maximum = Math.Max(CInt(import_file_size), 1)
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            FileOpen(2, Filename, OpenMode.Binary)
            import_file_opened = True
            import_bytes_read = 0
            ' user_abort can be set during the loop by Button_Quit_Click, which DoEvents lets run,
            ' or by Quit_Import from a Catch.
            Do Until EOF(2) Or user_abort
                import_record_data = Read_Import_Record()
                ' An empty line comes back as "", which VB treats as equal to Nothing, so it is
                ' skipped and not counted.
                If import_record_data = Nothing Then Continue Do
                records_read = records_read + 1
                ' Translation runs before splitting, so delimiters and qualifiers are matched
                ' against translated characters.
                If cb_ebcdic_conversion.Checked Then Import_EBCDIC_Conversion()
                Split_Import_Record()
                import_record_validation_failed = False
                import_record_validation_failed_msg = Nothing
                Dim record_ok As Boolean = True
                ReDim import_record_field(Form2.ud_max_compiled)
                ' irf is the form-level index that Import_Validation and Import_Validation_Failed
                ' read, so it must point at the field being checked.
                For irf = 1 To Form2.ud_max_compiled
                    Form2.ud = irf
                    ' Form2.ud is set first so that the ud_ items loaded describe field irf, which
                    ' Field_Value and Import_Validation rely on.
                    Form2.Update_ud_Items_From_Table()
                    import_record_field(irf) = Field_Value(irf)
                    Import_Validation()
                    ' The failed flag stays True for the rest of the record, so only a fresh
                    ' message marks a new failure. Each failing field adds one error. Example: two
                    ' bad fields in one record give errors + 2.
                    If import_record_validation_failed And import_record_validation_failed_msg <> Nothing Then
                        record_ok = False
                        errors = errors + 1
                        sw.WriteLine("Record " & records_read & " field " & irf & ": " & import_record_validation_failed_msg)
                        If rb_display_errors_yes.Checked Then MsgBox(import_record_validation_failed_msg, MsgBoxStyle.Exclamation, "Record " & records_read)
                        import_record_validation_failed_msg = Nothing
                    End If
                Next
                ' A record with any failed field is not written, even though defaults were put in
                ' its failed fields.
                If record_ok Then
                    If Not Write_Import_Record(ppn_ud) Then
                        errors = errors + 1
                        sw.WriteLine("Record " & records_read & ": " & disp_error_msg_txt)
                    End If
                End If
                Label5.Text = records_read
                Label7.Text = errors
                ' The Min keeps the value within range in case more bytes were counted than
                ' FileLen reported.
                ProgressBar1.Value = Math.Min(import_bytes_read, ProgressBar1.Maximum)
                Application.DoEvents()
            Loop
            FileClose(2)
            import_file_opened = False
            Form1.rtn.Btrieve_Close(Abort, EOFile)
            ProgressBar1.Visible = False
            ' The report file is deleted only when no record had an error.
            If errors = 0 Then
                sw.Close()
                print_file_open = False
                File.Delete(print_pathfile)
            End If
            Label8.Text = "Import finished"
            MsgBox("Import finished: " & records_read & " records read, " & errors & " errors", MsgBoxStyle.Information, "Data Import")
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
            ' Quit_Import closes the import file if it is open and hides the progress bar.
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' One record: up to Cr/Lf, or num_source_rcd_lgth bytes when there is no Cr/Lf.
    ''' </summary>
    Private Function Read_Import_Record() As String
        Dim data As String = ""
        Dim wrk_char As String
        ' A CR anywhere in the line is dropped and an LF ends the record. Example: bytes
        ' "AB",CR,LF,"C" give "AB" and then "C", which ends at EOF.
        If cb_cr_lf_present.Checked Then
            Do Until EOF(2)
                ' The variable is reset to one space so that FileGet reads exactly one byte.
                wrk_char = " "
                FileGet(2, wrk_char)
                import_bytes_read = import_bytes_read + 1
                If wrk_char = vbLf Then Exit Do
                If wrk_char <> vbCr Then data = data & wrk_char
            Loop
        Else
            ' The last fixed-length record may be shorter when the file ends early.
            For i As Integer = 1 To num_source_rcd_lgth.Value
                If EOF(2) Then Exit For
                wrk_char = " "
                FileGet(2, wrk_char)
                import_bytes_read = import_bytes_read + 1
                data = data & wrk_char
            Next
        End If
        Return data
    End Function

    ''' <summary>
    ''' Split_Import_Record fills this list and Field_Value reads it. It is zero-based, so column n
    ''' is fields(n - 1).
    ''' </summary>
    Private fields As New List(Of String)

    ''' <summary>
    ''' Splits import_record_data at the delimiter, leaving delimiters inside the text qualifier.
    ''' </summary>
    Private Sub Split_Import_Record()
        fields.Clear()
        ' Column 2 of the control buffer selects the delimiter. Chr(6) means no delimiters: the
        ' list is left empty and Field_Value reads by byte position instead. Any other code,
        ' including a space, gives a comma.
        Select Case Mid(univers_control_data_buffer, 2, 1)
            Case Chr(1) : temp_import_delimiter = vbTab
            Case Chr(2) : temp_import_delimiter = ";"
            Case Chr(4) : temp_import_delimiter = " "
            ' The number entered is itself the character code of the delimiter.
            Case Chr(5) : temp_import_delimiter = Chr(num_other.Value)
            Case Chr(6) : Exit Sub
            Case Else : temp_import_delimiter = ","
        End Select
        Select Case lb_text_qualifier.SelectedIndex
            Case 1 : temp_import_text_qualifier = "'"
            Case 2 : temp_import_text_qualifier = """"
            Case Else : temp_import_text_qualifier = Nothing
        End Select
        Dim quoted As Boolean = False
        temp_import_record_field = ""
        For ird_ptr = 1 To Len(import_record_data)
            Dim ch As String = Mid(import_record_data, ird_ptr, 1)
            ' Qualifier characters are dropped and switch quoting on and off. Example with a comma
            ' delimiter: "x,y",z gives x,y and z. A doubled qualifier inside quotes switches twice
            ' and leaves nothing.
            If temp_import_text_qualifier <> Nothing AndAlso ch = temp_import_text_qualifier Then
                quoted = Not quoted
            ElseIf ch = temp_import_delimiter And Not quoted Then
                fields.Add(temp_import_record_field)
                temp_import_record_field = ""
            Else
                temp_import_record_field = temp_import_record_field & ch
            End If
        Next
        ' The last field is added after the loop, so n delimiters give n + 1 fields and an empty
        ' record gives one empty field.
        fields.Add(temp_import_record_field)
    End Sub

    ''' <summary>
    ''' The value of layout field f: its column (delimited) or its bytes (no delimiters), a number
    ''' for numeric items (packed when the format is over 127; the format's low bits give the
    ''' decimals when the text has no point).
    ''' </summary>
    Private Function Field_Value(ByVal f As Integer) As Object
        Dim text As String
        If Mid(univers_control_data_buffer, 2, 1) = Chr(6) Then
            ' A start beyond the record's end gives an empty or shorter text.
            text = Mid(import_record_data, Form2.ud_data_starting_pos, Form2.ud_data_field_size)
        ElseIf Form2.ud_data_starting_pos >= 1 And Form2.ud_data_starting_pos <= fields.Count Then
            text = fields(Form2.ud_data_starting_pos - 1)
        Else
            ' A column missing from the record gives "", which becomes 0 for a numeric item.
            text = ""
        End If
        If Form1.nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1) = btrnet.Cnst.FT.ALPHA Then Return Trim(text)
        ' Example: format 130 is packed with 2 decimals; format 2 is plain text with 2 decimals.
        Dim decimals As Integer = Form2.ud_data_format Mod 128
        Dim value As Double
        If Form2.ud_data_format > 127 Then
            Dim digits As String = ""
            For i As Integer = 1 To Len(text)
                ' Each character becomes two hex digits. All digits but the last form the number,
                ' and a last digit "D" makes it negative. Example: bytes 12 34 5D hex with format
                ' 130 give "12345D", then -12345, then -123.45.
                digits = digits & Hex(Asc(Mid(text, i, 1))).PadLeft(2, "0"c)
            Next
            value = Val(Strings.Left(digits, Math.Max(Len(digits) - 1, 0)))
            If Strings.Right(digits, 1) = "D" Then value = -value
            value = value / 10 ^ decimals
        Else
            value = Val(Trim(text))
            ' Example: "12345" with format 2 gives 123.45, while "123.45" is kept as it is. Val of
            ' an empty text gives 0.
            If InStr(text, ".") = 0 Then value = value / 10 ^ decimals
        End If
        Return value
    End Function

    ''' <summary>
    ''' Writes the validated fields: update reads the parcel by its PPN and rewrites its cards;
    ''' create inserts a base record and the other cards the layout names.
    ''' </summary>
    Private Function Write_Import_Record(ByVal ppn_ud As Integer) As Boolean
        Dim i As Integer
        Dim not_found As Boolean
        If rb_updating.Checked Then
            Dim ppn As String = Form1.rtn.Convert_True_Integer_to_String(CInt(import_record_field(ppn_ud)))
            ' The key is the first three characters of the PPN's integer string in reverse order.
            u011_low_value = Mid(ppn, 3, 1) & Mid(ppn, 2, 1) & Mid(ppn, 1, 1)
            Form1.rtn.Btrieve_Normal_Read(btrnet.Cnst.OC.GETEQUAL, Abort, EOFile, 1, u011_low_value, b_max_base_rcds, not_found, 1, b_series_card_present)
            ' Button_Start_Click writes disp_error_msg_txt to the report when False is returned.
            If not_found Or Form1.rtn.BStat <> 0 Then
                disp_error_msg_txt = "Record not found, PPN=" & import_record_field(ppn_ud)
                Return False
            End If
        Else
            ' All nine buffers are cleared first, so Update_Card_Item_Data skips cards the layout
            ' does not use. Card 1 and each listed card then get a null-filled buffer of their
            ' table length.
            For i = 1 To 9
                Form1.rtn.DBuf(i) = Nothing
            Next
            Form1.rtn.DBuf(1) = StrDup(Form1.rtn.b_univers_table_len(1), Chr(0))
            For i = 1 To 8
                If Form1.rtn.card_type(i) > 0 Then Form1.rtn.DBuf(Form1.rtn.card_type(i)) = StrDup(Form1.rtn.b_univers_table_len(Form1.rtn.card_type(i)), Chr(0))
            Next
        End If
        For irf = 1 To Form2.ud_max_compiled
            Form2.ud = irf
            Form2.Update_ud_Items_From_Table()
            ' When creating, the PPN field is not written. When updating, every field is
            ' rewritten, including the PPN.
            If Not (rb_creating.Checked And irf = ppn_ud) Then Update_Card_Item_Data(Form2.ud_card_type, Form2.ud_item_nr, import_record_field(irf))
        Next
        If rb_updating.Checked Then
            Form1.rtn.Btrieve_Update(Abort, EOFile, 1, u011_low_value, temp_selfil_line, 1, b_series_card_present)
        Else
            ' The base card is inserted first. The other cards follow only while BStat stays 0, so
            ' the first failure stops the chain.
            Form1.rtn.Btrieve_Insert(Abort, EOFile, 1, u011_low_value, temp_selfil_line, 1, b_series_card_present, 1, b_ppn_addr(1), b_ppn_addr(2), b_ppn_addr(3), b_ppn_addr(4), b_ppn_addr(5), b_ppn_addr(6), b_ppn_addr(7), b_ppn_addr(8), b_ppn_addr(9))
            For i = 1 To 8
                If Form1.rtn.BStat = 0 And Form1.rtn.card_type(i) > 0 Then
                    Form1.rtn.Btrieve_Insert(Abort, EOFile, 1, u011_low_value, temp_selfil_line, 1, b_series_card_present, CInt(Form1.rtn.card_type(i)), b_ppn_addr(1), b_ppn_addr(2), b_ppn_addr(3), b_ppn_addr(4), b_ppn_addr(5), b_ppn_addr(6), b_ppn_addr(7), b_ppn_addr(8), b_ppn_addr(9))
                End If
            Next
        End If
        ' Only the status of the last Btrieve call made is tested and reported.
        If Form1.rtn.BStat <> 0 Then
            disp_error_msg_txt = "Btrieve status " & Form1.rtn.BStat
            Return False
        End If
        Return True
    End Function

End Class
