' Loads the report generator's fixed-layout binary and text tables into form-level arrays using
' the numbered-file API. Load_Index_Table first claims a station lock in the index file, then
' reads the index lines and the NC card factors, then runs Process_Factor_Names,
' Process_Factor_Formats and Process_Level_Names in that order. A helper signals a missing file by
' setting data_path to Nothing, which is checked before the next helper runs. File numbers 1 and 2
' are reused by every routine, so the routines must not overlap. Find_Addition_Data searches the
' lines that Load_Addition_Data_Table stored.
Imports System.IO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' The lock is a check-then-write-then-verify sequence on the file's first field; any failure
    ''' sets univers_index_in_use_flag and returns before any table is read.
    ''' </summary>
    Public Sub Load_Index_Table()
        Dim li As Integer = 1
        Try
            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileGet(1, univers_index_index_lock)
            If univers_index_index_lock = 0 Then  'free to lock file
                ' The read above moved past the lock field, so the position is rewound to byte 1
                ' to overwrite it with this station's number.
                Seek(1, 1)                      'put lock in
                univers_index_index_lock = lsn
                FilePut(1, univers_index_index_lock)
                FileClose(1)

                ' Reopening and reading the lock back confirms that this write won: if two
                ' stations both saw zero, the later write survives and the other station sees a
                ' different number here.
                FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                FileGet(1, univers_index_index_lock)
                If univers_index_index_lock <> lsn Then        'not my lock
                    FileClose(1)
                    MsgBox("Cant lock Report Generator file.  In use by " & univers_index_index_lock & ".  Cannot proceed.",
                            MsgBoxStyle.Critical, "File in use")
                    univers_index_in_use_flag = True
                    Exit Sub
                End If
            Else
                FileClose(1)
                MsgBox("Report Generator File in use by station nr " & univers_index_index_lock & ".  Cannot proceed until user has closed file.", MsgBoxStyle.Critical, "File in use")
                univers_index_in_use_flag = True
                Exit Sub
            End If

            ' Only the lock-verified path reaches here, with file 1 positioned just after the lock
            ' field, so the table count is read next.
            FileGet(1, univers_index_max_tables)

            ' Each string buffer is sized with Space first because the read takes as many
            ' characters as the buffer already holds.
            univers_index_first_buffer = Space(79)
            FileGet(1, univers_index_first_buffer, , False)

            ' Slot 0 is blanked because the slots below are chosen by each record's own number,
            ' not by read order.
            univers_index_line(0) = Space(82)
            Do
                ' Reading stops at end of file or after univers_index_max_tables records,
                ' whichever comes first.
                If EOF(1) Or li > univers_index_max_tables Then Exit Do

                FileGet(1, univers_index_lock)
                univers_index_nr = Space(3)
                FileGet(1, univers_index_nr, , False)
                ' The record's three-character number field becomes the array slot, so a record
                ' numbered "012" lands in univers_index_line(12).
                ul = univers_index_nr
                bypass_buffer = Space(78)
                FileGet(1, bypass_buffer, , False)
                univers_index_line(ul) = bypass_buffer

                li += 1
            Loop

            FileClose(1)

            ' The join adds a backslash only when data_path lacks one, so the path never has a
            ' doubled or missing separator.
            If data_path.EndsWith("\") Then
                nc_pathfile = data_path & nc_file_id
            Else
                nc_pathfile = data_path & "\" & nc_file_id
            End If
            If File.Exists(nc_pathfile) = False Then
                MsgBox("NC file " & vbCr & """" & nc_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                ' Clearing data_path is the abort signal that the callers of these routines test.
                data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, nc_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            bypass_buffer = Space(48)
            FileGet(1, bypass_buffer, , False)     'bypass rcd 1 info

            ' Each entry skips 9 characters, reads the maximum for that factor, skips 2 more
            ' characters, then reads a 4-character name.
            For li = 0 To 8         'card factors (0 is software live/test flag)
                bypass_buffer = Space(9)
                FileGet(1, bypass_buffer, , False)
                FileGet(1, nc_max_card_factors(li))

                bypass_buffer = Space(2)
                FileGet(1, bypass_buffer, , False)     'bypass card factor field name

                'load card factor names
                nc_card_name(li) = Space(4)
                FileGet(1, nc_card_name(li), , False)  'card factor name
            Next

            FileClose(1)

            ' Each helper may clear data_path, so the checks stop the chain before a later helper
            ' runs on a null path.
            Process_Factor_Names()
            If data_path Is Nothing Then Exit Sub
            Process_Factor_Formats()
            If data_path Is Nothing Then Exit Sub
            Process_Level_Names()
        Catch ex As Exception
            ' Closing here frees file number 1 for the next routine that opens it.
            FileClose(1)
            MsgBox("Load_Index_Table rtn failed: " & ex.ToString)
            data_path = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The Na file is a run of Short record numbers after a 128-character header, and each nonzero
    ''' number points to a 33-byte NF record. The n-th index, counted from 0, fills slot (n \ 256, n
    ''' Mod 256), so index 299 lands in (1, 43). A zero index leaves its slot untouched but still
    ''' uses it up.
    ''' </summary>
    Public Sub Process_Factor_Names()
        Dim bf As String                            'buffer; space(() name length
        Dim nf_rcd_nr As Integer
        Dim nf_ndx As Short
        Dim t As Integer
        Try
            na_file_id = rtn.m020ndx1 & rtn.z_ver & rtn.z_user
            If data_path.EndsWith("\") Then
                na_pathfile = data_path & na_file_id
            Else
                na_pathfile = data_path & "\" & na_file_id
            End If
            If File.Exists(na_pathfile) = False Then
                MsgBox("Na file " & vbCr & """" & na_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            nf_file_id = "u020nf70" & ".usr"
            If data_path.EndsWith("\") Then
                nf_pathfile = data_path & nf_file_id
            Else
                nf_pathfile = data_path & "\" & nf_file_id
            End If
            If File.Exists(nf_pathfile) = False Then
                MsgBox("NF file " & vbCr & """" & nf_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, na_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileOpen(2, nf_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            t = 0
            nf_rcd_nr = 0

            bf = Space(128)
            FileGet(1, bf, , False)     'bypass rcd 1 (no comma after 1)
            Do While Not EOF(1)             'cycle through index values in Na file
                FileGet(1, nf_ndx)               'nf table rcd nr
                If nf_ndx <> 0 Then
                    'retrieve nf table info
                    bf = Space(2)
                    ' The record position sets the file pointer, and the reads below continue from
                    ' there; for example nf_ndx = 3 starts at byte 67, where a 2-character field
                    ' is skipped.
                    FileGet(2, bf, ((nf_ndx - 1) * 33) + 1, False)     'nf tbl size rcd nr (x " x")
                    FileGet(2, nf_type(nf_rcd_nr, t))
                    FileGet(2, nf_size(nf_rcd_nr, t))
                    FileGet(2, nf_pos(nf_rcd_nr, t))
                    FileGet(2, nf_level_seg(nf_rcd_nr, t))
                    FileGet(2, nf_cat_levels(nf_rcd_nr, t))
                    FileGet(2, nf_format(nf_rcd_nr, t))
                    bf = Space(3)
                    FileGet(2, bf, , False)     'factor section nr (not provided not needed) (x.x.x.x.)

                    bf = Space(20)
                    FileGet(2, bf, , False)     'name of factor in manager language
                    nf_name(nf_rcd_nr, t) = rtn.WipeOut(bf)
                End If

                t += 1
                ' After 256 entries, t wraps to 0 and the first array subscript moves to the next
                ' row.
                If t = 256 Then
                    t = 0
                    nf_rcd_nr += 1
                End If
            Loop

            FileClose(1)
            FileClose(2)
        Catch ex As Exception
            ' Both numbers are closed because the failure can happen after either file is open.
            FileClose(1, 2)
            MsgBox("error in Process_Factor_Names rtn " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' After a Short count and a 30-character band header, up to nr_rcd_max records of 32
    ''' characters are stored in nr_format from slot 1; slot 0 is never written here.
    ''' </summary>
    Public Sub Process_Factor_Formats()
        Dim bf As String                          'buffer
        Dim nr_rcd_max As Short
        Dim li As Integer
        Try
            nr_file_id = rtn.m020tbl3 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nr_pathfile = data_path + nr_file_id
            Else
                nr_pathfile = data_path & "\" & nr_file_id
            End If
            If File.Exists(nr_pathfile) = False Then
                MsgBox("Nr file " & vbCr & """" & nr_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, nr_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            FileGet(1, nr_rcd_max)
            bf = Space(30)
            FileGet(1, bf, , False)    'get band 1 info

            li = 1
            Do While Not EOF(1) And li <= nr_rcd_max
                bf = Space(32)
                FileGet(1, bf, , False)
                bf = rtn.WipeOut(bf)
                nr_format(li) = bf
                li += 1
            Loop

            FileClose(1)
        Catch ex As Exception
            FileClose(1)
            MsgBox("error in Process_Factor_Formats rtn " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The NL file holds Short boundary record numbers. Level n reads the two Shorts at byte
    ''' (n+1)*2+1, so level 0 reads bytes 3 and 5, and level 1 reads bytes 5 and 7. Each level's end
    ''' is therefore the next level's start.
    ''' </summary>
    Public Sub Process_Level_Names()
        Dim bf As String                          'buffer; space(() name length
        Dim lvl_nr As Integer
        Dim nl_strt_rcd_nr As Short
        Dim nl_end_rcd_nr As Short
        Dim t As Integer

        Try
            nl_file_id = rtn.m020dat1 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nl_pathfile = data_path + nl_file_id
            Else
                nl_pathfile = data_path & "\" & nl_file_id
            End If
            If File.Exists(nl_pathfile) = False Then
                MsgBox("NL file " & vbCr & """" & nl_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            nv_file_id = rtn.m020dat2 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nv_pathfile = data_path + nv_file_id
            Else
                nv_pathfile = data_path & "\" & nv_file_id
            End If
            If File.Exists(nv_pathfile) = False Then
                MsgBox("NV file " & vbCr & """" & nv_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, nl_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileOpen(2, nv_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            ' Clearing the 99 by 99 arrays first stops entries left from an earlier load from
            ' showing through where this load stores fewer names.
            For lvl_nr = 0 To 98
                For t = 0 To 98
                    nl_name(lvl_nr, t) = Nothing
                    nl_value(lvl_nr, t) = 0
                Next
            Next

            t = 0
            lvl_nr = 0
            Do While Not EOF(1)
                'load display strng names
                Seek(1, (lvl_nr + 1) * 2 + 1)
                FileGet(1, nl_strt_rcd_nr)
                FileGet(1, nl_end_rcd_nr)
                ' Records run from the start number up to but not including the end number, and
                ' each NV record is 14 bytes at (number - 1) * 14 + 1.
                Do Until nl_strt_rcd_nr = nl_end_rcd_nr
                    If nl_strt_rcd_nr <> 0 Then
                        Seek(2, (nl_strt_rcd_nr - 1) * 14 + 1)
                        FileGet(2, nl_value(lvl_nr, t))

                        bf = Space(12)
                        FileGet(2, bf, , False)
                        nl_name(lvl_nr, t) = rtn.WipeOut(bf)
                    End If
                    t += 1                 'point to position in array to store info in
                    If t > 98 Then
                        MsgBox("can only load 99 level names per segment(" & lvl_nr + 1 & ")")
                        ' Moving to the end record here puts the NV position where the normal path
                        ' would leave it, so the boundary read below sees the same record in both
                        ' cases.
                        Seek(2, (nl_end_rcd_nr - 1) * 14 + 1)
                        Exit Do
                    End If

                    nl_strt_rcd_nr += 1
                Loop

                ' This reads the record at the level's end boundary, and its name field holding
                ' "Undefined" marks the last level.
                bf = Space(14)      'bypass begin; end; displayed info; underscore
                FileGet(2, bf, , False)
                If Mid(bf, 3, 12) = "Undefined   " Then Exit Do

                t = 0
                lvl_nr += 1         'new level
                ' Together with the sentinel and end of file, this cap limits the load to 99
                ' levels.
                If lvl_nr > 98 Then
                    MsgBox("can only load 99 segments")
                    Exit Do
                End If
            Loop

            FileClose(1)
            FileClose(2)
        Catch ex As Exception
            FileClose(1, 2)
            MsgBox("error in Process_Level_Names rtn " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Start_MouseDown(sender As Object, e As MouseEventArgs) Handles Button_Start.MouseDown
        Try
            ' A right-button press sets preview mode before the shared start routine runs.
            If e.Button = MouseButtons.Right Then
                doing_preview = True
                Call Process_Start_Button()
            End If
        Catch ex As Exception
            MsgBox("Button_Start_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Start_Click(sender As Object, e As EventArgs) Handles Button_Start.Click
        Try
            ' The click path clears the flag so that an earlier preview request does not carry
            ' over into a normal run.
            doing_preview = False
            Call Process_Start_Button()
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reading from one position, the routine takes a 48-character header, then data records, then
    ''' calc records. Each group fills its array from slot 1 until end of file or its limit, and its
    ''' count is li - 1.
    ''' </summary>
    Public Sub Load_Data_Table()
        Dim li As Integer = 1
        Dim bf As String
        Try
            FileOpen(1, univers_data_pathfile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            univers_data_first_buffer = Space(48)
            FileGet(1, univers_data_first_buffer, , False)
            univers_data(0) = Space(48)

            Do While Not EOF(1)
                ud = li

                bf = Space(48)
                FileGet(1, bf, , False)
                univers_data(ud) = bf

                li += 1
                ' The limit is tested after the read, so a limit of 5 with enough data stores
                ' slots 1 to 5 and gives a count of 5, and a limit of 0 still stores one record.
                If li > univers_index_max_data_rcds Then Exit Do
            Loop

            univers_data_max_tables = li - 1

            li = 1
            ' The calc records start exactly where the data records stopped in the same file.
            Do While Not EOF(1)
                udc = li

                bf = Space(48)
                FileGet(1, bf, , False)
                univers_calc_data(udc) = bf

                li += 1
                If li > univers_index_max_calc_rcds Then Exit Do
            Loop

            univers_calc_data_max_tables = li - 1

            FileClose(1)
        Catch ex As Exception
            MsgBox("Load_Data_Table rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Load_Addition_Data_Table()
        Try
            univers_addition_file_id = rtn.addition_file

            ' No separator is added here, so data_path must already end with a backslash.
            univers_addition_pathfile = data_path & univers_addition_file_id

            'rcd 1 contains size stats on records in the file
            sr = New StreamReader(univers_addition_pathfile)
            univers_addition_first_buffer = sr.ReadLine()
            ' The first line holds seven two-character numeric fields in columns 1, 3, 5, 7, 9, 11
            ' and 13; Find_Addition_Data uses the code length and the record length.
            uda_addition_code_levels = Mid(univers_addition_first_buffer, 1, 2)
            uda_addition_code_lgth = Mid(univers_addition_first_buffer, 3, 2)
            uda_user_area_start = Mid(univers_addition_first_buffer, 5, 2)
            uda_user_area_lgth = Mid(univers_addition_first_buffer, 7, 2)
            uda_calc_area_start = Mid(univers_addition_first_buffer, 9, 2)
            uda_calc_area_lgth = Mid(univers_addition_first_buffer, 11, 2)
            uda_rcd_lgth = Mid(univers_addition_first_buffer, 13, 2)

            uda = 0    'point to first rcd
            Do While sr.Peek >= 0            'while not eof
                univers_addition_data(uda) = sr.ReadLine() 'get the next rcd

                uda += 1
                ' Lines are stored from slot 0, so with a limit of 10, slots 0 to 10 are filled
                ' before this message, and reading continues with what was loaded.
                If uda > univers_addition_max_compiled Then
                    MsgBox("Exceeded compiled limit(" & univers_addition_max_compiled & ") of Addition Data." & vbCr & "Processing continues")
                    Exit Do
                End If
            Loop
            ' uda is one past the last stored slot, so three lines give a maximum index of 2.
            univers_addition_max_tables = uda - 1

            sr.Close()
        Catch ex As Exception
            If sr IsNot Nothing Then sr.Close()
            MsgBox("Load_Addition_Data_Table rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The routine uses the shared uda as its loop variable, so the value left by the load is
    ''' overwritten.
    ''' </summary>
    Public Sub Find_Addition_Data(ByVal addition_code)
        Try
            ' A blank first character means no code, and the result is blanks two shorter than the
            ' record length instead of a search.
            If Mid(addition_code, 1, 1) = " " Then
                found_addition_info = Space(uda_rcd_lgth - 2)
            Else
                For uda = 0 To univers_addition_max_tables
                    ' The search is linear and takes the first line whose leading code-length
                    ' characters match, returning the rest of that line.
                    If Mid(univers_addition_data(uda), 1, uda_addition_code_lgth) = addition_code Then
                        found_addition_info = Mid(univers_addition_data(uda), uda_addition_code_lgth + 1)
                        Exit Sub
                    End If
                Next uda

                ' "Unknown" is returned only after every stored line has been compared without a
                ' match.
                found_addition_info = "Unknown"
            End If
        Catch ex As Exception
            MsgBox("Find_Addition_Data_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
