Imports System.Drawing.Printing
Imports UV472N75

Public Class P002_Tests
    ''' <summary>Base record keys and assessed values of the sample parcels in parcel id order.</summary>
    Private Shared ReadOnly Keys As Integer() = {1, 2, 3, 4, 11, 12, 5, 6, 7, 8, 9, 10}
    Private Shared ReadOnly Assessed As Double() = {160500, 136800, 795000, 248400, 109200, 198400, 400000, 498300, 1250000, 305000, 35000, 189600}
    ''' <summary>Assessed value over sale price per parcel; 0 = sold for 0 (02-010-0007).</summary>
    Private Shared ReadOnly Ratios As Double() = {0.9, 1.0, 0.95, 1.05, 1.1, 0.8, 1.0, 0, 1.2, 0.9, 1.0, 0.85}


    ''' <summary>
    ''' A work folder whose SALE.DAT gives every sample parcel one sale (card 7) at the price that
    ''' makes the ratio above, Form1 loaded on it with selfil 1 taking card 7 as well, the assessed
    ''' value (card 1 item 7) and sale price (card 7 item 5) chosen, and the report run into a
    ''' print preview. Without breaks the break table is left empty.
    ''' </summary>
    Private Shared Function Run_Report(breaks As Boolean) As Form1
        Dim dir = SampleData.NewWorkFolder()
        Dim sale = Path.Combine(dir, "SALE.DAT")
        Dim text = File.ReadAllText(sale)
        text = text.Substring(0, text.IndexOf("records" & vbLf) + 8)
        For i = 0 To 11
            Dim price = If(Ratios(i) = 0, 0, Assessed(i) / Ratios(i))
            Dim rec = New Byte() {1, 0, 0, CByte(Keys(i)), 1, 7, 0, 0, 0, 0, 0, 0}.Concat(BitConverter.GetBytes(20050101.0)).Concat(BitConverter.GetBytes(price)).Concat(New Byte(11) {})
            text &= "|" & String.Concat(rec.Select(Function(b) If(b >= 32 AndAlso b <= 126 AndAlso b <> 92, ChrW(b).ToString(), "\" & Hex(b).PadLeft(2, "0"c)))) & "|" & vbLf
        Next
        File.WriteAllText(sale, text)
        If Not breaks Then File.WriteAllBytes(Path.Combine(dir, "U471T001"), New Byte(4) {})
        UV472N75.My.MyProject.Forms.Form2 = Nothing
        UV472N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV472N75.My.MyProject.Forms.Form1
        Ui.CallOn(f, "Form1_Load")
        Mid(f.temp_selfil_line, 106, 1) = Chr(7)
        f.lb_srch_item_nr1.SelectedIndex = 6
        f.lb_srch_item_nr2.SelectedIndex = 4
        f.PrintDocument1.PrintController = New PreviewPrintController
        f.Process_Start_Button()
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
                   Assert.Equal(11, Ui.FieldOf(f, "SalesInStudy"))
                   ' mean 10.75 / 11; median the 6th of the 11 sorted ratios
                   Assert.Equal(97.73, Math.Round(Ui.FieldOf(f, "MeanRatio") * 100, 2))
                   Assert.Equal(100.0, Math.Round(Ui.FieldOf(f, "Median") * 100, 2))
                   ' As the code keeps them, the unsold parcel stays in the assessed total (4,326,200
                   ' over 3,774,433.97 of prices) and its ratio of 0 in the dispersion (1.95 / 12).
                   Assert.Equal(114.62, Math.Round(Ui.FieldOf(f, "WgtMean"), 2))
                   Assert.Equal(16.25, Math.Round(Ui.FieldOf(f, "MeanStandardDeviation") / Ui.FieldOf(f, "Median") * 100, 2))
                   Assert.Equal(85.26, Math.Round(Ui.FieldOf(f, "MeanRatio") / Ui.FieldOf(f, "WgtMean") * 10000, 2))
               End Sub)
    End Sub

    <Fact>
    Public Sub Break_summary_groups_the_sales_by_neighbourhood()
        Ui.Run(Sub()
                   Dim f = Run_Report(True)
                   Assert.Equal(3, CType(f.PrintDocument1.PrintController, PreviewPrintController).GetPreviewPageInfo().Length)
                   ' groups 0 to 3 printed; group 3 (printed last): .90 1.00 .85
                   Assert.Equal(4, Ui.FieldOf(f, "ppcnt"))
                   Assert.Equal(3, Ui.FieldOf(f, "SalesInStudy"))
                   Assert.Equal(529600.0, Ui.FieldOf(f, "BASS"))
                   Assert.Equal(596947.71, Math.Round(Ui.FieldOf(f, "BSP"), 2))
                   Assert.Equal(90.0, Math.Round(Ui.FieldOf(f, "Median") * 100, 2))
                   Assert.Equal(5.0, Math.Round(Ui.FieldOf(f, "CODM") * 100, 2))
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
