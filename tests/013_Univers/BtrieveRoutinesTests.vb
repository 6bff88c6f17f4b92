''' <summary>
''' Univers.Routines' Btrieve routines on the stand-in, with the data of tests/009_btrnet/data:
''' U020NC70.USR names table 1 BASE (64-byte records: 3-byte number, NAME 10, CLASS 1; key 0 the
''' number, key 1 the name) and CD02..CD09 (empty). BASE rows: ALLEN R, BAKER R, BELL C, COOK R,
''' DAY R; BAKER's number is 200, a byte above 127.
''' </summary>
Public Class U013_BtrieveRoutinesTests

    Private Shared Function NewRoutines(ByVal dir As String) As Univers.Routines
        Dim rtn As New Univers.Routines
        rtn.z_data_path = dir
        rtn.z_lsn = "1"
        Return rtn
    End Function

    ''' <summary>
    ''' Runs SelFil to its end and returns the names of the records it hands back, each followed by
    ''' the series of its card 2 record when one is loaded.
    ''' </summary>
    Private Shared Function Run_Selfil(ByVal rtn As Univers.Routines, ByVal low As String, ByVal high As String, ByRef max_rcds As Object, Optional ByVal update_class_of As String = Nothing, Optional ByVal criterion As String = Nothing, Optional ByVal with_card_2 As Boolean = False) As String()
        ' The line: card 1 only (byte 105), no related cards (byte 123), one criterion at byte 136:
        ' table 1, field 1, "=" (code 1), flags 0, value "R". With card 2, byte 106 names it and
        ' byte 123 is zero.
        Dim line As Object = StrDup(320, Chr(0))
        Mid(line, 105, 1) = Chr(1)
        Mid(line, 123, 1) = Chr(1)
        If with_card_2 Then Mid(line, 106, 1) = Chr(2) : Mid(line, 123, 1) = Chr(0)
        If criterion Is Nothing Then criterion = Chr(1) & Chr(1) & Chr(1) & Chr(0) & "R"
        Mid(line, 136, Len(criterion)) = criterion
        Dim chain As Object = StrDup(320, Chr(0))
        ' Field 1 is CLASS (text); field 2 is the last byte of the number, a one-byte field.
        Dim nf_type(8, 254) As Integer, nf_pos(8, 254) As Integer, nf_size(8, 254) As Integer
        nf_type(0, 0) = 1 : nf_pos(0, 0) = 14 : nf_size(0, 0) = 1
        nf_type(0, 1) = 5 : nf_pos(0, 1) = 3 : nf_size(0, 1) = 1
        Dim t As Object = nf_type, p As Object = nf_pos, z As Object = nf_size
        Dim abort As Object = 0, er As Object = 0, msg As Object = "", eof As Object = 0, eoc As Object = 0
        Dim key_nr As Object = 2, lo As Object = low, hi As Object = high, find As Object = 0, rate As Object = 1, processed As Object = 0
        Dim names As New List(Of String)
        Do
            rtn.SelFil(abort, er, msg, eof, eoc, line, chain, key_nr, lo, hi, find, rate, max_rcds, processed, z, p, t)
            If eof = -1 OrElse abort = -1 OrElse names.Count > 9 Then Exit Do
            names.Add(Trim(Mid(rtn.DBuf(1), 4, 10)) & If(rtn.DBuf(2) Is Nothing, "", CStr(Asc(Mid(rtn.DBuf(2), 5, 1)))))
            If names.Last() = update_class_of Then
                Mid(rtn.DBuf(1), 14, 1) = "X"
                rtn.Btrieve_Update(abort, eof, key_nr, lo, line, 1, False)
            End If
        Loop
        Assert.Equal(0, CInt(abort))
        Return names.ToArray()
    End Function

    <Fact>
    Public Sub SelFil_returns_the_records_in_range_that_pass_and_Btrieve_Update_writes_one_back()
        Ui.Run(Sub()
                   Dim dir = BtrTestData.NewFolder()
                   Dim rtn = NewRoutines(dir)
                   Dim shown = Ui.Messages.Count
                   Dim max_rcds As Object = 0
                   ' ALLEN is below the range, BELL fails the criterion, DAY is past "CZ".
                   Assert.Equal({"BAKER", "COOK"}, Run_Selfil(rtn, "B", "CZ", max_rcds, "BAKER"))
                   Assert.Equal(5, CInt(max_rcds))
                   Assert.Contains("|\00\00\C8BAKER     X\00", File.ReadAllText(dir & "base.btr"))
                   ' A range past the last record ends at the end of the file; BAKER no longer passes.
                   Assert.Equal({"COOK", "DAY"}, Run_Selfil(rtn, "B", "~", max_rcds))
                   Assert.Equal(shown, Ui.Messages.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelFil_returns_every_series_of_the_related_cards_the_first_record_included()
        Ui.Run(Sub()
                   Dim dir = BtrTestData.NewFolder()
                   ' Card 2 holds series 1 and 2 for ALLEN (number 1) and for BELL (number 3).
                   For Each k In {"\01\00\00\01\01\02", "\01\00\00\01\02\02", "\01\00\00\03\01\02", "\01\00\00\03\02\02"}
                       File.AppendAllText(dir & "card.btr", "|" & k & Replace(Space(26), " ", "\00") & "|" & vbLf)
                   Next
                   Dim max_rcds As Object = 0
                   ' No criteria (Chr(0) at byte 136): every record from ALLEN to BELL.
                   Assert.Equal({"ALLEN1", "ALLEN2", "BAKER", "BELL1", "BELL2"}, Run_Selfil(NewRoutines(dir), "A", "BZ", max_rcds, Nothing, Chr(0), True))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_criterion_with_its_and_flag_passes_only_when_every_value_matches()
        Ui.Run(Sub()
                   Dim max_rcds As Object = 0
                   ' CLASS <> R and <> X (flags 8): only BELL, whose class is C.
                   Dim crit = Chr(1) & Chr(1) & Chr(2) & Chr(8) & "R,X"
                   Assert.Equal({"BELL"}, Run_Selfil(NewRoutines(BtrTestData.NewFolder()), "A", "~", max_rcds, Nothing, crit))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_block_joined_by_or_passes_the_record_when_it_matches()
        Ui.Run(Sub()
                   Dim max_rcds As Object = 0
                   ' Number < 2 Or (connector 2), then CLASS = C: ALLEN and BELL.
                   Dim crit = Left(Chr(1) & Chr(2) & Chr(4) & Chr(2) & "2" & StrDup(33, Chr(0)), 33) & Chr(1) & Chr(1) & Chr(1) & Chr(0) & "C"
                   Assert.Equal({"ALLEN", "BELL"}, Run_Selfil(NewRoutines(BtrTestData.NewFolder()), "A", "~", max_rcds, Nothing, crit))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_one_byte_field_from_128_to_159_compares_by_its_byte()
        Ui.Run(Sub()
                   Dim dir = BtrTestData.NewFolder()
                   ' BELL's number becomes 131.
                   File.WriteAllText(dir & "base.btr", File.ReadAllText(dir & "base.btr").Replace("\00\00\03BELL", "\00\00\83BELL"))
                   Dim shown = Ui.Messages.Count
                   Dim max_rcds As Object = 0
                   ' Last byte of the number < 100.
                   Dim crit = Chr(1) & Chr(2) & Chr(4) & Chr(0) & "100"
                   Assert.Equal({"ALLEN", "COOK", "DAY"}, Run_Selfil(NewRoutines(dir), "A", "~", max_rcds, Nothing, crit))
                   Assert.Equal(shown, Ui.Messages.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub Btrieve_Stat_gives_each_tables_record_count()
        Ui.Run(Sub()
                   Dim rtn = NewRoutines(BtrTestData.NewFolder())
                   rtn.Btrieve_Stat()
                   Assert.Equal(0S, rtn.BStat)
                   ' Record length at byte 1, record count (4 bytes, low first) at byte 7.
                   Assert.Equal(64, Asc(Mid(rtn.DBuf(1), 1, 1)))
                   Assert.Equal(5, Asc(Mid(rtn.DBuf(1), 7, 1)))
                   Assert.Equal(0, Asc(Mid(rtn.DBuf(2), 7, 1)))
                   rtn.Btrieve_Stat_Close()
                   Assert.Equal(0S, rtn.BStat)
               End Sub)
    End Sub
End Class
