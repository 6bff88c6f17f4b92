Namespace Global.UV050N75

Public Class P014_Tests
    ''' <summary>
    ''' Code page 28591 maps each character 0 to 255 to the byte of the same value, so strings built
    ''' with ChrW become exactly those bytes in the file and back again.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>A selfil file holding table 5: access key 2, low "100", high "200", card types 1
    ''' and 2, search line 1 = card 1 item 3 "=" "ABC", 7 finds, read/write.</summary>
    Private Shared Sub Write_Selfil(work As String)
        ' The table line comes to 305 characters: 40 + 4 + 30 + 30 + 2 + 29 = 135 before the
        ' search lines, 5 × 33 = 165 for the search lines, and 5 closing bytes.
        Dim line As New StringBuilder
        ' The description is padded with spaces to 40 characters and followed by four single
        ' bytes.
        line.Append("TEST TABLE".PadRight(40)).Append(ChrW(249)).Append(ChrW(79)).Append(ChrW(2)).Append(ChrW(0))
        ' Low and high values are 30-character fields padded with zero bytes, not spaces; the
        ' second test reads the low field back in this same form.
        line.Append("100".PadRight(30, ChrW(0))).Append("200".PadRight(30, ChrW(0)))
        line.Append(ChrW(1)).Append(ChrW(2)).Append(New String(ChrW(0), 3 + 13 + 13))
        line.Append(ChrW(1)).Append(ChrW(3)).Append(ChrW(1)).Append(ChrW(0)).Append("ABC".PadRight(29, ChrW(0)))
        line.Append(New String(ChrW(0), 4 * 33)).Append(ChrW(7)).Append(ChrW(0)).Append(ChrW(1)).Append(ChrW(0)).Append(ChrW(0))
        ' The header is 309 bytes: byte 0 is 0 so the index starts unlocked, bytes 1 and 2 give a
        ' table count of 1 with the low byte first, and 306 zeros fill the rest. The record
        ' follows as a 0 byte, the number "005" and the 305-byte line, 309 bytes in all.
        Dim file As String = ChrW(0) & ChrW(1) & ChrW(0) & New String(ChrW(0), 306) & ChrW(0) & "005" & line.ToString()
        IO.File.WriteAllBytes(Path.Combine(work, "U095NX70.USR"), Latin1.GetBytes(file))
    End Sub

    ''' <summary>
    ''' Reads the 200 bytes from offset 400 of U011NS70.USR that these tests check after a run; its
    ''' number fields are two bytes, low byte first, so b(20) + b(21) * 256 reads one value.
    ''' </summary>
    Private Shared Function Block(work As String) As Byte()
        Return IO.File.ReadAllBytes(Path.Combine(work, "U011NS70.USR")).Skip(400).Take(200).ToArray()
    End Function

    <Fact>
    Public Sub Batch_file_writes_the_station_block_and_starts_the_named_program()
        Dim work = SampleData.NewWorkFolder()
        ' selfil 2, procedure 1 over record 70000 (no parcel): the real value procedure program
        ' (201 starts 200) runs it unattended and ends by itself
        IO.File.WriteAllLines(Path.Combine(work, "U040NDAT.001"), {"BATCH", "", "201", "70000", "", "2", "1"})
        ' The file only has to exist; the last check shows that the batch run removes it.
        IO.File.WriteAllText(Path.Combine(work, "UVB_PARM"), "x")
        ' The launched program comes from the built UV200N75 output folder, so that project must
        ' be built for this test to pass.
        Dim bin = Path.Combine(SampleData.RepoRoot(), "019_UV200N75", "src", "bin", "Debug", "net48")
        For Each f In Directory.GetFiles(bin)
            IO.File.Copy(f, Path.Combine(work, "exe", Path.GetFileName(f)))
        Next
        ' This second copy carries the upper-case .EXE name, since on a case-sensitive file system
        ' the lower-case .exe copy would not match that name.
        IO.File.Copy(Path.Combine(bin, "UV200N75.exe"), Path.Combine(work, "exe", "UV200N75.EXE"))
        Dim failure As Exception = Nothing
        ' Setting Form1 to Nothing makes the My.Forms accessor build a fresh form, so its start-up
        ' code runs again; an exception is kept rather than thrown so that the assert below can
        ' print it.
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   Try
                       Dim f = My.MyProject.Forms.Form1
                   Catch ex As Exception
                       failure = ex
                   End Try
               End Sub)
        ' UV200N75 deletes the batch file and frees the selfil index at the end of its batch run
        Assert.False(IO.File.Exists(Path.Combine(work, "U040NDAT.001")), "UV200N75.EXE not run: " & If(failure Is Nothing, "", failure.ToString()))
        ' Byte 0 of the selfil index is its lock; 0 means that no station holds it.
        Assert.Equal(0, IO.File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))(0))
        Dim b = Block(work)
        Assert.Equal(1, b(0))
        Assert.Equal(1, b(1) + b(2) * 256)          ' report number, line 7
        Assert.Equal(2, b(20) + b(21) * 256)        ' selfil, line 6
        ' 70000 = 1 × 65536 + 17 × 256 + 112, stored in that order as 1, &H11, &H70.
        Assert.Equal({CByte(1), CByte(&H11), CByte(&H70)}, b.Skip(52).Take(3).ToArray()) ' 70000 high byte first, line 4
        Assert.False(IO.File.Exists(Path.Combine(work, "UVB_PARM")))
    End Sub

    <Fact>
    Public Sub Form2_shows_the_stored_values_and_Run_writes_the_changed_ones()
        Dim work = SampleData.NewWorkFolder()
        ' Gives the form one table, number 5, with known values for the asserts that follow.
        Write_Selfil(work)
        ' common block line 2 names the program to run: a stand-in that keeps the selfil index it sees
        Dim common = IO.File.ReadAllLines(Path.Combine(work, "U000N1"))
        common(1) = "472"
        IO.File.WriteAllLines(Path.Combine(work, "U000N1"), common)
        Dim standIn = Path.Combine(work, "exe", "UV472N75.EXE")
        ' The script copies the selfil index as it starts, so seen.usr keeps the lock byte as it
        ' stood during the run.
        IO.File.WriteAllText(standIn, "#!/bin/sh" & vbLf & "cp U095NX70.USR seen.usr" & vbLf)
        ' chmod sets the execute bit, and WaitForExit makes sure it is set before the form
        ' launches the script.
        Process.Start("chmod", "+x """ & standIn & """").WaitForExit()
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   My.MyProject.Forms.Form2 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
                   ' Selects the only listed table and opens Form2 on it through Modify.
                   f1.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f1, "Button_Modify_Click")
                   Dim f2 = My.MyProject.Forms.Form2
                   Assert.Equal("100", f2.txt_selfil_low_value.Text)
                   Assert.Equal("200", f2.txt_selfil_high_value.Text)
                   Assert.Equal("7", f2.txt_selfil_nr_of_finds.Text)
                   ' Access key 2 shows as index 1 and item 3 as index 2, one below the stored
                   ' code; card type 1 shows as index 1, the same as its code.
                   Assert.Equal(1, f2.cbo_selfil_access_key.SelectedIndex)
                   Assert.True(f2.rb_rw_read_write.Checked)
                   Assert.True(f2.cb_ct2.Checked)
                   Assert.Equal(1, f2.cbo_srch_card_type1.SelectedIndex)
                   Assert.Equal(2, f2.cbo_srch_item_nr1.SelectedIndex)
                   Assert.Equal("ABC", f2.txt_srch_string1.Text)

                   f2.txt_selfil_low_value.Text = "150"
                   ' Setting Text raises no Leave event, so each Leave handler is called by hand
                   ' to take the new value.
                   Ui.CallOn(f2, "txt_selfil_low_value_Leave")
                   f2.txt_selfil_nr_of_finds.Text = "9"
                   Ui.CallOn(f2, "txt_selfil_nr_of_finds_Leave")
                   f2.rb_sample_rate_2_32767.Checked = True
                   f2.txt_sample_rate_2_32767.Text = "4"
                   Ui.CallOn(f2, "Button_Run_Click")
               End Sub)
        Dim b = Block(work)
        Assert.Equal(4, b(5) + b(6) * 256)          ' sample rate
        Assert.Equal(5, b(20) + b(21) * 256)        ' selfil table
        ' &HFFFF means both bytes are 255.
        Assert.Equal(&HFFFF, b(22) + b(23) * 256)   ' no chain
        Assert.Equal(2, b(48) + b(49) * 256)        ' access key
        Assert.Equal(9, b(50) + b(51) * 256)        ' finds
        ' The low field keeps its 30-byte zero-padded form: "150" plus 27 zeros at offsets 52 to
        ' 81, with the high field unchanged from 82.
        Assert.Equal("150" & New String(ChrW(0), 27), Latin1.GetString(b, 52, 30))
        Assert.Equal("200" & New String(ChrW(0), 27), Latin1.GetString(b, 82, 30))
        Assert.Equal(0, IO.File.ReadAllBytes(Path.Combine(work, "seen.usr"))(0))   ' free while it runs
        Assert.Equal(1, IO.File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))(0))  ' station 1's again
    End Sub

    <Fact>
    Public Sub Run_refuses_a_sample_rate_out_of_range()
        Dim work = SampleData.NewWorkFolder()
        Write_Selfil(work)
        ' This snapshot of the block is compared at the end to show that a refused run writes
        ' nothing.
        Dim before = Block(work)
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   My.MyProject.Forms.Form2 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
                   f1.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f1, "Button_Modify_Click")
                   Dim f2 = My.MyProject.Forms.Form2
                   f2.rb_sample_rate_2_32767.Checked = True
                   ' 1 is one below the lowest rate allowed.
                   f2.txt_sample_rate_2_32767.Text = "1"
                   ' Earlier messages are cleared so the check below sees only those this Run
                   ' raises.
                   Ui.Messages.Clear()
                   Ui.CallOn(f2, "Button_Run_Click")
               End Sub)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("2-32767"))
        Assert.Equal(before, Block(work))
    End Sub

    <Fact>
    Public Sub Start_without_the_card_file_frees_the_selfil_lock_it_took()
        Dim work = SampleData.NewWorkFolder()
        ' Without the card file, Form1's start-up fails after it has already taken the selfil
        ' lock.
        IO.File.Delete(Path.Combine(work, "U020NC70.USR"))
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
               End Sub)
        ' The lock byte must be back at 0 even though start-up did not finish.
        Assert.Equal(0, IO.File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))(0))
    End Sub
End Class

End Namespace
