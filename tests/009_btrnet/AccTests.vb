''' <summary>
''' btrnet.Acc on the Btrieve stand-in: CUST (dictionary file id 10, cust.btr) has CODE (6 chars),
''' NAME (20), AREA (2-byte integer) and VALUE (4-byte integer); key 0 is CODE, key 1 is AREA then
''' NAME with duplicates. Rows: A001 SMITH 2, A002 J&#214;NES 1 (a byte above 127), A003 BROWN 2, A004 ADAMS -1.
''' </summary>
Public Class B009_AccTests

    <Fact>
    Public Sub Open_takes_location_and_layout_from_the_dictionaries()
        Dim db = BtrTestData.OpenCust(BtrTestData.NewFolder())
        Assert.Equal(32S, CShort(db.Table_Length("CUST")))
        Dim key As New Hashtable, rec As New Hashtable
        Assert.Equal(0S, db.Get_first("CUST", key, 0, rec))
        Assert.Equal("A001  ", rec("CUST.CODE"))
        Assert.Equal("SMITH".PadRight(20), rec("CUST.NAME"))
        Assert.Equal(2S, rec("CUST.AREA"))
        Assert.Equal(100, rec("CUST.VALUE"))
        Assert.Equal(0S, db.Close("CUST"))
        Assert.Equal(3S, db.Get_first("CUST", key, 0, rec))
    End Sub

    <Fact>
    Public Sub Reads_follow_the_order_of_each_key()
        Dim db = BtrTestData.OpenCust(BtrTestData.NewFolder())
        Dim key As New Hashtable, rec As New Hashtable, seen As New List(Of String)
        Dim st = db.Get_first("CUST", key, 0, rec)
        While st = 0
            seen.Add(Trim(rec("CUST.CODE")))
            st = db.Get_next("CUST", key, 0, rec)
        End While
        Assert.Equal(9S, st)
        Assert.Equal({"A001", "A002", "A003", "A004"}, seen.ToArray())

        ' Key 1: the area compares as a signed integer (-1 first), then the name.
        seen.Clear()
        st = db.Get_last("CUST", key, 1, rec)
        While st = 0
            seen.Add(Trim(rec("CUST.NAME")))
            st = db.Get_previous("CUST", key, 1, rec)
        End While
        Assert.Equal(9S, st)
        Assert.Equal({"SMITH", "BROWN", "J" & Chr(214) & "NES", "ADAMS"}, seen.ToArray())

        key = New Hashtable From {{"AREA", 2}, {"NAME", "BROWN"}}
        Assert.Equal(0S, db.Get_equal("CUST", key, 1, rec))
        Assert.Equal("A003  ", rec("CUST.CODE"))
        Assert.Equal(0S, db.Get_next("CUST", key, 1, rec))
        Assert.Equal("A001  ", rec("CUST.CODE"))

        key = New Hashtable From {{"CODE", "A003"}}
        Assert.Equal(0S, db.Get_equal("CUST", key, 0, rec))
        Assert.Equal(0S, db.Get_previous("CUST", key, 0, rec))
        Assert.Equal("A002  ", rec("CUST.CODE"))
        key = New Hashtable From {{"CODE", "A009"}}
        Assert.Equal(4S, db.Get_equal("CUST", key, 0, rec))
    End Sub

    <Fact>
    Public Sub Insert_update_and_delete_write_the_table_file()
        Dim dir = BtrTestData.NewFolder()
        Dim db = BtrTestData.OpenCust(dir)
        Dim rec As New Hashtable From {{"CODE", "A005"}, {"NAME", "EVANS"}, {"AREA", 3}, {"VALUE", 70000}}
        Assert.Equal(0S, db.Insert("CUST", rec, 0))
        Assert.Equal(5S, db.Insert("CUST", rec, 0))
        Assert.Equal(0S, db.Update(New Hashtable From {{"CUST.CODE", "A005"}}, 0, New Hashtable From {{"CUST.NAME", "EVANS-JONES"}}))
        Dim key As New Hashtable From {{"CODE", "A005"}}, got As New Hashtable
        Assert.Equal(0S, db.Get_equal("CUST", key, 0, got))
        Assert.Equal("EVANS-JONES".PadRight(20), got("CUST.NAME"))
        Assert.Equal(70000, got("CUST.VALUE"))
        Assert.Contains("|A005  EVANS-JONES         \03\00p\11\01\00|", File.ReadAllText(dir & "cust.btr"))
        ' A key that cannot be built is reported, not taken as updated.
        Assert.Equal(10000S, db.Update(New Hashtable From {{"CUST.AREA", "x"}, {"CUST.NAME", "EVANS"}}, 1, New Hashtable From {{"CUST.VALUE", 1}}))

        ' Delete takes the record just read; the next read goes on after it.
        key = New Hashtable From {{"CODE", "A002"}}
        Assert.Equal(0S, db.Get_equal("CUST", key, 0, got))
        Assert.Equal(0S, db.Delete("CUST", 0))
        Assert.Equal(0S, db.Get_next("CUST", key, 0, got))
        Assert.Equal("A003  ", got("CUST.CODE"))
        Assert.DoesNotContain("A002", File.ReadAllText(dir & "cust.btr"))
    End Sub

    <Fact>
    Public Sub Import_updates_known_rows_inserts_new_ones_and_reports_failures()
        Dim dir = BtrTestData.NewFolder()
        Dim db = BtrTestData.OpenCust(dir)
        Dim imp As New btrnet.Import
        Dim head = "CUST.CODE*0" & vbTab & "CUST.NAME" & vbTab & "CUST.AREA" & vbTab & "CUST.VALUE" & vbCrLf
        File.WriteAllText(dir & "in.txt", head & "A002" & vbTab & "JONES" & vbTab & "1" & vbTab & "999" & vbCrLf &
                                          "A006" & vbTab & "FOX" & vbTab & "4" & vbTab & "5" & vbCrLf)
        Assert.Equal(0S, imp.TAB_delimited_ASCII(db, dir & "in.txt"))
        Dim key As New Hashtable From {{"CODE", "A002"}}, got As New Hashtable
        Assert.Equal(0S, db.Get_equal("CUST", key, 0, got))
        Assert.Equal(999, got("CUST.VALUE"))
        key = New Hashtable From {{"CODE", "A006"}}
        Assert.Equal(0S, db.Get_equal("CUST", key, 0, got))
        Assert.Equal(4S, got("CUST.AREA"))

        ' A new row whose insert fails (AREA is no number) gives 1; a row short of columns gives 2.
        File.WriteAllText(dir & "bad.txt", head & "A007" & vbTab & "FOX" & vbTab & "x" & vbTab & "5" & vbCrLf)
        Assert.Equal(1S, imp.TAB_delimited_ASCII(db, dir & "bad.txt"))
        ' A later row that updates keeps the failure reported.
        File.WriteAllText(dir & "mixed.txt", head & "A007" & vbTab & "FOX" & vbTab & "x" & vbTab & "5" & vbCrLf & "A002" & vbTab & "JONES" & vbTab & "1" & vbTab & "998" & vbCrLf)
        Assert.Equal(1S, imp.TAB_delimited_ASCII(db, dir & "mixed.txt"))
        ' So does a known row whose update fails for the same reason.
        File.WriteAllText(dir & "upd.txt", head & "A002" & vbTab & "JONES" & vbTab & "x" & vbTab & "5" & vbCrLf)
        Assert.Equal(1S, imp.TAB_delimited_ASCII(db, dir & "upd.txt"))
        File.WriteAllText(dir & "short.txt", head & "A008" & vbTab & "FOX" & vbCrLf)
        Assert.Equal(2S, imp.TAB_delimited_ASCII(db, dir & "short.txt"))
        key = New Hashtable From {{"CODE", "A007"}}
        Assert.Equal(4S, db.Get_equal("CUST", key, 0, got))
        ' A short row under headings of two tables writes nothing and leaves no transaction open.
        File.WriteAllText(dir & "two.txt", "CUST.CODE*0" & vbTab & "CUST.NAME" & vbTab & "BASE.NAME*1" & vbCrLf & "A009" & vbTab & "LEE" & vbCrLf)
        Assert.Equal(2S, imp.TAB_delimited_ASCII(db, dir & "two.txt"))
        Assert.DoesNotContain("A009", File.ReadAllText(dir & "cust.btr"))
        Assert.Equal(0S, db.Begin_trans())
        Assert.Equal(0S, db.Abort_trans())
    End Sub

    <Fact>
    Public Sub Open_all_reports_a_table_already_open_and_opens_the_rest()
        Dim db As New btrnet.Acc
        db.Path = BtrTestData.NewFolder()
        Assert.Equal(0S, db.Start())
        Assert.Equal(0S, db.Open("BASE"))
        Dim failed As New Hashtable
        Assert.Equal(0S, db.Open_All(failed))
        Assert.Equal(10000, CInt(failed("BASE")))
        Dim key As New Hashtable, rec As New Hashtable
        Assert.Equal(0S, db.Get_first("CUST", key, 0, rec))
        Assert.Equal("A001  ", rec("CUST.CODE"))
    End Sub

    ''' <summary>The README's library example, as written there.</summary>
    <Fact>
    Public Sub Readme_example_runs()
        Dim dir = BtrTestData.NewFolder()
        File.WriteAllText(dir & "cust.txt", "CUST.CODE*0" & vbTab & "CUST.NAME" & vbCrLf & "B002" & vbTab & "GRAY" & vbCrLf & "B003" & vbTab & "BLACK" & vbCrLf)

        Dim db As New btrnet.Acc
        db.Path = dir                                   ' folder of file.ddf, field.ddf, index.ddf
        db.Start()                                      ' opens the three dictionaries
        db.Open("CUST")                                 ' file and layout from the dictionaries
        Dim rec As New Hashtable
        rec("CODE") = "B001" : rec("NAME") = "GREEN" : rec("AREA") = 4 : rec("VALUE") = 10
        db.Insert("CUST", rec, 0)
        rec("CODE") = "B002" : rec("NAME") = "WHITE"
        db.Insert("CUST", rec, 0)
        Dim key As New Hashtable, found As New Hashtable
        key("CUST.CODE") = "B002"
        db.Get_equal("CUST", key, 0, found)             ' found("CUST.NAME") = "WHITE" padded to 20
        Dim name1 As String = found("CUST.NAME")
        Dim imp As New btrnet.Import
        imp.TAB_delimited_ASCII(db, dir & "cust.txt")   ' B002 is updated, B003 inserted
        key("CUST.CODE") = "B002"                       ' the read left key holding "CUST.CODE"
        db.Get_equal("CUST", key, 0, found)
        Dim name2 As String = found("CUST.NAME")
        key("CUST.CODE") = "B003"
        db.Get_equal("CUST", key, 0, found)
        Dim name3 As String = found("CUST.NAME")
        db.Close("CUST")

        Assert.Equal("WHITE", RTrim(name1))
        Assert.Equal("GRAY", RTrim(name2))
        Assert.Equal("BLACK", RTrim(name3))
    End Sub
End Class
