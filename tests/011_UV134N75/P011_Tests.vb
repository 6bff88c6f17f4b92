Namespace Global.UV134N75

Public Class P011_Tests
    ''' <summary>
    ''' A fresh work folder whose station block asks for report <paramref name="report"/> over the
    ''' first three parcels, and the run screen started as My.Application would start it.
    ''' </summary>
    Private Shared Function Start(report As Short) As Form1
        Dim work = SampleData.NewWorkFolder()
        Ui.Messages.Clear()
        Dim u011 = Path.Combine(work, "U011NS70.USR")
        Dim block = File.ReadAllBytes(u011)
        ' j works out to (50 + 50) * 4 = 400, so BitConverter writes the report number into
        ' indexes 401 and 402 of the block and the Short 3 into indexes 450 and 451.
        Dim j = (1 * 50 + 50) * 4
        BitConverter.GetBytes(report).CopyTo(block, j + 1)
        BitConverter.GetBytes(CShort(3)).CopyTo(block, j + 50)
        File.WriteAllBytes(u011, block)
        ' Setting the My.Forms default instance to Nothing drops the previous Form1, so the next
        ' read constructs a fresh one with no state from an earlier pass.
        UV134N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV134N75.My.MyProject.Forms.Form1
        ' Show raises the form's Load event, which runs its start-up code the way a normal launch
        ' does.
        f.Show()
        Return f
    End Function

    ''' <summary>Runs Start (left button) through a preview and returns the pages that hold any ink.</summary>
    Private Shared Function PrintedPages(f As Form1) As List(Of Image)
        ' A PreviewPrintController keeps each printed page as an image in memory instead of
        ' sending it to a printer.
        Dim preview As New PreviewPrintController
        f.PrintDocument1.PrintController = preview
        ' The controller is set before the click because the handler prints during the click, and
        ' the pages land in the preview only if the controller is already in place.
        Ui.CallOn(f, "Button_Start_Click")
        ' Pages with no ink are dropped, so the tests count only pages that actually carry text.
        Return preview.GetPreviewPageInfo().Select(Function(p) p.Image).Where(Function(i) Not Blank(i)).ToList()
    End Function

    ''' <summary>The page as the report draws it: rows of Courier New 12 at 6 lines an inch.</summary>
    Private Shared Function Expected(page As Image, rows As String()) As Byte()
        ' The reference bitmap takes the page's size so that its byte array lines up with the
        ' printed page's array byte for byte.
        Using ref As New Bitmap(page.Width, page.Height), g = Graphics.FromImage(ref), font As New Font("Courier New", 12)
            g.FillRectangle(Brushes.White, 0, 0, ref.Width, ref.Height)
            For i = 0 To rows.Length - 1
                ' 16.666667 is 100 / 6, so row i starts i sixths of 100 units down; the fourth row
                ' (i = 3) starts at y = 50.
                g.DrawString(rows(i), font, Brushes.Black, 0, CSng(i * 16.666667), New StringFormat())
            Next
            Return Pixels(ref)
        End Using
    End Function

    Private Shared Function Pixels(img As Image) As Byte()
        Using b As New Bitmap(img)
            ' LockBits asks for Format32bppArgb whatever the source format is, so both compared
            ' images come out at four bytes per pixel.
            Dim d = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            ' The upper bound is Stride * Height - 1, so the array holds exactly the locked block,
            ' including any row padding.
            Dim bytes(d.Stride * d.Height - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(d.Scan0, bytes, 0, bytes.Length)
            ' The bits are unlocked before the Using block disposes the bitmap copy.
            b.UnlockBits(d)
            Return bytes
        End Using
    End Function

    Private Shared Function Blank(img As Image) As Boolean
        Dim px = Pixels(img)
        ' Each pixel is stored blue, green, red, alpha, so stepping by 4 reads the blue byte of
        ' every pixel, and a value under 128 counts as ink.
        For i = 0 To px.Length - 1 Step 4
            If px(i) < 128 Then Return False
        Next
        Return True
    End Function

    <Fact>
    Public Sub Report_with_C_D_F_T_E_lines_prints_one_page_per_parcel()
        Ui.Run(Sub()
                   ' Again without the closing E line (entry 8), as a template made in 017 may end.
                   For Each e_line In {True, False}
                       Dim f = Start(1)
                       If Not e_line Then CType(Ui.FieldOf(f, "univers_data"), String())(8) = Nothing
                       Dim pages = PrintedPages(f)
                       ' Each parcel gives its id, its assessed value and twice that value.
                       ' PadLeft(11) right-aligns the figures, so "160,500" gets four leading
                       ' spaces.
                       Dim parcels = {({"01-001-0001", "160,500", "321,000"}), ({"01-001-0002", "136,800", "273,600"}), ({"01-002-0001", "795,000", "1,590,000"})}
                       Assert.Equal(3, pages.Count)
                       For p = 0 To 2
                           Dim rows = {"PARCEL REPORT",
                                       "PARCEL ID          " & parcels(p)(0),
                                       "ASSESSED VALUE     " & parcels(p)(1).PadLeft(11),
                                       "TWICE ASSESSED     " & parcels(p)(2).PadLeft(11)}
                           ' The comparison is pixel for pixel, so any shift in position, font or
                           ' spacing makes it fail.
                           Assert.Equal(Expected(pages(p), rows), Pixels(pages(p)))
                       Next
                   Next
                   ' Start clears Ui.Messages, so this check sees only what was shown during the
                   ' pass without the E line.
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("rtn failed"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Sample_rate_11_over_all_parcels_prints_to_the_last_parcel()
        Ui.Run(Sub()
                   Dim f = Start(1)
                   f.u011_find_nr = 0                           ' all twelve parcels
                   f.u011_sample_rate = 11                      ' parcels 1 and 12
                   ' Two pages with ink show that the sampling reached the twelfth parcel.
                   Assert.Equal(2, PrintedPages(f).Count)
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("rtn failed"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Value_table_line_prints_the_element_of_the_matching_row()
        Ui.Run(Sub()
                   ' The shipped value table 1: a NAME element for each parcel id.
                   Dim f = Start(2)
                   ' The names follow parcel order, which is the order the pages print in.
                   Dim names = {"ADAMS HOUSE", "BAKER HOUSE", "RIVER PLAZA"}
                   Dim pages = PrintedPages(f)
                   Assert.Equal(3, pages.Count)
                   For p = 0 To 2
                       ' Report 2 prints one row per page: PARCEL, three spaces, then the element
                       ' looked up for that parcel id.
                       Assert.Equal(Expected(pages(p), {"PARCEL   " & names(p)}), Pixels(pages(p)))
                   Next
               End Sub)
    End Sub
End Class

End Namespace
