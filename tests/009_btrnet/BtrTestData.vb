''' <summary>
''' The small dictionaries and tables under tests/009_btrnet/data (the Btrieve stand-in's text
''' format), copied into a fresh temp folder for one test.
''' </summary>
Public Module BtrTestData
    ''' <summary>Copies the data into a new folder, makes it current and returns it with a trailing "/".</summary>
    Public Function NewFolder() As String
        Dim source = Path.Combine(SampleData.RepoRoot(), "tests", "009_btrnet", "data")
        Dim work = Path.Combine(Path.GetTempPath(), "btrtest_" & Guid.NewGuid().ToString("N").Substring(0, 12))
        Directory.CreateDirectory(work)
        For Each f In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(work, Path.GetFileName(f)))
        Next
        Environment.CurrentDirectory = work
        Return work & "/"
    End Function

    ''' <summary>An Acc started on the folder's dictionaries with CUST open.</summary>
    Public Function OpenCust(ByVal dir As String) As btrnet.Acc
        Dim db As New btrnet.Acc
        db.Path = dir
        Assert.Equal(0S, db.Start())
        Assert.Equal(0S, db.Open("CUST"))
        Return db
    End Function
End Module
