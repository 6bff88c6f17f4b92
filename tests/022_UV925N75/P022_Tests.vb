Namespace Global.UV925N75

''' <summary>
''' System utilities on the sample data. Each test prepares its own work folder (Prepare_Database)
''' and starts the menu the way My.Application does.
''' </summary>
Public Class P022_Tests
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Private Shared Function Unescape(line As String) As String
        Return Text.RegularExpressions.Regex.Replace(line.Substring(1, line.Length - 2), "\\([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
    End Function

    ''' <summary>Fresh default instances of every form; the menu shown.</summary>
    Private Shared Function Start() As UV925N75.Form1
        With My.MyProject.Forms
            .Form1 = Nothing : .Form2 = Nothing : .Form4 = Nothing : .Form5 = Nothing : .Form7 = Nothing
            .Form8 = Nothing : .Form10 = Nothing : .Form11 = Nothing : .Form13 = Nothing
            .Form1.Show()
            Return .Form1
        End With
    End Function

    Private Shared Function Records(file As String) As String()
        Return IO.File.ReadAllLines(file, Latin1).Where(Function(l) l.StartsWith("|")).Select(AddressOf Unescape).ToArray()
    End Function

    ''' <summary>The launcher leaves line 1 of the common block negative; a program started any
    ''' other way (line 1 not negative) refuses to run.</summary>
    <Fact>
    Public Sub A_common_block_whose_line_1_is_not_negative_is_refused()
        Dim work = SampleData.NewWorkFolder()
        Dim block = IO.File.ReadAllLines(Path.Combine(work, "U000N1"))
        block(0) = "5"
        IO.File.WriteAllLines(Path.Combine(work, "U000N1"), block)
        Ui.Run(Sub()
                   Ui.Messages.Clear()
                   My.MyProject.Forms.Form1 = Nothing
                   Assert.Null(My.MyProject.Forms.Form1.data_path)
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("You cant run this Application from the DOS Prompt"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Statistics_show_each_sample_table_and_its_record_count()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 2
                   Ui.Messages.Clear()
                   Ui.CallOn(f1, "Button_Select_Click")
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.StartsWith("bstat="))
                   Dim rows = My.MyProject.Forms.Form7.ListBox1.Items.Cast(Of String).Select(Function(r) r.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
                   Assert.Equal({"BASE", "LAND", "RBLD", "ROBY", "CBLD", "COBY", "SALE", "NOTE", "VALU"}, rows.Select(Function(r) r(0)).ToArray())
                   Assert.Equal(rows.Select(Function(r) Records(Path.Combine(work, r(0) & ".DAT")).Length.ToString()).ToArray(), rows.Select(Function(r) r(3)).ToArray())
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Quit_Click")
               End Sub)
    End Sub

    ''' <summary>
    ''' The ghost: parcel 9's base card (and its note) are removed, leaving its land card behind.
    ''' The check reports the parcel and 11 base records; Delete Ghost Records, allowed only after a
    ''' check, removes the land card; the ODBC key update then runs through. After the missing
    ''' graphics list the statistics open again.
    ''' </summary>
    <Fact>
    Public Sub Check_reports_a_ghost_record_and_Delete_Ghost_Records_removes_it()
        Dim work = SampleData.NewWorkFolder()
        For Each table In {"BASE", "NOTE"}
            Dim file = Path.Combine(work, table & ".DAT")
            IO.File.WriteAllLines(file, IO.File.ReadAllLines(file, Latin1).Where(Function(l) Not l.StartsWith("|\00\00\09") AndAlso Not l.StartsWith("|\01\00\00\09")), Latin1)
        Next
        Dim ghost = ChrW(1) & ChrW(0) & ChrW(0) & ChrW(9)
        Assert.Contains(Records(Path.Combine(work, "LAND.DAT")), Function(r) r.StartsWith(ghost))
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 2
                   Ui.CallOn(f1, "Button_Select_Click")
                   Dim f7 = My.MyProject.Forms.Form7
                   Ui.Messages.Clear()
                   Ui.CallOn(f7, "Button_RepairDB_Click")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("CheckDb must be run first"))
                   Ui.CallOn(f7, "Button_CheckDB_Click")
                   Ui.CallOn(My.MyProject.Forms.Form8, "Button_Start_Click")
                   Assert.True(f1.DbCheckFlag)
                   Assert.Equal("11", My.MyProject.Forms.Form8.Lbl_Max_Base_Rcds.Text)
                   Ui.CallOn(My.MyProject.Forms.Form8, "Button_Quit_Click")
                   Ui.CallOn(f7, "Button_RepairDB_Click")
                   Ui.CallOn(My.MyProject.Forms.Form11, "Button_Do4_Click")
                   Ui.CallOn(My.MyProject.Forms.Form11, "Button_Do5_Click")    ' series numbers have format 0
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Ui.CallOn(My.MyProject.Forms.Form11, "Button_Quit_Click")
                   Ui.CallOn(f7, "Button_Missing_Click")    ' opens the nine tables anew, reads the base card only
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Start_Click")
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Quit_Click")
                   Ui.CallOn(f7, "Button_Quit_Click")
                   Ui.Messages.Clear()
                   Ui.CallOn(f1, "Button_Select_Click")    ' the statistics again
                   Assert.Empty(Ui.Messages)
                   Assert.Equal("11", My.MyProject.Forms.Form7.ListBox1.Items(0).ToString().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(3))
               End Sub)
        Dim report = IO.File.ReadAllLines(Path.Combine(work, "DBCHECK.TXT"))
        Assert.Contains("             9    1           PPN not found in base card", report)
        Assert.Equal("1", report.First(Function(l) l.Contains("Record Not Found")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(3))
        Assert.Contains(report, Function(l) l.EndsWith("No corresponding base card entry for PPN = 9"))
        Assert.DoesNotContain(report, Function(l) l.Contains("higher than allowed"))    ' the other parcels' cards stay
        Assert.DoesNotContain(Records(Path.Combine(work, "LAND.DAT")), Function(r) r.StartsWith(ghost))
        Assert.Contains("   ===End ODBC Key Updates", report)
    End Sub

    ''' <summary>The sample data's pictures stand for parcels 1 and 2; the pictures import brings in
    ''' those of parcels 4 and 5, named by photo index and series (P00004-1.JPG); every other
    ''' parcel's series (1 to its land card count; parcels 3 and 8 have two) is listed in
    ''' PICTURE\MISSING.TXT.</summary>
    <Fact>
    Public Sub Missing_graphics_lists_the_parcels_with_no_picture()
        Dim work = SampleData.NewWorkFolder()
        Dim extrapolator = Directory.CreateDirectory(Path.Combine(work, "EXTRAPOLATOR")).FullName
        For Each name In {"P00004-1.JPG", "P00005-1.JPG", "P00099-1.JPG", "other.jpg"}
            File.Copy(Path.Combine(work, "PICTURE", "00000101.JPG"), Path.Combine(extrapolator, name))
        Next
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 2
                   Ui.CallOn(f1, "Button_Select_Click")
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Pictures_Click")
                   My.MyProject.Forms.Form13.Txt_Extrapolator_Path.Text = extrapolator
                   Ui.CallOn(My.MyProject.Forms.Form13, "Button_Start_Click")
                   Assert.Equal("2", My.MyProject.Forms.Form13.Lbl_Pictures_Imported.Text)
                   Ui.CallOn(My.MyProject.Forms.Form13, "Button_Quit_Click")
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Missing_Click")
                   Ui.Answers.Enqueue(DialogResult.Yes)    ' all parcels, not only improved ones
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Start_Click")
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Quit_Click")
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Quit_Click")
               End Sub)
        Dim listed = IO.File.ReadAllLines(Path.Combine(work, "PICTURE", "MISSING.TXT")).Skip(1).Select(Function(l) l.Split(","c)(0).Trim(""""c)).ToArray()
        Assert.Equal({"00000301.JPG", "00000302.JPG", "00000601.JPG", "00000701.JPG", "00000801.JPG", "00000802.JPG", "00000901.JPG", "00001001.JPG", "00001101.JPG", "00001201.JPG"}, listed)
    End Sub

    ''' <summary>With the SNAP folder gone the run stops with a message; the check log and the
    ''' lists already begun are closed, so what they hold reaches the disk.</summary>
    <Fact>
    Public Sub Missing_graphics_without_a_graphic_folder_closes_the_log_and_the_lists()
        Dim work = SampleData.NewWorkFolder()
        Directory.Delete(Path.Combine(work, "SNAP"), True)
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 2
                   Ui.CallOn(f1, "Button_Select_Click")
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Missing_Click")
                   Ui.Messages.Clear()
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Start_Click")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Button_Start_Click rtn failed"))
                   Ui.CallOn(My.MyProject.Forms.Form10, "Button_Quit_Click")
                   Ui.CallOn(My.MyProject.Forms.Form7, "Button_Quit_Click")
               End Sub)
        Assert.Contains("***Start Missing Graphic Files", IO.File.ReadAllLines(Path.Combine(work, "DBCHECK.TXT")))
        Assert.StartsWith("""GIS FILENAME""", IO.File.ReadAllText(Path.Combine(work, "GIS", "MISSING.TXT")))
    End Sub

    ''' <summary>A module listed in VERSINFO.TXT but not installed shows no version and is marked
    ''' different, whatever the module read before it showed.</summary>
    <Fact>
    Public Sub Module_versions_mark_a_module_that_is_not_installed()
        Dim work = SampleData.NewWorkFolder()
        IO.File.Copy(GetType(UV925N75.Form1).Assembly.Location, Path.Combine(work, "exe", "UV040N75.EXE"))
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f1, "Button_Select_Click")
                   Dim rows = My.MyProject.Forms.Form3.ListBox1.Items.Cast(Of String)().ToArray()
                   Assert.Contains(rows, Function(r) r.Contains("UV040N75.EXE") AndAlso Not r.EndsWith("Yes"))
                   Assert.Contains(rows, Function(r) r.Contains("UV050N75.EXE") AndAlso r.EndsWith("Yes"))
                   Ui.CallOn(My.MyProject.Forms.Form3, "Button_Quit_Click")
               End Sub)
    End Sub

    ''' <summary>Find Next searches down to the file's last line, and the listing prints it.</summary>
    <Fact>
    Public Sub Fatal_error_file_is_listed_and_Find_reaches_the_last_line()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   Dim f1 = Start()
                   f1.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f1, "Button_Select_Click")
                   Dim f2 = My.MyProject.Forms.Form2
                   Dim lines = IO.File.ReadAllLines(Path.Combine(work, "FATAL.ERR"))
                   Assert.Equal(lines.Length, f2.ListBox1.Items.Count)
                   Ui.CallOn(f2, "FindAndReplaceToolStripMenuItem_Click")
                   My.MyProject.Forms.Form4.cmb_find_what.Text = lines.Last().Substring(lines.Last().Length - 8)
                   f2.ListBox1.SelectedIndex = 0
                   Ui.CallOn(My.MyProject.Forms.Form4, "Button_Find_Next_Click")
                   Assert.Equal(lines.Length - 1, f2.ListBox1.SelectedIndex)
                   f2.PrintDocument1.PrintController = New Drawing.Printing.PreviewPrintController
                   Ui.CallOn(f2, "Button_Print_Click")
                   Assert.Equal(lines.Length + 1, f2.ud)    ' the listing went past the last line
               End Sub)
    End Sub
End Class

End Namespace
