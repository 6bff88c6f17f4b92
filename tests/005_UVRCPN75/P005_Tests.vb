Namespace Global.UVRCPN75

Public Class P005_Tests
    ''' <summary>
    ''' Card 2 (LAND) of the sample dictionary laid out as the recap reads it: 127 fields, field 33
    ''' the land use (its byte at 13, segment 2), field 69 the land value (its double at 20), every
    ''' other field one empty character at 30.
    ''' </summary>
    Private Shared Sub Recap_Layout(work As String)
        Dim nc = File.ReadAllBytes(Path.Combine(work, "U020NC70.USR"))
        nc(48 + 16 + 9) = 127
        File.WriteAllBytes(Path.Combine(work, "U020NC70.USR"), nc)
        Dim nf As New List(Of Byte)(File.ReadAllBytes(Path.Combine(work, "U020NF70.USR")))
        Dim na = File.ReadAllBytes(Path.Combine(work, "U020NA70.USR"))
        Dim filler = nf.GetRange(20 * 33, 33).ToArray()
        filler(2) = 1 : filler(3) = 1 : filler(4) = 30 : filler(5) = 0 : filler(9) = 0
        Dim land_use = nf.GetRange(23 * 33, 33).ToArray()
        Dim land_value = nf.GetRange(26 * 33, 33).ToArray()
        Dim first = nf.Count \ 33 + 1
        For field = 1 To 127
            nf.AddRange(If(field = 33, land_use, If(field = 69, land_value, filler)))
            BitConverter.GetBytes(CShort(first + field - 1)).CopyTo(na, 128 + (256 + field - 1) * 2)
        Next
        File.WriteAllBytes(Path.Combine(work, "U020NA70.USR"), na)
        File.WriteAllBytes(Path.Combine(work, "U020NF70.USR"), nf.ToArray())
        File.WriteAllBytes(Path.Combine(work, "u020nf70.usr"), nf.ToArray())
    End Sub

    Private Shared Function Start() As Form1
        Dim work = SampleData.NewWorkFolder()
        Recap_Layout(work)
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
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Assert.True(UVRCPN75.My.MyProject.Forms.Form2.Visible)
                   Ui.CallOn(UVRCPN75.My.MyProject.Forms.Form2, "Button_Continue_Click")
                   Assert.True(f.Visible)
                   Ui.CallOn(f, "Button_Start_Recap_Click")
                   Assert.Equal({"UVRCPN75 | Recap Collection/Sorting Finished"}, Ui.Messages)

                   ' Parcels 3 and 8 each have two land cards of one use, merged into one line.
                   Dim lines = File.ReadAllLines("UVRECAP.S00").Skip(1).ToArray()
                   Dim line = Function(code As String, account As String, owner As String, qty As String, value As String) _
                       "ALND" & LSet(code, 5) & LSet(account, 20) & Space(20) & LSet(owner, 20) & RSet(qty, 10) & RSet(value, 12)
                   Assert.Equal({line("01", "01-002-0001", "3", "2.0", "155,000"),
                                 line("02", "03-021-0002", "10", "1.0", "47,000"),
                                 line("02", "03-020-0001", "8", "2.0", "210,000"),
                                 line("03", "03-020-0004", "9", "1.0", "35,000")}, lines)

                   Print(f, "d")
                   Assert.Equal({"ALND01   ", "ALND02   ", "ALND03   "}, CType(Ui.FieldOf(f, "code_total_code"), String()).Take(3))
                   Assert.Equal({1, 2, 1}, CType(Ui.FieldOf(f, "code_total_count"), Integer()).Take(3))
                   Assert.Equal({155000, 257000, 35000}, CType(Ui.FieldOf(f, "code_total_value"), Integer()).Take(3))

                   Print(f, "s")
                   Assert.Equal({4, 0}, CType(Ui.FieldOf(f, "grand_total_count"), Integer()))
                   Assert.Equal({6.0F, 0.0F}, CType(Ui.FieldOf(f, "grand_total_qty"), Single()))
                   Assert.Equal({447000, 0}, CType(Ui.FieldOf(f, "grand_total_value"), Integer()))
               End Sub)
    End Sub
End Class

End Namespace
