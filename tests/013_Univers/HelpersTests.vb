''' <summary>Univers.Routines' text helpers, INI reader and link/common-block readers.</summary>
Public Class U013_HelpersTests
    Private ReadOnly rtn As New Univers.Routines

    <Fact>
    Public Sub Text_helpers_pad_wipe_check_and_replace()
        ' Trailing spaces are dropped before padding with Chr(0) up to the length. Text already
        ' longer than the length comes back whole.
        Assert.Equal("AB" & Chr(0) & Chr(0) & Chr(0), rtn.Pad_With_Nulls("AB  ", 5))
        Assert.Equal("ABCDEF", rtn.Pad_With_Nulls("ABCDEF", 3))
        ' WipeOut turns nulls into spaces, and an empty string becomes a single space.
        Assert.Equal("AB  ", rtn.WipeOut("AB" & Chr(0) & Chr(0)))
        Assert.Equal(" ", rtn.WipeOut(""))
        ' Only digits count, so a decimal point or a minus sign makes the check false.
        Assert.True(rtn.Check_Numeric("0129"))
        Assert.False(rtn.Check_Numeric("12.5"))
        Assert.False(rtn.Check_Numeric("-1"))
        ' Replacing with Chr(0) removes the matched text rather than inserting a null.
        Assert.Equal("AB", rtn.Replace_String("A-B", "-", Chr(0)))
        Assert.Equal("A--B", rtn.Replace_String("A-B", "-", "--"))
    End Sub

    <Fact>
    Public Sub GetIniFileParm_finds_a_key_only_in_its_own_section()
        Dim f = Path.Combine(Path.GetTempPath(), "uvini_" & Guid.NewGuid().ToString("N") & ".ini")
        ' Section and key names carry surrounding spaces and different case, so the lookup has to
        ' trim and ignore case.
        File.WriteAllText(f, "[Other]" & vbCrLf & "Mode=Slow" & vbCrLf & " [main] " & vbCrLf & "  mode = Fast  " & vbCrLf & "[Last]" & vbCrLf)
        Assert.Equal("Fast", rtn.GetIniFileParm(f, "Main", "MODE"))
        ' A missing key yields Nothing, and so does a key that exists only in another section.
        Assert.Null(rtn.GetIniFileParm(f, "Main", "Speed"))
        Assert.Null(rtn.GetIniFileParm(f, "Last", "Mode"))
    End Sub

    <Fact>
    Public Sub Uvguilnk_and_the_common_block_are_read_from_the_folder()
        Ui.Run(Sub()
                   Dim dir = Path.Combine(Path.GetTempPath(), "uvlnk_" & Guid.NewGuid().ToString("N").Substring(0, 12))
                   Directory.CreateDirectory(dir)
                   Dim lnk = "VERSION=7.50C" & vbCrLf & "USER_NAME=TOWN" & vbCrLf & "USER_EXT=.USR" & vbCrLf & "EXE_PATH=" & dir & "\" & vbCrLf &
                             "DATA_PATH=" & dir & "\" & vbCrLf & "SECURITY=N" & vbCrLf & "UVLINKDIR=" & dir & vbCrLf
                   ' CLT in the link file becomes z_lsn, and the common block read afterwards is
                   ' U000N3.
                   File.WriteAllText(Path.Combine(dir, "UVGUILNK"), lnk & "CLT=3" & vbCrLf)
                   ' The common block's first line gives z_1 and its third line gives z_ver.
                   File.WriteAllText(Path.Combine(dir, "U000N3"), "-1" & vbCrLf & "x" & vbCrLf & "70" & vbCrLf)
                   Dim r As New Univers.Routines
                   Dim shown = Ui.Messages.Count
                   Assert.Null(r.Get_uvguilnk(dir))
                   Assert.Equal("3", r.z_lsn)
                   Assert.Equal(dir & "\", r.z_data_path)
                   Assert.Null(r.Get_Common_Block_File())
                   Assert.Equal(-1, r.z_1)
                   Assert.Equal("70", r.z_ver)

                   ' A link file without CLT is refused; so is a missing common block.
                   File.WriteAllText(Path.Combine(dir, "UVGUILNK"), lnk)
                   ' A fresh Routines is used so no value from the first read can hide the missing
                   ' CLT.
                   Assert.Equal("Error in Parameters", New Univers.Routines().Get_uvguilnk(dir))
                   r.z_lsn = "4"
                   ' With z_lsn set to 4, the read finds no matching common block in the folder
                   ' and returns Error.
                   Assert.Equal("Error", r.Get_Common_Block_File())
                   ' Each of the two refusals shows one message.
                   Assert.Equal(shown + 2, Ui.Messages.Count)
               End Sub)
    End Sub
End Class
