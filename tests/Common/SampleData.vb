''' <summary>
''' A fresh copy of the shipped sample data (data/ at the root) for one test, laid out the way
''' start.sh lays it out: a work folder holding the data and the UVGUILNK file the launcher writes.
''' </summary>
Public Module SampleData
    ''' <summary>The USER_NAME written into UVGUILNK (the name the reports print).</summary>
    Public Const UserName As String = "SAMPLE TOWN"

    ''' <summary>
    ''' Copies data/ into a new temp folder, writes UVGUILNK there (VERSION 70, USER_NAME, USER_EXT
    ''' .USR, EXE_PATH, DATA_PATH = the folder with a trailing backslash, SECURITY, CLT=1,
    ''' UVLINKDIR = the folder) and univers.ini (the same paths, read by UVRCPN75), makes it the
    ''' current directory and returns its path.
    ''' EXE_PATH is the folder's own "exe" subfolder, holding only a copy of SYSTEM.INI (the
    ''' programs read SYSTEM.INI from EXE_PATH) and no programs, so a hand-over to another program
    ''' (Shell of EXE_PATH &amp; "UVnnnN75.EXE") finds nothing to launch instead of opening a real
    ''' program's window. start.sh points EXE_PATH at the built programs instead.
    ''' </summary>
    Public Function NewWorkFolder() As String
        Dim source = Path.Combine(RepoRoot(), "data")
        Dim work = Path.Combine(Path.GetTempPath(), "uvwork_" & Guid.NewGuid().ToString("N").Substring(0, 12))
        CopyTree(source, work)
        Dim exe = Path.Combine(work, "exe")
        Directory.CreateDirectory(exe)
        If File.Exists(Path.Combine(work, "SYSTEM.INI")) Then File.Copy(Path.Combine(work, "SYSTEM.INI"), Path.Combine(exe, "SYSTEM.INI"))
        File.WriteAllText(Path.Combine(work, "UVGUILNK"),
            "VERSION=70" & vbCrLf &
            "USER_NAME=" & UserName & vbCrLf &
            "USER_EXT=.USR" & vbCrLf &
            "EXE_PATH=" & exe & "/" & vbCrLf &
            "DATA_PATH=" & work & "\" & vbCrLf &
            "SECURITY=N" & vbCrLf &
            "CLT=1" & vbCrLf &
            "UVLINKDIR=" & work & vbCrLf)
        File.WriteAllText(Path.Combine(work, "univers.ini"),
            "DATA_PATH=" & work & "\" & vbCrLf &
            "EXE_PATH=" & exe & "/" & vbCrLf &
            "USER_NAME=" & UserName & vbCrLf &
            "USER_EXT=.USR" & vbCrLf)
        Environment.CurrentDirectory = work
        Return work
    End Function

    ''' <summary>The folder holding Univers.slnx, found by walking up from the test assembly.</summary>
    Public Function RepoRoot() As String
        Dim dir = Path.GetDirectoryName(GetType(SampleData).Assembly.Location)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir, "Univers.slnx"))
            dir = Path.GetDirectoryName(dir)
        End While
        If dir Is Nothing Then Throw New DirectoryNotFoundException("Univers.slnx not found above " & GetType(SampleData).Assembly.Location)
        Return dir
    End Function

    Private Sub CopyTree(source As String, target As String)
        Directory.CreateDirectory(target)
        For Each f In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d In Directory.GetDirectories(source)
            CopyTree(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub
End Module
