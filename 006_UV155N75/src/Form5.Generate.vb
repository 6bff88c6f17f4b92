' Runs a record selection scan and writes a binary index file of the selected records, and also
' provides helpers that pad and reshape format strings. Process_Start_Button copies the selection
' parameters held in temp_selfil_line into Form2. It then calls Form1.rtn.SelFil repeatedly until
' that call signals abort or end of file, and passes each returned record's first field to
' Write_Generate. Write_Generate creates the file on its first call through handle 1 and appends a
' record on every call. It shares gen_rcd_count and first_time_gen_write with
' Process_Start_Button, which uses them to patch the record count into the header afterwards.
Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Splits the five 33-character search blocks of temp_selfil_line into Form1's arrays; block n
    ''' starts at 136 + 33n, so block 0 spans 136 to 168 and block 4 spans 268 to 300.
    ''' </summary>
    Public Sub Populate_lb_selfil_srch_criteria()
        Dim temp_counter As Object
        Try
            For temp_counter = 0 To 4 Step 1
                ' Within a block, the first four characters are single-byte codes read with Asc
                ' and the remaining 29 are the search text.
                Form1.selfil_srch_card_type(temp_counter) = Asc(Mid(temp_selfil_line, (temp_counter * 33) + 136, 1))
                Form1.selfil_srch_item_nr(temp_counter) = Asc(Mid(temp_selfil_line, (temp_counter * 33) + 137, 1))
                Form1.selfil_srch_condition(temp_counter) = Asc(Mid(temp_selfil_line, (temp_counter * 33) + 138, 1))
                Form1.selfil_srch_relation(temp_counter) = Asc(Mid(temp_selfil_line, (temp_counter * 33) + 139, 1))
                Form1.selfil_srch_string(temp_counter) = Mid(temp_selfil_line, (temp_counter * 33) + 140, 29)
            Next

        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " + ex.ToString)
        End Try
    End Sub
    Public Sub Process_Start_Button()
        Try
            Dim temp_max_rcds As Integer
            Dim alphnum_rcd_nr As String
            Dim hold_string As String
            Dim temp_gen_item As Integer
            ' processed_quit marks an earlier finished run; rerunning closes the open Btrieve scan
            ' and resets the command sequence number first.
            If processed_quit = True Then
                Dim result As MsgBoxResult = MsgBox("You have already run this once.  Do you wish to run again?", 4)
                If result = MsgBoxResult.Yes Then
                    Form1.rtn.Btrieve_Close(Abort, EOFile)
                    current_command_seq_nr = 1
                    processed_quit = False
                Else
                    Exit Sub
                End If
            End If
            If (System.IO.File.Exists(univers_generate_pathfile)) = True Then
                Dim result As MsgBoxResult = MsgBox("There is existing Static Index...Overwrite it? (Y/N) ", 4, "Static Index?")
                If result = MsgBoxResult.No Then
                    MsgBox("Generate Aborted")
                    Exit Sub
                End If
            End If
            ProgressBar1.Visible = True
            Button_Start.Enabled = False

            ' These flags and the counter are shared with Write_Generate; clearing
            ' first_time_gen_write makes its next call recreate the output file.
            first_time_gen_write = False
            first_time_nbhd_write = False
            gen_rcd_count = 0
            temp_max_rcds = 0

            Form2.ud = hold_ud

            Form2.ud_sf_access_key = Form1.u011_key_nr
            Form2.ud_sf_low_value = Form1.u011_low_value
            Form2.ud_sf_high_value = Form1.u011_high_value
            Form2.ud_sf_find_nr = Form1.u011_find_nr
            ' Characters 105 to 109 of the selection line hold the five card types, stored as
            ' their character codes.
            Form2.ud_sf_card_type1 = Asc(Mid(temp_selfil_line, 105, 1))
            Form2.ud_sf_card_type2 = Asc(Mid(temp_selfil_line, 106, 1))
            Form2.ud_sf_card_type3 = Asc(Mid(temp_selfil_line, 107, 1))
            Form2.ud_sf_card_type4 = Asc(Mid(temp_selfil_line, 108, 1))
            Form2.ud_sf_card_type5 = Asc(Mid(temp_selfil_line, 109, 1))
            Form2.ud_sf_set_nr = 1
            Form2.ud_sf_card_nr = Form1.u011_sample_rate

            ' Each search block goes through WipeOut whole, at the same 33-character offsets that
            ' Populate_lb_selfil_srch_criteria decodes.
            Form2.ud_sf_search1 = Form1.rtn.WipeOut(Mid(temp_selfil_line, 136, 33))
            Form2.ud_sf_search2 = Form1.rtn.WipeOut(Mid(temp_selfil_line, 169, 33))
            Form2.ud_sf_search3 = Form1.rtn.WipeOut(Mid(temp_selfil_line, 202, 33))
            Form2.ud_sf_search4 = Form1.rtn.WipeOut(Mid(temp_selfil_line, 235, 33))
            Form2.ud_sf_search5 = Form1.rtn.WipeOut(Mid(temp_selfil_line, 268, 33))

            Do
                ' Character 123 of the selection line is set to Chr(1) before every SelFil call,
                ' not only the first.
                Mid(temp_selfil_line, 123, 1) = Chr(1)
                Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)

                ' Only a nonzero Abort or EOFile ends the scan; every other return is treated as a
                ' selected record in Form1.rtn.DBuf.
                If Abort <> 0 Or EOFile <> 0 Then Exit Do

                ' The bar does not show real progress: it counts from 1 to 1000, and then the next
                ' record restarts it at 1, so it cycles for as long as records arrive.
                If progress_bar_max_set = False Then
                    progress_bar_max_set = True
                    ProgressBar1.Maximum = 1000
                    ProgressBar1.Value = 1
                End If
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                Else
                    progress_bar_max_set = False
                End If

                temp_gen_item = 1

                generate_string = ""
                nbhd_string = ""
                gen_card = 1
                gen_item = 1
                ' Only the first field of card 1 goes into each index record, cut from DBuf(1)
                ' with nf_pos(0, 0) and nf_size(0, 0); a position of 5 and a size of 8 copy
                ' characters 5 to 12.
                generate_string = generate_string + Mid(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))
                Write_Generate()
            Loop

            ProgressBar1.Visible = False
            Button_Start.Enabled = True

            ' With no selected records Write_Generate never ran, so no file is opened and an
            ' existing file is left as it was.
            If first_time_gen_write = True Then
                FileSystem.FileClose(1)
                ' Reopening in Binary mode keeps the written bytes and puts the next FilePut at
                ' the start. The header's three zero bytes are overwritten with a zero and then
                ' characters 2 and 1 of the converted count, and the fourth header byte, the
                ' static set, stays.
                FileSystem.FileOpen(1, univers_generate_pathfile, OpenMode.Binary)
                alphnum_rcd_nr = Form1.rtn.Convert_Integer_to_String(gen_rcd_count)
                hold_string = Chr(0) + Mid(alphnum_rcd_nr, 2, 1) + Mid(alphnum_rcd_nr, 1, 1)
                FileSystem.FilePut(1, hold_string)
                FileSystem.FileClose(1)
            End If

            MsgBox("Finished Generate")
            Form2.ud = hold_ud
            Form2.Update_UD_SF_Items_To_Table()
            Form2.Update_UD_Items_To_Table()
            Form1.Unload_Table()
        Catch ex As Exception
            ' Handle 1 is open only once Write_Generate has run, so it is closed only in that
            ' case; errors from Write_Generate arrive here because it rethrows them.
            If first_time_gen_write = True Then FileSystem.FileClose(1)
            ' Ends the selection scan, so that the next Start reads from the first record again.
            Form1.rtn.Btrieve_Close(Abort, EOFile)
            ProgressBar1.Visible = False
            Button_Start.Enabled = True
            MsgBox("Process_Start_Button rtn failed: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one index record per call through file handle 1. The first call of a run deletes any
    ''' existing file and writes a 4-byte header of three zero bytes and the static set number.
    ''' </summary>
    Sub Write_Generate()
        Try
            If first_time_gen_write = False Then
                first_time_gen_write = True
                If (System.IO.File.Exists(univers_generate_pathfile)) = True Then
                    System.IO.File.Delete(univers_generate_pathfile)
                End If
                FileSystem.FileOpen(1, univers_generate_pathfile, OpenMode.Binary, OpenAccess.Write)
                gen_first_rcd = StrDup(3, Chr(0)) + Chr(Form2.ud_static_set)
                FileSystem.FilePut(1, gen_first_rcd)
            End If

            ' Each record is the field text followed by one byte for the static set, so a field of
            ' size 8 gives a 9-byte record.
            generate_string = generate_string + Chr(Form2.ud_static_set)

            FileSystem.FilePut(1, generate_string)

            gen_rcd_count = gen_rcd_count + 1

        Catch ex As Exception
            MsgBox("Write_Generate rtn failed: " + ex.ToString)
            ' Rethrows so that Process_Start_Button's handler closes the file and ends the scan.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Left-pads temp_field with spaces to temp_size characters; "42" with size 5 gives "   42". A
    ''' field longer than temp_size gives Space a negative count, which raises an exception, so the
    ''' function returns "err".
    ''' </summary>
    Public Function Prep_Size(ByVal temp_field, ByVal temp_size)
        Dim temp_real_size As Integer
        Dim fixed_field As String
        Try
            temp_real_size = Len(temp_field)
            If temp_real_size = temp_size Then Return temp_field
            Dim temp_diff_in_size As Integer = temp_size - temp_real_size
            fixed_field = Space(temp_diff_in_size) & temp_field
            Return fixed_field
        Catch ex As Exception
            MsgBox("Prep_Size rtn failed: " + ex.ToString)
            Return ("err")
        End Try
    End Function

    ''' <summary>
    ''' Rewrites a numeric format string: characters after the decimal point become zeros, and so
    ''' does the character before it, or the last character when there is no point. Every "$" after
    ''' the first becomes "#", so "$$#,##.##" becomes "$##,#0.00" and "$$###" becomes "$###0".
    ''' </summary>
    Public Function Prep_Format(ByVal print_which_format)
        Dim counter, num_dollars As Integer
        Try
            print_which_format = RTrim(print_which_format)
            If InStr(print_which_format, ".") > 0 Then
                ' Walking back from the end zeroes each character until the point is reached; a
                ' point in the first position leaves only the later characters zeroed, so ".##"
                ' becomes ".00".
                For counter = Len(print_which_format) To 1 Step -1
                    If Mid(print_which_format, counter, 1) = "." Then
                        If counter <= 1 Then Exit For
                        Mid(print_which_format, counter - 1, 2) = "0."
                        Exit For
                    End If
                    Mid(print_which_format, counter, 1) = "0"
                Next
            Else
                ' An empty string reaches this line with a start of 0, which Mid rejects, so the
                ' function returns "err".
                Mid(print_which_format, Len(print_which_format), 1) = "0"
            End If
            num_dollars = 0
            For counter = 1 To Len(print_which_format)
                If Mid(print_which_format, counter, 1) = "$" Then
                    num_dollars = num_dollars + 1
                    If num_dollars > 1 Then
                        Mid(print_which_format, counter, 1) = "#"
                    End If
                End If
            Next
            Return print_which_format
        Catch ex As Exception
            MsgBox("Prep_Format rtn failed: " + ex.ToString)
            Return "err"
        End Try
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            MsgBox("Button1_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
