Namespace Global.UV472N75

Public Class P002_Tests
    ''' <summary>
    ''' A fresh work folder whose station block names selfil 3 (every parcel with its sale card,
    ''' card 7), Form1 loaded on it, the assessed value (card 1 item 7) and sale price (card 7
    ''' item 5) chosen, and the report run into a print preview with no error box. Without breaks
    ''' the break table is left empty.
    ''' </summary>
    Private Shared Function Run_Report(breaks As Boolean, Optional sampleRate As Short = 1, Optional atEnd As PrintEventHandler = Nothing) As Form1
        Dim dir = SampleData.NewWorkFolder()
        Dim u011 = Path.Combine(dir, "U011NS70.USR")
        Dim block = File.ReadAllBytes(u011)
        BitConverter.GetBytes(CShort(3)).CopyTo(block, (1 * 50 + 50) * 4 + 20)
        BitConverter.GetBytes(sampleRate).CopyTo(block, (1 * 50 + 50) * 4 + 5)
        File.WriteAllBytes(u011, block)
        If Not breaks Then File.WriteAllBytes(Path.Combine(dir, "U471T001"), New Byte(4) {})
        UV472N75.My.MyProject.Forms.Form2 = Nothing
        UV472N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV472N75.My.MyProject.Forms.Form1
        Ui.Messages.Clear()
        Ui.CallOn(f, "Form1_Load")
        f.lb_srch_item_nr1.SelectedIndex = 6
        f.lb_srch_item_nr2.SelectedIndex = 4
        f.PrintDocument1.PrintController = New PreviewPrintController
        If atEnd IsNot Nothing Then AddHandler f.PrintDocument1.EndPrint, atEnd
        f.Process_Start_Button()
        Assert.Equal({"Print | 0"}, Ui.Messages.ToArray())    ' the print dialog alone, no error box
        Return f
    End Function

    <Fact>
    Public Sub Report_prints_detail_and_statistics_worked_by_hand()
        Ui.Run(Sub()
                   Dim f = Run_Report(False)
                   Assert.Equal(3, CType(f.PrintDocument1.PrintController, PreviewPrintController).GetPreviewPageInfo().Length)
                   Assert.False(File.Exists(f.sales_ratio_temp_pathfile))
                   Assert.False(File.Exists(f.sales_ratio_temp_break_pathfile))
                   Assert.False(File.Exists(f.sales_ratio_chi_pathfile))
                   ' The sales in parcel id order, assessed value / sale price (parcel 6 sold for 0):
                   ' 160,500/152,000 = 1.0559  136,800/144,000 = .95  795,000/710,000 = 1.1197
                   ' 248,400/230,000 = 1.08  109,200/120,000 = .91  198,400/199,900 = .9925
                   ' 400,000/389,500 = 1.0270  498,300/0  1,250,000/1,395,000 = .8961
                   ' 305,000/320,000 = .9531  35,000/40,000 = .875  189,600/168,000 = 1.1286
                   Assert.Equal(11, Ui.FieldOf(f, "SalesInStudy"))
                   ' 6 ratios below the mean and 5 above: the smaller count exceeds the table's 2 for 11
                   Dim normality As Object = " "
                   f.DirectNormalityLookup(11, 6, 5, normality)
                   Assert.Equal("Passed", normality)
                   ' mean 10.9879 / 11; median the 6th of the 11 sorted ratios
                   Assert.Equal(99.89, Math.Round(Ui.FieldOf(f, "MeanRatio") * 100, 2))
                   Assert.Equal(99.25, Math.Round(Ui.FieldOf(f, "Median") * 100, 2))
                   ' As the code keeps it, the unsold parcel stays in the assessed total (4,326,200
                   ' over 3,868,400 of prices); the dispersion takes the 11 sales alone (.827 / 11).
                   Assert.Equal(111.83, Math.Round(Ui.FieldOf(f, "WgtMean"), 2))
                   Assert.Equal(7.57, Math.Round(Ui.FieldOf(f, "MeanStandardDeviation") / Ui.FieldOf(f, "Median") * 100, 2))
                   Assert.Equal(89.32, Math.Round(Ui.FieldOf(f, "MeanRatio") / Ui.FieldOf(f, "WgtMean") * 10000, 2))
               End Sub)
    End Sub

    <Fact>
    Public Sub Report_with_a_sample_rate_prints_the_sampled_parcels()
        Ui.Run(Sub()
                   ' every 11th parcel: 1 and 12; the second takes 11 reads, and the progress bar,
                   ' at 2 of its maximum 12, stops at 12
                   Dim f = Run_Report(False, 11)
                   Assert.Equal(2, Ui.FieldOf(f, "RecordCount"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Break_summary_groups_the_sales_by_neighbourhood()
        Ui.Run(Sub()
                   Dim f = Run_Report(True)
                   Assert.Equal(3, CType(f.PrintDocument1.PrintController, PreviewPrintController).GetPreviewPageInfo().Length)
                   ' groups 0 to 3 printed; group 3 (printed last): parcels 8, 9 and 10 with ratios
                   ' .9531 .875 1.1286; deviations from the median .0781 + 0 + .1754 over 3
                   Assert.Equal(4, Ui.FieldOf(f, "ppcnt"))
                   Assert.Equal(3, Ui.FieldOf(f, "SalesInStudy"))
                   Assert.Equal(529600.0, Ui.FieldOf(f, "BASS"))
                   Assert.Equal(528000.0, Ui.FieldOf(f, "BSP"))
                   Assert.Equal(95.31, Math.Round(Ui.FieldOf(f, "Median") * 100, 2))
                   Assert.Equal(8.45, Math.Round(Ui.FieldOf(f, "CODM") * 100, 2))
               End Sub)
    End Sub

    ''' <summary>
    ''' Runs the report and, at the print's end, while Form1's rank-test work file (channel 16) is
    ''' still open, writes the given ratios (in ratio order) and groups into it through SaveRatio and
    ''' runs Form1's Mann-Whitney (two groups) or Kruskal-Wallis (more) test on them; returns the
    ''' verdict.
    ''' </summary>
    Private Shared Function Rank_Test_Verdict(ratios As Single(), groups As Byte()) As String
        Dim result As Object = " "
        Run_Report(False, atEnd:=Sub(sender As Object, e As PrintEventArgs)
                                     Dim f = UV472N75.My.MyProject.Forms.Form1
                                     Dim n As Object = 0
                                     For i = 0 To ratios.Length - 1
                                         GetType(Form1).GetField("RTO", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, ratios(i))
                                         f.SaveRatio(n, CInt(groups(i)))
                                     Next
                                     If groups.Max() = 2 Then f.MannWhitneyTest(n, result) Else f.KruskalWallisTest(n, CInt(groups.Max()), result)
                                 End Sub)
        Return CStr(result)
    End Function

    <Fact>
    Public Sub Rank_tests_give_a_run_of_equal_ratios_its_average_rank()
        Ui.Run(Sub()
                   ' Mann-Whitney, 3 sales in group 1 and 9 in group 2: ratios .90 .90 .90 share rank 2,
                   ' so group 1 (.90 .90 .95) has Ws = 2 + 2 + 4 = 8, U = 27 + 6 - 8 = 25 and
                   ' 27 - 25 = 2, at the table's critical U of 2 for 3 and 9
                   Assert.Equal("Failed", Rank_Test_Verdict({0.9F, 0.9F, 0.9F, 0.95F, 1.0F, 1.01F, 1.02F, 1.03F, 1.04F, 1.05F, 1.06F, 1.07F},
                                                            {2, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2, 2}))
                   ' Kruskal-Wallis, three groups of 6: ratios 1-3 equal (rank 2), groups in ratio order
                   ' 1 3 3 3 3 3 2 2 2 2 2 2 1 1 3 1 1 1; rank sums 80, 57 and 34,
                   ' H = 12 / (18 * 19) * (80^2 + 57^2 + 34^2) / 6 - 57 = 6.19, above 5.99 for 2 degrees
                   Assert.Equal("Failed", Rank_Test_Verdict({0.9F, 0.9F, 0.9F, 0.91F, 0.92F, 0.93F, 0.94F, 0.95F, 0.96F, 0.97F, 0.98F, 0.99F, 1.0F, 1.01F, 1.02F, 1.03F, 1.04F, 1.05F},
                                                            {1, 3, 3, 3, 3, 3, 2, 2, 2, 2, 2, 2, 1, 1, 3, 1, 1, 1}))
               End Sub)
    End Sub

    <Fact>
    Public Sub Load_shows_the_report_name_and_quit_writes_the_common_block_and_unlocks_the_index()
        Ui.Run(Sub()
                   Dim dir = SampleData.NewWorkFolder()
                   UV472N75.My.MyProject.Forms.Form2 = Nothing
                   UV472N75.My.MyProject.Forms.Form1 = Nothing
                   Dim f = UV472N75.My.MyProject.Forms.Form1
                   Ui.CallOn(f, "Form1_Load")
                   Assert.Equal(1, File.ReadAllBytes(Path.Combine(dir, "U471NX70.USR"))(0))
                   Assert.Equal("Sales Ratio Report Selection = 001 Sales Ratio Study 2005", RTrim(f.gb_sales_ratio_report_selection.Text))
                   Ui.CallOn(f, "Button_Quit_Click")
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(dir, "U471NX70.USR"))(0))
                   Assert.Equal("000", File.ReadAllLines(Path.Combine(dir, "U000N1"))(1))
               End Sub)
    End Sub
End Class

End Namespace
