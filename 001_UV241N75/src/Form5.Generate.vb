Imports System.IO

Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button_Start As System.Windows.Forms.Button

    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public current_command_seq_nr As Integer
    Public Abort As Integer
    Public ErStat As Integer              'btr file error return status
    Public ErMsg As String              'btr file error message if ErStat is nz
    Public EOFile As Integer               'flag returned for end-of-file
    Public Eoc As Integer           'end of segment command?

    '***** Data used by SAVER
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer                    'n'o of records already selected  (diagnostic )
    Dim processed_quit As Boolean                        'v oc, we had hit the end of the records without finding a desired one.

    '*****
    Dim first_time_gen_write As Boolean
    Dim first_time_nbhd_write As Boolean

    Dim univers_generate_pathfile As String
    Dim generate_string As String                        'Holds a Generate Record
    Dim gen_card As Integer
    Dim gen_item As Integer
    Dim gen_rcd_count As Integer
    Dim gen_rcd_lgth As Short
    Dim gen_first_rcd As String

    Dim univers_nbhd_pathfile As String
    Dim univers_nbhd_file_id As String
    Dim nbhd_string As String
    Dim nbhd_card As Integer
    Dim nbhd_item As Integer
    Dim nbhd_len As Integer
    Dim nbhd_rcd_count As Integer
    Dim nbhd_rcd_lgth As Short
    Dim nbhd_first_rcd As String

    Dim nbhd_ix As Integer

    Dim nbhd_grp_ix As Integer

    Public Sub Process_Start_Button()                                      'Prgm gets recs and writes data sets'

        Try

            Dim a As Integer            'temp var used as determined
            Dim total_counter As Integer
            Dim temp_str As String

            If processed_quit = True Then                                  'Have we run this already?
                Select Case MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes                                  'User wants to run again
                        Form1.rtn.Btrieve_Close(Abort, EOFile)             'close files, if they are open
                        current_command_seq_nr = 1                        'reset these two variables to 1
                        processed_quit = False
                    Case Else
                        Exit Sub
                End Select
            End If

            If File.Exists(univers_generate_pathfile) Then
                Select Case MsgBox("There is existing sales set data...Overwrite it? (Y/N) ", MsgBoxStyle.YesNo, "Sales Set Data?")
                    Case MsgBoxResult.No
                        MsgBox("Generate Aborted")
                        Exit Sub
                End Select
            End If

            ProgressBar1.Visible = True                                    'Show Progess Bar

            Button_Start.Enabled = False
            ' Clearing these flags makes the first write of this run delete the old file and write
            ' a fresh header.
            first_time_gen_write = False
            first_time_nbhd_write = False

            gen_rcd_count = 1
            '///////////////////////////////////////////////////////////////////////
            '********** Perform the Commands by calling selfil                     ********************
            total_counter = 0

            While True
                Mid(temp_selfil_line, 123, 1) = vbNullChar
                Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, _
                Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, _
                Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, _
                Form1.nf_size, Form1.nf_pos, Form1.nf_type)
                '///////////////////////////////////////////////////////

                '********** Report the results *********
                If Abort <> 0 Then
                    Exit While
                End If

                ' On abort or end of file nothing is written for this call.
                If EOFile <> 0 Then
                    Exit While
                End If

                'NOTE:  We will only get here if all is well...

                'Sets up in case the progress loop exceeds max # in one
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

                a = 1
                generate_string = ""
                nbhd_string = ""

                While True
                    ' Entries are read until one starts with character 0 or the 47th is done. An
                    ' entry starting with 254 is skipped but still counted. Card and item are
                    ' 1-based character codes, so the nf_ arrays are indexed with -1.
                    If Asc(Mid$(Form2.ud_data_pre_format(a), 1, 1)) <> 0 Then
                        If Asc(Mid$(Form2.ud_data_pre_format(a), 1, 1)) <> 254 Then
                            gen_card = Asc(Mid$(Form2.ud_data_pre_format(a), 1, 1))
                            gen_item = Asc(Mid$(Form2.ud_data_pre_format(a), 2, 1))
                            If Form1.nf_type(gen_card - 1, gen_item - 1) = 5 Then   'Check if level_seg type

                                Dim estate As String
                                Dim lvl_seg As String

                                estate = Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))
                                'Now get the segment name
                                If Len(estate) = 0 Then
                                    generate_string = generate_string & StrDup(3, vbNullChar) & Space(12)
                                Else
                                    ' Only the first character of estate, through Asc, picks the
                                    ' name from the level's list.
                                    lvl_seg = Form1.nl_name(Form1.nf_level_seg(gen_card - 1, gen_item - 1) - 1, Asc(estate))
                                    generate_string = generate_string & estate & StrDup(2, vbNullChar) & Mid(lvl_seg, 1, 12)
                                End If

                            Else
                                generate_string = generate_string & Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))
                            End If
                        End If
                        a = a + 1
                        If a > 47 Then Exit While
                    Else
                        Exit While
                    End If
                End While

                'Calculate key index
                gen_card = Asc(Mid$(Form2.univers_data(4), 1, 1))
                ' In univers_data(4), characters 1-4 are card numbers and 7-10 the matching item
                ' numbers. A card of 0 leaves that key field out.
                gen_item = Asc(Mid$(Form2.univers_data(4), 7, 1))
                If gen_card > 0 Then generate_string = generate_string & Form1.rtn.WipeOut(Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1)))

                gen_card = Asc(Mid$(Form2.univers_data(4), 2, 1))
                gen_item = Asc(Mid$(Form2.univers_data(4), 8, 1))
                If gen_card > 0 Then
                    ' Comparing with Nothing is also true for an empty string, so a field past the
                    ' end of the buffer is written as 8 null characters.
                    If Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1)) = Nothing Then
                        generate_string = generate_string & StrDup(8, vbNullChar)
                    Else
                        generate_string = generate_string & Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))
                    End If
                End If

                gen_card = Asc(Mid$(Form2.univers_data(4), 3, 1))
                gen_item = Asc(Mid$(Form2.univers_data(4), 9, 1))
                If gen_card > 0 Then generate_string = generate_string & Mid$(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))

                Write_Generate()

                ' gen_rcd_count starts at 1 and is raised after each write, so it passes 8191 once
                ' 8191 records are written. That last record is in the generate file but not in
                ' the neighbourhood file, and Process_NDX is skipped below.
                If gen_rcd_count > 8191 Then
                    MsgBox("Max of 8191 records in sales set - generate again", MsgBoxStyle.Critical)
                    Exit While
                End If

                'NbHd
                ' Calculate neighbor card and item, and length

                nbhd_card = Asc(Mid$(Form2.univers_data(4), 4, 1))
                nbhd_item = Asc(Mid$(Form2.univers_data(4), 10, 1))
                If nbhd_card > 0 Then
                    nbhd_len = Form1.nf_size(nbhd_card - 1, nbhd_item - 1)
                    nbhd_string = nbhd_string & Mid$(Form1.rtn.DBuf(nbhd_card), Form1.nf_pos(nbhd_card - 1, nbhd_item - 1), Form1.nf_size(nbhd_card - 1, nbhd_item - 1))
                    Write_Nbhd()
                End If

            End While      'end of main reading loop ***********
            '///////////////////////////////////////////////////////////////////////

            ProgressBar1.Visible = False                       'Remove Progess Bar
            Button_Start.Enabled = True                        'Enable start button


            'End everything

            'Fill in record count
            If first_time_gen_write = True Then
                ' The file is reopened in plain binary mode so the count overwrites the start of
                ' the header without truncating the records. The stored count is gen_rcd_count,
                ' one more than the data records because the header is counted; 3 records give 4.
                FileClose(1)
                FileOpen(1, univers_generate_pathfile, OpenMode.Binary)
                temp_str = Form1.rtn.Convert_Integer_to_String(gen_rcd_count)
                FilePut(1, temp_str)
                FileClose(1)
            End If

            If first_time_nbhd_write = True Then
                FileClose(2)
                FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary)
                temp_str = Form1.rtn.Convert_Integer_to_String(nbhd_rcd_count)
                FilePut(2, temp_str)
                FileClose(2)
            End If

            ' When the record limit is hit, the files keep their counts but no index is built.
            If gen_rcd_count > 8191 Then Exit Sub

            'NOTE: Process_NDX MUST occur AFTER the neighbor record is filled with data.
            If first_time_nbhd_write = True Then Process_NDX()

            MsgBox("Finished Generate")


        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Write_Generate()

        Try

            'Write the Header

            If first_time_gen_write = False Then
                first_time_gen_write = True
                If File.Exists(univers_generate_pathfile) Then
                    File.Delete(univers_generate_pathfile)
                End If

                FileOpen(1, univers_generate_pathfile, OpenMode.Binary, OpenAccess.Write)

                ' The first record fixes the length for every record, since later records are
                ' padded to gen_rcd_lgth. The header has the same length, and Mid assignment never
                ' lengthens a string, so a first record shorter than 16 characters would cut the
                ' header fields.
                gen_rcd_lgth = Len(generate_string)

                gen_first_rcd = StrDup(gen_rcd_lgth, vbNullChar)

                Mid(gen_first_rcd, 1, 4) = Form1.rtn.Convert_True_Integer_to_String(gen_rcd_count)
                Mid(gen_first_rcd, 5, 2) = Form1.rtn.Convert_Short_To_2Bytes(gen_rcd_lgth)
                ' DateString gives the system date as 10 characters, filling bytes 7-16.
                Mid(gen_first_rcd, 7, 10) = DateString
                FilePut(1, gen_first_rcd)
            End If

            'Write the rest

            generate_string = Form1.rtn.Pad_With_Nulls(generate_string, gen_rcd_lgth)
            FilePut(1, generate_string)

            gen_rcd_count = gen_rcd_count + 1

        Catch ex As Exception
            MsgBox("Write_Generate rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Write_Nbhd()

        Try

            'Write the Header
            If first_time_nbhd_write = False Then
                first_time_nbhd_write = True
                If File.Exists(univers_nbhd_pathfile) Then
                    File.Delete(univers_nbhd_pathfile)
                End If

                FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary, OpenAccess.Write)

                'NOTE:  We are doing the 8 and attaching the key later in the irec writing stage.

                nbhd_rcd_lgth = Len(nbhd_string) + 8 + 16

                nbhd_first_rcd = StrDup(nbhd_rcd_lgth, vbNullChar)

                Mid(nbhd_first_rcd, 1, 2) = Form1.rtn.Convert_Integer_to_String(nbhd_rcd_count)
                Mid(nbhd_first_rcd, 3, 2) = Form1.rtn.Convert_Short_To_2Bytes(nbhd_rcd_lgth)
                FilePut(2, nbhd_first_rcd)
            End If

            'Write the rest
            Dim xdata As String

            xdata = ""

            Select Case Form1.nf_type(nbhd_card - 1, nbhd_item - 1)
                Case 1                                                    'Alpha Type
                    ' RSet cuts values longer than 8 characters to their first 8, and types not
                    ' listed here leave the key empty.
                    xdata = RSet(nbhd_string, 8)
                Case 2                                                    'Integer Type
                    xdata = RSet(Form1.rtn.Convert_String_to_Integer(nbhd_string).ToString, 8)
                Case 3                                                    'Single Type
                    xdata = RSet(Form1.rtn.Convert_String_to_Single(nbhd_string).ToString, 8)
                Case 4                                                    'Double Type
                    xdata = RSet(Form1.rtn.Convert_String_to_Double(nbhd_string).ToString, 8)
                Case 7                                                    'Hex Type
                    xdata = RSet(Form1.rtn.Convert_String_to_Hex(nbhd_string).ToString, 8)
            End Select

            ' Bytes 1-8 hold the right-aligned key and bytes 9-16 the right-aligned record number.
            ' Process_NDX sorts on these, so ties on the key fall to the record number. It then
            ' drops them by reading from byte 17.
            xdata = xdata & RSet(gen_rcd_count.ToString, 8)
            ' gen_rcd_count was already advanced by Write_Generate. It therefore equals the
            ' matching generate record's position in its file, with the header counted as record
            ' 1, so the first data record gives 2.
            nbhd_string = xdata & nbhd_string & Form1.rtn.Convert_True_Integer_to_String(gen_rcd_count)

            nbhd_string = Form1.rtn.Pad_With_Nulls(nbhd_string, nbhd_rcd_lgth)
            FilePut(2, nbhd_string)


        Catch ex As Exception
            MsgBox("Write_Nbhd rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Process_NDX()

        Try


            'This routine formats the generate and nbhd recs to processable formats.

            Dim temp_nd As String
            Dim temp_dt As String
            Dim ix As Integer
            Dim rc_ct As Integer
            Dim key_Len As Short
            Dim last_key As String
            Dim last_dt As String
            Dim last_cnt As Integer

            Dim ZZ_rec_ct As Integer


            nbhd_card = Asc(Mid$(Form2.univers_data(4), 4, 1))
            nbhd_item = Asc(Mid$(Form2.univers_data(4), 10, 1))
            nbhd_len = Form1.nf_size(nbhd_card - 1, nbhd_item - 1)
            nbhd_string = Space(2)

            FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary)

            'First Get the rcd lngth for the first record.  Then set a loop that will get each record until EOF.
            FileGet(2, nbhd_string)
            FileGet(2, nbhd_string)
            nbhd_rcd_lgth = Form1.rtn.Convert_String_to_Integer(nbhd_string)
            nbhd_string = Space(nbhd_rcd_lgth - 4)
            FileGet(2, nbhd_string)

            '****************   Put all Nbhd keys into ndx array for relocation

            nbhd_ix = 1
            Do While EOF(2) = False
                'N.B the record can contain embedded NULL characters and therefore if
                'you use the read string FileGet method of reading it will stop reading at the NULL
                '(low and behold) and the subsequent file get will pick the failed seek up in the middle
                'of a record rather than the start of the next. Use the binary read instead.....
                nbhd_string = Space(nbhd_rcd_lgth)
                FileGet(2, nbhd_string)
                nbhd_ndx(nbhd_ix) = nbhd_string
                nbhd_ix = nbhd_ix + 1
            Loop
            FileClose(2)
            '***********  Sort the array
            Array.Sort(nbhd_ndx, 1, nbhd_ix - 1)

            temp_nd = Mid(nbhd_ndx(1), 1, 8)
            temp_dt = Mid(nbhd_ndx(1), 17, nbhd_len)

            '****************************       Now form grouped records with totals in the following format:
            'key,  indx, generate count  generate index

            rc_ct = 0
            ix = 1
            nbhd_grp_ix = 1
            ZZ_rec_ct = 0

            ' For keys A, A, B this builds two groups with counts 2 and 1. A group is closed when
            ' the next key differs, and the last one when the array runs out.
            Do


                If Mid(nbhd_ndx(ix), 1, 8) = temp_nd Then
                    rc_ct += 1
                Else
                    nbhd_grp(nbhd_grp_ix) = StrDup(nbhd_rcd_lgth - 16, vbNullChar)
                    Mid(nbhd_grp(nbhd_grp_ix), 1, nbhd_len) = temp_dt
                    ' This offset is only a placeholder. The write loop below replaces it with the
                    ' record number of the group's first detail record.
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(ZZ_rec_ct)
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 5, 4) = Form1.rtn.Convert_True_Integer_to_String(rc_ct)
                    rc_ct = 1
                    temp_nd = Mid(nbhd_ndx(ix), 1, 8)
                    temp_dt = Mid(nbhd_ndx(ix), 17, nbhd_len)

                    nbhd_grp_ix += 1
                End If
                ZZ_rec_ct += 1
                ix += 1

                If nbhd_ndx(ix) = Nothing Then
                    nbhd_grp(nbhd_grp_ix) = StrDup(nbhd_rcd_lgth - 16, vbNullChar)
                    Mid(nbhd_grp(nbhd_grp_ix), 1, nbhd_len) = temp_dt
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(ZZ_rec_ct)
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 5, 4) = Form1.rtn.Convert_True_Integer_to_String(rc_ct)   'cnt begins after def card
                    Exit Do
                End If

            Loop

            '***************************************** Write the Grouped Records
            '***************************************** First Create the New Nbhd File

            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDX"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id
            If File.Exists(univers_nbhd_pathfile) Then File.Delete(univers_nbhd_pathfile)
            FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary, OpenAccess.Write)

            nbhd_first_rcd = StrDup(nbhd_rcd_lgth - 16, vbNullChar)
            ' Bytes 1-2 hold the group count and bytes 3-4 the key field length; with the example
            ' above the count is 2.
            Mid(nbhd_first_rcd, 1, 2) = Form1.rtn.Convert_Integer_to_String(nbhd_grp_ix)
            key_Len = nbhd_len
            Mid(nbhd_first_rcd, 3, 2) = Form1.rtn.Convert_Short_To_2Bytes(key_Len) '4 byte didn't work, because first id record has byte ct but no data, meanwhile, other nead recs have 8 byte count.
            FilePut(2, nbhd_first_rcd)

            Dim recs_in_key As Integer

            ix = 1
            ' The output file is made of equal records of nbhd_rcd_lgth - 16 bytes. Record 1 is
            ' the header, records 2 to nbhd_grp_ix + 1 are the groups, and the details start at
            ' record nbhd_grp_ix + 2. So last_cnt is the record number of a group's first detail.
            ' For example, two groups holding 2 and 1 records get 4 and 6.
            last_cnt = 2 + nbhd_grp_ix

            Do

                '16 bytes are used for each cdex record found in all of the original lists.
                Mid$(nbhd_grp(ix), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(last_cnt)
                last_key = nbhd_grp(ix)
                FilePut(2, last_key)

                recs_in_key = Form1.rtn.Convert_String_to_Integer(Mid$(nbhd_grp(ix), nbhd_len + 5, 4))

                last_cnt += recs_in_key
                ix += 1
                If nbhd_grp(ix) = Nothing Then Exit Do
            Loop


            ix = 1
            Do
                ' Dropping the 16-byte prefix leaves each record nbhd_rcd_lgth - 16 long, the same
                ' as the header and group records. In sorted order each group's details sit
                ' together at the record numbers given above.
                last_dt = Mid(nbhd_ndx(ix), 17)
                FilePut(2, last_dt)
                ix += 1
                If nbhd_ndx(ix) = Nothing Then
                    Exit Do
                End If
            Loop

            FileClose(2)

            'Now, kill the master nbhd record
            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDR"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id
            If File.Exists(univers_nbhd_pathfile) Then File.Delete(univers_nbhd_pathfile)

        Catch ex As Exception
            MsgBox("Process_NDX rtn failed: " & ex.ToString)
        End Try


    End Sub

End Class
