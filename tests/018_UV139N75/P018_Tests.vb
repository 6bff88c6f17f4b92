Namespace Global.UV139N75

''' <summary>
''' Each test builds its own work folder and fresh default forms through Start, so no form instance
''' carries over between tests; all form work runs inside Ui.Run.
''' </summary>
Public Class P018_Tests
    ''' <summary>
    ''' A fresh work folder whose station block takes the first five parcels of selfil 1 (read-only
    ''' as shipped, read/write when asked), comparison table 1 set through Form2 (land value against
    ''' building value, difference stored in the assessed value) and Form4 opened by Run.
    ''' </summary>
    Private Shared Function Start(readWrite As Boolean) As Form4
        Dim work = SampleData.NewWorkFolder()
        Dim u011 = Path.Combine(work, "U011NS70.USR")
        Dim block = File.ReadAllBytes(u011)
        ' Writes the Short 5 as two bytes at offset 450, that is (1 * 50 + 50) * 4 + 50; the block
        ' is read whole, patched and written back, so every other byte stays as shipped.
        BitConverter.GetBytes(CShort(5)).CopyTo(block, (1 * 50 + 50) * 4 + 50)
        File.WriteAllBytes(u011, block)
        If readWrite Then
            Dim selfils = File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))
            ' Sets the byte at offset 615 (3 + 306 + 4 + 302) of the selfil file to 1, only in the
            ' read/write case.
            selfils(3 + 306 + 4 + 302) = 1
            File.WriteAllBytes(Path.Combine(work, "U095NX70.USR"), selfils)
        End If
        ' Clearing the default instances makes the next read of each My.Forms property build a new
        ' form; Form1 is read only after all three are cleared.
        UV139N75.My.MyProject.Forms.Form4 = Nothing
        UV139N75.My.MyProject.Forms.Form2 = Nothing
        UV139N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV139N75.My.MyProject.Forms.Form1
        f.Show()
        Ui.CallOn(f, "Button_Add_Click")
        f.txt_add_table_nr.Text = "1"
        f.txt_add_table_description.Text = "LAND AGAINST BUILDING"
        f.Process_Add_Table()
        Dim s = UV139N75.My.MyProject.Forms.Form2
        ' Each card/item pair picks a field: the id from item 2, factor 1 from item 8, factor 2
        ' from item 9, and the difference stored into item 7.
        s.num_id_card.Value = 1 : s.num_id_item.Value = 2
        s.num_factor1_card.Value = 1 : s.num_factor1_item.Value = 8
        s.num_factor2_card.Value = 1 : s.num_factor2_item.Value = 9
        s.num_diff_card.Value = 1 : s.num_diff_item.Value = 7
        ' With the five differences in the first test, 4, 2 and 1 parcels reach the absolute
        ' breaks 50000, 100000 and 400000; 5, 4 and 4 percentages reach 50, 90 and 100.
        s.num_ab1.Value = 50000 : s.num_ab2.Value = 100000 : s.num_ab3.Value = 400000
        s.num_pb1.Value = 50 : s.num_pb2.Value = 90 : s.num_pb3.Value = 100
        s.num_print_pct.Value = 100
        Ui.CallOn(s, "Button_Save_Click")
        Ui.CallOn(s, "Button_Quit_Click")
        Ui.CallOn(f, "Button_Run_Click")
        Dim r = UV139N75.My.MyProject.Forms.Form4
        ' A preview controller renders pages in memory, so Start runs the report with no printer.
        r.PrintDocument1.PrintController = New PreviewPrintController
        Ui.CallOn(r, "Button_Start_Click")
        Return r
    End Function

    ''' <summary>What the summary draws (or the rows given) on a blank page, as pixels.</summary>
    Private Shared Function Page(r As Form4, Optional rows As String() = Nothing) As Byte()
        ' An 850 by 1100 white bitmap stands in for the page, with the same top-left margin at
        ' 50,50 for the real summary and for the expected rows.
        Using bmp As New Bitmap(850, 1100), g = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, 850, 1100)
            If rows Is Nothing Then
                r.Print_Statistical_Summary(New PrintPageEventArgs(g, New Rectangle(50, 50, 750, 1000), New Rectangle(0, 0, 850, 1100), Nothing), 0, 0, 50, 50, Nothing)
            Else
                ' Using the form's own printFont keeps glyphs and line height identical, so a
                ' correct summary matches pixel for pixel.
                Dim font = CType(Ui.FieldOf(r, "printFont"), Font)
                For i = 0 To rows.Length - 1
                    ' Rows sit two line heights apart from the top margin; any change in text,
                    ' spacing or font makes the arrays differ.
                    g.DrawString(rows(i), font, Brushes.Black, 50, 50 + 2 * i * font.GetHeight(g), New StringFormat)
                Next
            End If
            ' Copying Stride * Height bytes of 32bpp ARGB gives a plain array that Assert.Equal
            ' compares element by element; the bits are unlocked before the bitmap is disposed.
            Dim d = bmp.LockBits(New Rectangle(0, 0, 850, 1100), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim bytes(d.Stride * d.Height - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(d.Scan0, bytes, 0, bytes.Length)
            bmp.UnlockBits(d)
            Return bytes
        End Using
    End Function

    <Fact>
    Public Sub Five_parcels_give_the_hand_calculated_summary_and_a_read_only_selfil_writes_nothing()
        Ui.Run(Sub()
                   Dim before = File.ReadAllBytes(Path.Combine(SampleData.RepoRoot(), "data", "BASE.DAT"))
                   Dim r = Start(False)
                   ' Land 42000 40500 155000 61000 38000, building 118500 96300 640000 187400 71200:
                   ' differences 76500 55800 485000 126400 33200, percentages 182.14 137.78 312.90
                   ' 207.21 87.37. The statistics are Singles, printed to their 7 significant digits.
                   Dim v = Function(label As String, value As String) LSet(label, 60) & RSet(value, 14)
                   ' Worked numbers: 76500 / 42000 = 182.14 %, the difference mean is 776900 / 5 =
                   ' 155380, and the t-value is 155380 / (187453.6 / √5) ≈ 1.85 with 5 − 1 = 4
                   ' degrees of freedom.
                   Dim rows = {"STATISTICAL SUMMARY", v("Total Number of Cases", "5"),
                               v("Number of Valid Cases for Calculating Absolute   Difference", "5"),
                               v("Number of Valid Cases for Calculating Percentage Difference", "5"),
                               v("Mean of Comparison Factor #1 ", "67,300.00"), v("Standard Deviation of Comparison Factor #1 ", "49,869.33"),
                               v("Mean of Comparison Factor #2 ", "222,680.00"), v("Standard deviation of Comparison Factor #2 ", "237,261.60"),
                               v("Mean of Absolute Difference ", "155,380.00"), v("Standard Deviation of Absolute Difference ", "187,453.60"),
                               v("Mean of Absolute Percentage Difference ", "185.48"), v("Standard Deviation of Percentage Difference ", "84.59"),
                               v("Number of Absolute Highlights  -  1", "4"), v("Number of Absolute Highlights  -  2", "2"),
                               v("Number of Absolute Highlights  -  3", "1"), v("Number of Absolute Percentage Highlights  -  1", "5"),
                               v("Number of Absolute Percentage Highlights  -  2", "4"), v("Number of Absolute Percentage Highlights  -  3", "4"),
                               v("Absolute t - Value for Absolute Difference ", "1.85"), v("Degrees of Freedom ", "4")}
                   Assert.Equal(Page(r, rows), Page(r))
                   ' Four parcels reach the 100 % print percentage.
                   Assert.Equal(4.0F, CSng(Ui.FieldOf(r, "PctPrintCount")))
                   ' Closing the file handle makes everything written reach BASE.DAT before it is
                   ' read back.
                   UV139N75.My.MyProject.Forms.Form1.rtn.Btrieve_Close(0, 0)
                   Assert.Equal(before, File.ReadAllBytes("BASE.DAT"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Read_write_selfil_stores_the_difference()
        Ui.Run(Sub()
                   Start(True)
                   UV139N75.My.MyProject.Forms.Form1.rtn.Btrieve_Close(0, 0)
                   ' Code page 28591 maps each byte 0-255 to the character of the same code, so
                   ' the text turns back into the original bytes.
                   Dim text = File.ReadAllText("BASE.DAT", System.Text.Encoding.GetEncoding(28591))
                   Dim record = text.Split({vbLf}, StringSplitOptions.None).First(Function(l) l.Contains("01-001-0001"))
                   ' Records are wrapped in pipes and write some bytes as a backslash and two hex
                   ' digits; each such escape becomes the character with that code.
                   Dim raw = System.Text.RegularExpressions.Regex.Replace(record.Trim("|"c), "\\([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
                   Dim bytes = raw.Select(Function(c) CByte(AscW(c))).ToArray()
                   ' The Double at offset 88 holds 76500, the first parcel's building value 118500
                   ' minus its land value 42000.
                   Assert.Equal(76500.0, BitConverter.ToDouble(bytes, 88))
               End Sub)
    End Sub
End Class

End Namespace
