Imports System.Windows.Forms
Imports UV242N75

Public Class P010_Tests
    ''' <summary>A fresh work folder with the station's key range set, and Form1 shown as My.Application starts it.</summary>
    Private Shared Function Start(low As String, high As String) As Form1
        Dim work = SampleData.NewWorkFolder()
        Dim u = Path.Combine(work, "U011NS70.USR")
        Dim b = File.ReadAllBytes(u)
        For i = 0 To 29                                  ' station 1's block starts at byte 400
            b(400 + 52 + i) = If(i < low.Length, CByte(AscW(low(i))), CByte(0))
            b(400 + 82 + i) = If(i < high.Length, CByte(AscW(high(i))), CByte(0))
        Next
        File.WriteAllBytes(u, b)
        UV242N75.My.MyProject.Forms.Form2 = Nothing
        UV242N75.My.MyProject.Forms.Form3 = Nothing
        UV242N75.My.MyProject.Forms.Form4 = Nothing
        UV242N75.My.MyProject.Forms.Form1 = Nothing
        Ui.Messages.Clear()
        Ui.Answers.Clear()
        Dim f = UV242N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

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
                   Dim f = Start("01-002-0001", "01-002-0003")
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV242N75.My.MyProject.Forms.Form3
                   Dim screens As New List(Of String())
                   AddHandler r.txt_line_24.TextChanged,
                       Sub()
                           Dim lines = CType(Ui.FieldOf(r, "disp_line"), String())
                           If lines(24).Contains("Searched") Then screens.Add(CType(lines.Clone(), String()))
                       End Sub
                   Ui.Answers.Enqueue(DialogResult.OK)        ' Click OK to Continue
                   Ui.Answers.Enqueue(DialogResult.Yes)       ' continuous after the first parcel
                   Ui.CallOn(r, "Button_Pause_Click")
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.Equal(2, screens.Count)

                   Dim first = screens(0)
                   Assert.Equal("Parcel ID:  01-002-0001   02-010-0007   02-010-0005   02-011-0002   03-020-0004", first(3).TrimEnd())
                   Assert.Equal({"234", "328", "490", "648"}, first(15).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Skip(2).ToArray())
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
End Class
