Namespace Global.UV242N75

''' <summary>
''' These tests drive Form1's settings and start, then Form3's run, entirely through handler calls,
''' with dialog answers queued in Ui.Answers and messages collected in Ui.Messages.
''' </summary>
Public Class P010_Tests
    ''' <summary>A fresh work folder with the station's key range set, and Form1 shown as My.Application starts it.</summary>
    Private Shared Function Start(low As String, high As String, Optional work As String = Nothing) As Form1
        ' Tests that patch files before starting pass their own folder, so the patched copy is the
        ' one the form reads.
        If work Is Nothing Then work = SampleData.NewWorkFolder()
        Dim u = Path.Combine(work, "U011NS70.USR")
        Dim b = File.ReadAllBytes(u)
        ' The low and high keys are written as 30-byte zero-padded fields; for example,
        ' "01-002-0001" fills bytes 452 to 462, and bytes 463 to 481 become 0.
        For i = 0 To 29                                  ' station 1's block starts at byte 400
            b(400 + 52 + i) = If(i < low.Length, CByte(AscW(low(i))), CByte(0))
            b(400 + 82 + i) = If(i < high.Length, CByte(AscW(high(i))), CByte(0))
        Next
        File.WriteAllBytes(u, b)
        ' All four default forms are cleared, so each one is rebuilt for this test and none
        ' carries state from an earlier one.
        UV242N75.My.MyProject.Forms.Form2 = Nothing
        UV242N75.My.MyProject.Forms.Form3 = Nothing
        UV242N75.My.MyProject.Forms.Form4 = Nothing
        UV242N75.My.MyProject.Forms.Form1 = Nothing
        ' The log and the queued answers are emptied, so assertions see only this run's messages
        ' and dialogs take only this run's answers.
        Ui.Messages.Clear()
        Ui.Answers.Clear()
        Dim f = UV242N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>Runs the two subjects on screen, continuous after the first; returns each parcel's screen.</summary>
    Private Shared Function RunOnScreen(work As String) As List(Of String())
        Dim f = Start("01-002-0001", "01-002-0003", work)
        Ui.CallOn(f, "Button_Start_Click")
        Dim r = UV242N75.My.MyProject.Forms.Form3
        Dim screens As New List(Of String())
        AddHandler r.txt_line_24.TextChanged,
            Sub()
                Dim lines = CType(Ui.FieldOf(r, "disp_line"), String())
                If lines(24).Contains("Searched") And Not lines(24).Contains("Searching") Then screens.Add(CType(lines.Clone(), String()))
            End Sub
        ' The answers are queued before Pause is clicked, because the dialogs the run shows take
        ' them in order.
        Ui.Answers.Enqueue(DialogResult.OK)        ' Click OK to Continue
        Ui.Answers.Enqueue(DialogResult.Yes)       ' continuous after the first parcel
        Ui.CallOn(r, "Button_Pause_Click")
        Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
        ' The key range covers two subjects, so exactly two finished screens are expected.
        Assert.Equal(2, screens.Count)
        Ui.CallOn(r, "Button_Quit_Click")
        f.Close()
        Return screens
    End Function

    <Fact>
    Public Sub Without_groups_the_run_searches_the_whole_sales_set()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   Dim table = File.ReadAllBytes(Path.Combine(work, "U241N001.USR"))
                   table(4 * 429 + 3) = 0                       ' no neighbourhood group card
                   File.WriteAllBytes(Path.Combine(work, "U241N001.USR"), table)
                   Dim screens = RunOnScreen(work)
                   ' Without a group card, the comps come from every neighbourhood group,
                   ' including 02- and 03- parcels.
                   Assert.Equal("Parcel ID:  01-002-0001   02-010-0007   02-010-0005   02-011-0002   03-020-0004", screens(0)(3).TrimEnd())
                   Assert.Equal("Parcel ID:  01-002-0003   02-010-0005   02-010-0007   03-020-0004   03-020-0001", screens(1)(3).TrimEnd())
                   Assert.Contains("Searched File", screens(1)(24))
               End Sub)
    End Sub

    ''' <summary>
    ''' Table 1 and its sales set (data/U241N001.*, made by 001_UV241N75): acres (weight 10, 20,000 an
    ''' acre) and building value (weight 0.001), Minkowski 2, distance 999; sale price is the
    ''' assessed value, MRA value the land value, groups by land cards. Hand figures for the subjects
    ''' 01-002-0001 (2.1 ac, 640,000, MRA 155,000) and 01-002-0003 (0.6 ac, 187,400, MRA 61,000):
    ''' distance = sqrt((10 * acres diff)^2 + (0.001 * value diff)^2); adjusted price = sale +
    ''' (subject MRA - comp MRA) + 20,000 * acres diff, floored at 0; market estimate = median of
    ''' MRA, weighted estimate and the non-zero adjusted prices within 999.
    ''' </summary>
    <Fact>
    Public Sub Screen_run_over_two_subjects_picks_the_nearest_sales_and_estimates()
        Ui.Run(Sub()
                   Dim screens = RunOnScreen(SampleData.NewWorkFolder())

                   Dim first = screens(0)
                   Assert.Equal("Parcel ID:  01-002-0001   02-010-0007   02-010-0005   02-011-0002   03-020-0004", first(3).TrimEnd())
                   ' Skip(2) drops the row's two-word label, leaving one figure for each of the
                   ' four comps listed in row 3.
                   Assert.Equal({"234", "328", "490", "648"}, first(15).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Skip(2).ToArray())
                   ' Skip(3) drops a three-word label. The last comp's 0 is the floor. The market
                   ' estimate is the median of 155,000, 488,000, 574,800, 583,400 and 1,252,000,
                   ' which is 574,800.
                   Assert.Equal({"574,800", "488,000", "1,252,000", "0"}, first(18).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Skip(3).ToArray())
                   Assert.Contains("Wtd Estimate:    583,400", first(20))
                   Assert.Contains("Mkt Estimate:    574,800", first(21))
                   Assert.Contains("5th Comp. ID: 03-020-0001", first(22))

                   Dim second = screens(1)
                   Assert.Equal("Parcel ID:  01-002-0003   02-010-0005   02-010-0007   03-020-0004   03-020-0001", second(3).TrimEnd())
                   Assert.Equal({"364,000", "450,800", "0", "0"}, second(18).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Skip(3).ToArray())
                   Assert.Contains("Wtd Estimate:    374,200", second(20))
                   Assert.Contains("Mkt Estimate:    374,200", second(21))
                   Assert.Contains("5th Comp. ID: 02-011-0002", second(22))
               End Sub)
    End Sub

    <Fact>
    Public Sub Settings_show_the_table_lines_with_their_formats()
        Ui.Run(Sub()
                   Dim f = Start("01-002-0001", "01-002-0003")
                   ' There is one list line per table factor: acres first, then building value,
                   ' each shown with its format mask.
                   Assert.Equal(2, f.ListBox1.Items.Count)
                   Assert.Contains("Total Acres", f.ListBox1.Items(0).ToString())
                   Assert.Contains("####.##", f.ListBox1.Items(0).ToString())
                   Assert.Contains("###,###,###", f.ListBox1.Items(1).ToString())
                   Assert.Contains(" 4   Nbhd Group       1-011", f.ListBox3.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                   Assert.True(f.rb_output_screen.Checked And f.rb_output_fmt1.Checked)
                   Assert.Equal("Selfil Selection = 001 All Parcels", f.gb_selfil_selection.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Printer_run_prints_a_page_a_subject()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   Dim table = File.ReadAllBytes(Path.Combine(work, "U241N001.USR"))
                   table(4 * 429 + 12) = 4                      ' output device: printer, format 1
                   File.WriteAllBytes(Path.Combine(work, "U241N001.USR"), table)
                   Dim f = Start("01-002-0001", "01-002-0003", work)
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   ' A PreviewPrintController keeps pages in memory instead of printing them, so
                   ' GetPreviewPageInfo returning two entries means one page for each of the two
                   ' subjects.
                   Dim preview As New System.Drawing.Printing.PreviewPrintController
                   r.PrintDocument1.PrintController = preview
                   Ui.CallOn(r, "Button_Pause_Click")
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.Equal(2, preview.GetPreviewPageInfo().Length)
                   Ui.CallOn(r, "Button_Quit_Click")
                   f.Close()
               End Sub)
    End Sub

    ''' <summary>The bytes of the BASE.DAT record (stand-in text format) whose parcel ID is id.</summary>
    Private Shared Function BaseRecord(work As String, id As String) As Byte()
        ' Code page 28591 (ISO-8859-1) maps bytes 0 to 255 to the same character codes, so AscW
        ' gives back each raw byte.
        Dim line = File.ReadAllLines(Path.Combine(work, "BASE.DAT"), Text.Encoding.GetEncoding(28591)).First(Function(l) l.Contains(id))
        Dim bytes As New List(Of Byte)
        Dim i = 1
        ' The index starts at 1 and stops before the last character, dropping the delimiter at
        ' each end; "\" followed by two hex digits becomes one byte, so "\03" gives 3.
        While i < line.Length - 1
            If line(i) = "\"c Then
                bytes.Add(Convert.ToByte(line.Substring(i + 1, 2), 16)) : i += 3
            Else
                bytes.Add(CByte(AscW(line(i)))) : i += 1
            End If
        End While
        Return bytes.ToArray()
    End Function

    ''' <summary>Runs selfil 2 (read/write, cards 1 and 3) from low to high in continuous mode.</summary>
    Private Shared Function RunReadWriteSelfil(low As String, high As String, work As String) As Form1
        Dim u = File.ReadAllBytes(Path.Combine(work, "U011NS70.USR"))
        u(400 + 20) = 2                   ' current selfil 2: read/write, cards 1 and 3
        File.WriteAllBytes(Path.Combine(work, "U011NS70.USR"), u)
        Dim f = Start(low, high, work)
        Ui.CallOn(f, "Button_Start_Click")
        ' These are the same answers as the screen run: OK to continue, then Yes for continuous
        ' mode.
        Ui.Answers.Enqueue(DialogResult.OK)
        Ui.Answers.Enqueue(DialogResult.Yes)
        Ui.CallOn(UV242N75.My.MyProject.Forms.Form3, "Button_Pause_Click")
        Return f
    End Function

    <Fact>
    Public Sub Read_write_selfil_writes_the_estimates_back_to_the_parcels()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   ' 01-003-0010 and 01-003-0012 are in the range, but assessed under the selfil's 200,000
                   Dim excluded = Function() {"01-003-0010", "01-003-0012"}.Select(Function(id) BaseRecord(work, id)).ToArray()
                   Dim before = excluded()
                   Dim f = RunReadWriteSelfil("01-002-0001", "01-003-0012", work)
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.Equal(before, excluded())
                   ' market estimate into land value (1-8), weighted estimate into building value (1-9)
                   Dim first = BaseRecord(work, "01-002-0001")
                   ' Two adjacent 8-byte doubles at offsets 96 and 104 hold the same estimates the
                   ' screen run shows for this subject, 574,800 and 583,400.
                   Assert.Equal({574800.0, 583400.0}, {BitConverter.ToDouble(first, 96), BitConverter.ToDouble(first, 104)})
                   Dim second = BaseRecord(work, "01-002-0003")
                   Assert.Equal({374200.0, 374200.0}, {BitConverter.ToDouble(second, 96), BitConverter.ToDouble(second, 104)})
                   Ui.CallOn(r, "Button_Quit_Click")
                   ' Quitting the run window leaves the settings form on screen.
                   Assert.True(f.Visible)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Read_write_run_stops_when_the_selfil_aborts()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   ' its criterion becomes card 3 item 6 (year built) > 0, and 01-002-0001 has no card 3
                   Dim sel = File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))
                   Array.Copy(New Byte() {3, 6, 3, 0, AscW("0"c), 0, 0, 0, 0, 0}, 0, sel, &H26E + 135, 10)
                   File.WriteAllBytes(Path.Combine(work, "U095NX70.USR"), sel)
                   Dim before = BaseRecord(work, "01-002-0003")
                   Dim f = RunReadWriteSelfil("01-001-0001", "01-002-0003", work)
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   ' Exactly one such message is expected, so the run reports the abort once and
                   ' does not continue.
                   Assert.Single(Ui.Messages, Function(m) m.Contains("no data for that card"))
                   ' the run ends at the parcel the selfil stopped on, and 01-002-0003 after it is left as it was
                   Assert.Equal(before, BaseRecord(work, "01-002-0003"))
                   Ui.CallOn(r, "Button_Quit_Click")
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Market_estimate_with_MRA_off_ignores_the_last_parcels_first_slot()
        Ui.Run(Sub()
                   ' A fresh Form3 is built without starting a run, and compmkt is fed hand-set
                   ' arrays, with private fields set by reflection.
                   UV242N75.My.MyProject.Forms.Form3 = Nothing
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   Dim setField = Sub(name As String, value As Object) r.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(r, value)
                   r.PARM(3) = " 0" : r.PARM(10) = "  0"         ' no MRA value
                   r.PARM(6) = " 1" : r.PARM(13) = "  9"         ' weighted estimate on
                   setField("MaxDist", 999.0F)
                   setField("WGT_ESTIM", 250.0F)
                   setField("Init", -1)
                   ' A stale nonzero MARKET(1) must not enter the median while MRA is off.
                   r.MARKET(1) = 999999                          ' left from the parcel before
                   ' Comps 1 to 3 have adjusted sales of 100, 200 and 300, and comps 4 and 5 have
                   ' 0; all sit at distance 10, inside MaxDist 999.
                   For a = 1 To 5
                       r.ADJ_SALE(a) = If(a <= 3, a * 100, 0)
                       r.S_DIST(a) = 10
                   Next
                   r.compmkt()
                   ' 100, 200, 250 (weighted) and 300: the mean of the middle two
                   Assert.Equal(225.0F, CSng(Ui.FieldOf(r, "MKT_ESTIM")))
               End Sub)
    End Sub

    <Fact>
    Public Sub Market_estimate_with_a_zero_MRA_value_takes_the_median_of_the_sales()
        Ui.Run(Sub()
                   UV242N75.My.MyProject.Forms.Form3 = Nothing
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   Dim setField = Sub(name As String, value As Object) r.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(r, value)
                   r.PARM(3) = " 1" : r.PARM(10) = "  8"         ' MRA value on, the subject's is 0
                   r.PARMV(0, 2) = 0
                   setField("MaxDist", 999.0F)
                   ' The two zero adjusted sales are left out, so only three values remain.
                   For a = 1 To 5
                       r.ADJ_SALE(a) = If(a <= 3, a * 100, 0)
                       r.S_DIST(a) = 10
                   Next
                   r.compmkt()
                   ' 100, 200 and 300: the middle one
                   Assert.Equal(200.0F, CSng(Ui.FieldOf(r, "MKT_ESTIM")))
               End Sub)
    End Sub

    <Fact>
    Public Sub Screen_format_2_keeps_its_factor_rows_above_the_distance_row()
        Ui.Run(Sub()
                   UV242N75.My.MyProject.Forms.Form3 = Nothing
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   For a = 1 To 7                                ' seven text factors, all shown
                       r.C_CARD(a) = "1" : r.C_TYPE(a) = 1 : r.ScrnFac(a) = -1
                       r.C_FNAM(a) = "Factor " & a : r.S_FAC(a) = "S" & a
                   Next
                   For b = 1 To 10
                       r.S_DIST(b) = 10000000000.0F
                   Next
                   Dim row10 As New List(Of String)
                   ' Every text that row 10 takes during the draw is recorded, so a factor row
                   ' written there and later overwritten is still caught.
                   AddHandler r.txt_line_10.TextChanged, Sub() row10.Add(r.txt_line_10.Text)
                   r.dispdata2()
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.DoesNotContain(row10, Function(t) t.StartsWith("Factor"))
                   ' Factors fill the rows down to index 9, ending with Factor 5, and index 10
                   ' keeps the distance row.
                   Assert.StartsWith("Factor 5", r.disp_line(9))
                   Assert.StartsWith("Comp. Distance:", r.disp_line(10))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_comps_empty_picklist_value_gets_a_distance_and_no_adjustment()
        Ui.Run(Sub()
                   UV242N75.My.MyProject.Forms.Form3 = Nothing
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   Dim setField = Sub(name As String, value As Object) r.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(r, value)
                   r.PARM(22) = "1"                              ' Minkowski 1
                   r.C_CARD(1) = "1" : r.C_TYPE(1) = 7           ' a picklist factor
                   r.SelTyp(1) = 1 : r.SELWGT(1) = "10"
                   r.AdjTyp(1) = 1 : r.ADJUS(1) = "100"
                   r.S_FAC(1) = "B"                              ' subject "B", the comp has none
                   r.FF(1) = "" : r.C_FAC(1, 1) = ""
                   ' TDIST starts at 5 to show that compdist restarts the sum for each sale
                   ' instead of adding to it.
                   setField("TDIST", 5.0F)                       ' left from the sale before
                   r.compdist()
                   ' The 66 matches the character code of "B", and the comp's empty value counts
                   ' as 0, so with weight 10 the result is 660 and not 665.
                   Assert.Equal(660.0F, CSng(Ui.FieldOf(r, "TDIST")))   ' 10 * (66 - 0)
                   ' No adjustment is made when the comp has no value, even though the adjustment
                   ' rate is 100.
                   Assert.Equal(0, CInt(r.AdjustCalc(1, 1)))
               End Sub)
    End Sub
End Class

End Namespace
