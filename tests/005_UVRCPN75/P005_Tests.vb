Namespace Global.UVRCPN75

''' <summary>
''' The tests run the UVRCPN75 recap, which collects, merges and sorts value lines into UVRECAP.S00,
''' and then check the code report ("d") and summary report ("s") totals through private fields.
''' </summary>
Public Class P005_Tests
    Private Shared Function Start() As Form1
        SampleData.NewWorkFolder()
        UVRCPN75.My.MyProject.Forms.Form2 = Nothing
        UVRCPN75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UVRCPN75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>Pages go to a bitmap: PrintDocument.Print raises its events as with a printer.</summary>
    Private Class BitmapController
        Inherits PrintController
        Private ReadOnly sheet As New Bitmap(850, 1100)
        Public Overrides Function OnStartPage(document As PrintDocument, e As PrintPageEventArgs) As Graphics
            Return Graphics.FromImage(sheet)
        End Function
    End Class

    ''' <summary>
    ''' Both private fields are set by reflection before printing, and pages go to a bitmap so that
    ''' only the report totals matter.
    ''' </summary>
    Private Shared Sub Print(f As Form1, which As String)
        f.GetType().GetField("which_to_print", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, which)
        f.GetType().GetField("printFont", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, New Font("Courier New", 7))
        f.PrintDocument1.PrintController = New BitmapController
        f.PrintDocument1.Print()
    End Sub

    <Fact>
    Public Sub Recap_merges_sorts_saves_and_both_reports_total_it()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.Messages.Clear()
                   ' The first Start click shows Form2; once Continue returns to Form1, the second
                   ' click runs the recap.
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Assert.True(UVRCPN75.My.MyProject.Forms.Form2.Visible)
                   Ui.CallOn(UVRCPN75.My.MyProject.Forms.Form2, "Button_Continue_Click")
                   Assert.True(f.Visible)
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Assert.Equal({"UVRCPN75 | Recap Collection/Sorting Finished"}, Ui.Messages)

                   ' Parcel 8's two adjacent tillable lines (100,000 and 50,000) are merged into one;
                   ' map/block/lot is BASE item 26, the owner column BASE item 3 (the PPN).
                   Dim lines = File.ReadAllLines("UVRECAP.S00").Skip(1).ToArray()
                   ' line turns a compact spec into the expected fixed-width record: "ALND01
                   ' 01-001-0001 1 1.0 42,000" gives the code left in 9, the id left in 20, "M01
                   ' B001 L0001" right in 20, the owner "1" left in 20, "1.0" right in 10 and
                   ' "42,000" right in 12.
                   Dim line = Function(l As String)
                                  Dim p = l.Split(" "c), a = p(1).Split("-"c)
                                  Return LSet(p(0), 9) & LSet(p(1), 20) & RSet("M" & a(0) & " B" & a(1) & " L" & a(2), 20) & LSet(p(2), 20) & RSet(p(3), 10) & RSet(p(4), 12)
                              End Function
                   ' 53 records are expected, which matches the grand counts 17 + 36 further on.
                   Assert.Equal(53, lines.Length)
                   ' The order is by code, then by the owner column as text, so within ALND01 the
                   ' owners run 1, 10, 11, 12, 2.
                   Assert.Equal({"ALND01 01-001-0001 1 1.0 42,000", "ALND01 03-021-0002 10 1.0 35,000", "ALND01 01-003-0010 11 1.0 38,000",
                                 "ALND01 01-003-0012 12 1.0 39,500", "ALND01 01-001-0002 2 1.0 40,500", "ALND01 01-002-0003 4 1.0 61,000",
                                 "ALND01 02-010-0005 5 1.0 88,000", "ALND01 02-010-0007 6 1.0 92,500", "ALND01 02-011-0002 7 1.0 100,000",
                                 "ALND01 03-020-0001 8 1.0 30,000", "ALND02 03-021-0002 10 1.0 12,000", "ALND02 02-011-0002 7 1.0 20,000",
                                 "ALND03 01-002-0001 3 1.0 120,000", "ALND03 01-002-0001 3 1.0 35,000", "ALND04 03-020-0001 8 2.0 150,000",
                                 "ALND05 03-020-0001 8 1.0 30,000", "ALND05 03-020-0004 9 1.0 35,000", "BLDG101 01-001-0001 1 1.0 118,500"}.Select(line), lines.Take(18))
                   Assert.Equal(line("BLDGR010 02-010-0007 6 1.0 18,500"), lines(35))

                   Print(f, "d")
                   ' The code totals match the sorted lines; for example, ALND01 has 10 lines
                   ' summing to 566,500, and ALND04 has one line of 150,000.
                   Assert.Equal({"ALND01   ", "ALND02   ", "ALND03   ", "ALND04   ", "ALND05   ", "BLDG101  "}, CType(Ui.FieldOf(f, "code_total_code"), String()).Take(6))
                   Assert.Equal({10, 2, 2, 1, 2, 10}, CType(Ui.FieldOf(f, "code_total_count"), Integer()).Take(6))
                   Assert.Equal({566500, 32000, 155000, 150000, 65000, 2717700}, CType(Ui.FieldOf(f, "code_total_value"), Integer()).Take(6))
                   Assert.Equal({"Homesite", "Excess Acres", "Commercial", "Tillable", "Woodland", "DWELLING"}, CType(Ui.FieldOf(f, "code_total_cat"), String()).Take(6).Select(Function(c) RTrim(c)))

                   Print(f, "s")
                   ' The first group holds the five ALND codes: counts 10+2+2+1+2 = 17, values
                   ' 566,500+32,000+155,000+150,000+65,000 = 968,500, and a quantity of 18 because
                   ' ALND04's line carries 2.0 and the other sixteen 1.0.
                   Assert.Equal({17, 36}, CType(Ui.FieldOf(f, "grand_total_count"), Integer()))
                   Assert.Equal({18.0F, 21.0F}, CType(Ui.FieldOf(f, "grand_total_qty"), Single()))
                   Assert.Equal({968500, 3426200}, CType(Ui.FieldOf(f, "grand_total_value"), Integer()))
               End Sub)
    End Sub

    <Fact>
    Public Sub Quit_while_collecting_saves_no_sorted_recap()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Ui.CallOn(UVRCPN75.My.MyProject.Forms.Form2, "Button_Continue_Click")
                   ' The click reaches Quit at the run's first DoEvents, once "Collecting Data" shows.
                   f.BeginInvoke(New Action(Sub() Ui.CallOn(f, "Button_Quit_Click")))
                   Ui.Messages.Clear()
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Assert.False(File.Exists("UVRECAP.S00"))
                   ' An aborted run writes no UVRECAP.S00 and reports the abort twice.
                   Assert.Equal({"UVRCPN75 | Recap Aborted", "UVRCPN75 | Recap Aborted"}, Ui.Messages)
               End Sub)
    End Sub
End Class

End Namespace
