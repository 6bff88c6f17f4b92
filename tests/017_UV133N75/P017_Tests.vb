Namespace Global.UV133N75

Public Class P017_Tests
    ''' <summary>A fresh work folder and Form1 loaded as My.Application would start it.</summary>
    Private Shared Function Start() As Form1
        ' Only the folder is made here; Reload builds the form.
        SampleData.NewWorkFolder()
        Ui.Messages.Clear()
        Return Reload()
    End Function

    ''' <summary>Form1 made again in the same work folder (the index lock released first).</summary>
    Private Shared Function Reload() As Form1
        ' The backing field is tested so that the accessor does not build a form only to unlock
        ' it; unlocking first frees the index for the new Form1.
        If UV133N75.My.MyProject.Forms.m_Form1 IsNot Nothing Then
            UV133N75.My.MyProject.Forms.Form1.Unlock_univers_index_Index()
            UV133N75.My.MyProject.Forms.Form1.Hide()
        End If
        ' All dialogs are dropped so that each one is built fresh on its next use.
        UV133N75.My.MyProject.Forms.Form2 = Nothing
        UV133N75.My.MyProject.Forms.Form3 = Nothing
        UV133N75.My.MyProject.Forms.Form4 = Nothing
        UV133N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV133N75.My.MyProject.Forms.Form1
        ' Show runs Form1's load code, which reads the tables.
        f.Show()
        Return f
    End Function

    Private Shared Sub Pick(f As Form1, nr As String)
        ' FindString matches by prefix and returns the first match, or -1, which clears the
        ' selection.
        f.ListBox1.SelectedIndex = f.ListBox1.FindString(" " & nr)
    End Sub

    ''' <summary>Runs act once, when dialog d (shown with ShowDialog) has loaded.</summary>
    Private Shared Sub OnLoad(d As Form, act As Action)
        ' h is declared before it is set so that the lambda can remove itself; the hook then fires
        ' only on the first Load.
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                RemoveHandler d.Load, h
                act()
            End Sub
        ' The hook must be attached before the button that calls ShowDialog, because ShowDialog
        ' blocks until the dialog closes, so the test can only act from inside Load.
        AddHandler d.Load, h
    End Sub

    ''' <summary>Picks the line type starting with letter in FormType, when it opens.</summary>
    Private Shared Sub PickType(letter As String)
        Dim ft = UV133N75.My.MyProject.Forms.FormType
        ' Prefix match on the letter, e.g. "D" picks the first entry that starts with D.
        OnLoad(ft, Sub() ft.ListBox1.SelectedIndex = ft.ListBox1.FindString(letter))
    End Sub

    <Fact>
    Public Sub Added_table_gets_C_D_T_lines_through_the_dialogs_and_reads_them_back()
        Ui.Run(Sub()
                   Dim forms = UV133N75.My.MyProject.Forms
                   Dim f = Start()
                   f.txt_add_table_nr.Text = "7"
                   ' Leave handlers are called by hand because setting Text does not raise them.
                   Ui.CallOn(f, "txt_add_table_nr_Leave")
                   f.txt_add_table_description.Text = "Test Table"
                   ' Yes answers the add confirmation.
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f, "Process_Add_Table")
                   Dim t = forms.Form2
                   Assert.True(t.Visible)
                   Assert.Equal(1, t.ListBox1.Items.Count)
                   Ui.CallOn(t, "Button_Quit_Click")
                   ' a calculation, for the T line to pick
                   Ui.CallOn(f, "Button_Calc_Click")
                   Dim c = forms.Form3
                   ' Eleven boxes, filled in order from 0 to 10.
                   Dim boxes = {"1", "DOUBLE", "###,###", "1", "7", "3", "C", "0", "2.5", "0", "-1"}
                   For i = 0 To 10
                       c.txt_calc(i).Text = boxes(i)
                   Next
                   Ui.CallOn(c, "Button_Add_Click")
                   Ui.CallOn(c, "Button_Save_Click")
                   Ui.CallOn(c, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Modify_Click")
                   ' Add Line: D in FormType, card 1 and item 7 in FormD (Done without an item is refused)
                   PickType("D")
                   Dim d = forms.FormD
                   OnLoad(d, Sub()
                                 ' Row 2 with card index 0 but no item makes the first Done fail,
                                 ' which gives the message checked at the end; index 6 then picks
                                 ' item 7.
                                 d.num_row.Value = 2 : Ui.CallOn(d, "num_row_Leave")
                                 d.cbo_srch_card_type1.SelectedIndex = 0
                                 Ui.CallOn(d, "Button_Done_Click")
                                 d.cbo_srch_item_nr1.SelectedIndex = 6
                                 Ui.CallOn(d, "Button_Done_Click")
                             End Sub)
                   ' Add Line opens FormType, whose hook picks D, and then FormD, whose hook does
                   ' the work above.
                   Ui.CallOn(t, "Button_Add_Click")
                   ' Add Line: C typed, Change Type to T, a calculation picked, Repeat, Done on row 4
                   PickType("C")
                   Dim fc = forms.FormC
                   Dim ft = forms.FormT
                   ' The C dialog's hook sets up FormType again for the type change, then chooses
                   ' Yes so that the line becomes a T line.
                   OnLoad(fc, Sub()
                                  fc.txt_constant.Text = "TOTAL" : Ui.CallOn(fc, "txt_constant_Leave")
                                  PickType("T")
                                  fc.rb_change_type_yes.Checked = True
                              End Sub)
                   OnLoad(ft, Sub()
                                  ' Repeat records the T line for row 3 and keeps the dialog open;
                                  ' Done then adds the same calculation on row 4.
                                  ft.num_row.Value = 3 : Ui.CallOn(ft, "num_row_Leave")
                                  ft.cbo_calculation.SelectedIndex = 0
                                  Ui.CallOn(ft, "Button_Repeat_Click")
                                  ft.num_row.Value = 4 : Ui.CallOn(ft, "num_row_Leave")
                                  Ui.CallOn(ft, "Button_Done_Click")
                              End Sub)
                   Ui.CallOn(t, "Button_Add_Click")
                   ' One start line, the D line, and T lines on rows 3 and 4.
                   Assert.Equal(4, t.ListBox1.Items.Count)
                   Ui.CallOn(t, "Button_Save_Click")
                   Ui.CallOn(t, "Button_Quit_Click")
                   ' Reload releases the lock and reads everything back from disk.
                   f = Reload()
                   Pick(f, "007")
                   Ui.CallOn(f, "Button_Modify_Click")
                   t = forms.Form2
                   Assert.Equal(4, t.univers_data_max_tables)
                   Assert.Equal(1, t.univers_calc_data_max_tables)
                   Dim lines = {({"1", "1", "C", "Report Generator"}), ({"2", "1", "D", "C-Type 01 Item 007 ###,###,###"}),
                                ({"3", "1", "T", "T-Calc 001"}), ({"4", "1", "T", "T-Calc 001"})}
                   For i = 1 To 4
                       ' ud picks which line Update_UD_Items_From_Table copies into the ud_
                       ' fields.
                       t.ud = i : t.Update_UD_Items_From_Table()
                       Assert.Equal(lines(i - 1), {CStr(t.ud_start_row), CStr(t.ud_start_col), t.ud_item_type, RTrim(t.ud_data)})
                   Next
                   c = forms.Form3
                   ' The calculation number is set on Form2, and Form3's update is then called to
                   ' load calculation 1.
                   t.udc = 1 : c.Update_UD_Calc_Items_From_Table()
                   ' The description comes back padded to 10 characters, the format to 14, and the
                   ' typed "C" as 67, its character code; boxes 7 and 9 are not among these
                   ' values.
                   Assert.Equal({"1", "DOUBLE    ", "###,###       ", "1", "7", "3", "67", "2.5", "-1"},
                                {CStr(c.ud_calc_nr), c.ud_calc_desc, c.ud_calc_format, CStr(c.ud_calc_card_type1), CStr(c.ud_calc_item_nr1),
                                 CStr(c.ud_calc_op_code), CStr(c.ud_calc_card_type2), CStr(c.ud_calc_constant1), CStr(c.ud_calc_round)})
                   ' Raised by the first Done in FormD, which was refused.
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Must select a search criteria"))
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("rtn failed"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Options_are_saved_at_index_positions_40_to_67()
        Ui.Run(Sub()
                   Dim f = Start()
                   Pick(f, "001")
                   Ui.CallOn(f, "Button_Option_Click")
                   Dim o = UV133N75.My.MyProject.Forms.Form4
                   o.rb_lpi_8.Checked = True
                   ' The Leave handlers take the new values into the form's state before Save.
                   Ui.CallOn(o, "gb_lpi_Leave")
                   o.num_ipp.Value = 14
                   Ui.CallOn(o, "num_ipp_Leave")
                   Ui.CallOn(o, "Button_Save_Click")
                   f = Reload()
                   ' Index line of table 1; Mid counts from 1.
                   Dim l = f.univers_index_line(1)
                   Assert.Equal(Chr(10), Mid(l, 43, 1))
                   Assert.Equal(Chr(8), Mid(l, 44, 1))
                   ' The lpi choice 8 sits as one byte at 44, and the ipp value 14 as the text
                   ' "14.0" in 45 to 48.
                   Assert.Equal("14.0", Mid(l, 45, 4))
                   Assert.Equal("NNN", Mid(l, 50, 3))
                   ' the record counts beside the options are left as they were
                   Assert.Equal(8, f.rtn.Convert_String_to_Integer(Mid(l, 75, 2)))
                   ' a table made by Add opens in Options, saves them untouched and prints them
                   f.txt_add_table_nr.Text = "8"
                   Ui.CallOn(f, "txt_add_table_nr_Leave")
                   f.txt_add_table_description.Text = "New"
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   ' Adds table 8 and opens Form2, which is quit at once.
                   Ui.CallOn(f, "Process_Add_Table")
                   Ui.CallOn(UV133N75.My.MyProject.Forms.Form2, "Button_Quit_Click")
                   ' a calculation, so that the print goes on to the options page
                   Ui.CallOn(f, "Button_Calc_Click")
                   Dim c = UV133N75.My.MyProject.Forms.Form3
                   For i = 0 To 10
                       c.txt_calc(i).Text = {"1", "DOUBLE", "###,###", "1", "7", "3", "C", "0", "2.5", "0", "-1"}(i)
                   Next
                   Ui.CallOn(c, "Button_Add_Click")
                   Ui.CallOn(c, "Button_Save_Click")
                   Ui.CallOn(c, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Option_Click")
                   o = UV133N75.My.MyProject.Forms.Form4
                   Ui.CallOn(o, "Button_Save_Click")
                   Ui.CallOn(o, "Button_Quit_Click")
                   ' Saving a new table with no changes stores byte 6 at 44, "11.0" in 45 to 48
                   ' and byte 1 at 49, with byte 10 and "NNN" the same as for table 1.
                   Assert.Equal(Chr(10) & Chr(6) & "11.0" & Chr(1) & "NNN", Mid(f.univers_index_line(8), 43, 10))
                   ' PreviewPrintController renders pages as images instead of sending them to a
                   ' printer, so that the pages can be counted and inspected.
                   Dim preview As New PreviewPrintController
                   f.PrintDocument1.PrintController = preview
                   ' Yes answers the print confirmation.
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f, "Button_Print_Click")
                   Assert.Equal(3, preview.GetPreviewPageInfo().Length)
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Report Generator Options Saved"))
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("rtn failed"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Detail_preview_shows_the_lines_then_the_calculations_and_options()
        Ui.Run(Sub()
                   Dim f = Start()
                   Pick(f, "001")
                   Dim preview As New PreviewPrintController
                   f.PrintDocument1.PrintController = preview
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f, "Button_Print_Click")
                   Dim pages = preview.GetPreviewPageInfo()
                   Assert.Equal(3, pages.Length)
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("rtn failed"))
                   ' rows 5 and 6 of the detail page: the first two template lines
                   Dim font As New Font("Courier New", 7)
                   Dim expected = {"  001  001    001     C   PARCEL REPORT", "  002  002    001     F          01      002"}
                   Dim h As Single
                   Using probe As New Bitmap(10, 10), g = Graphics.FromImage(probe)
                       ' The line height is taken from a bitmap's Graphics so that the reference
                       ' and the page use one measure.
                       h = font.GetHeight(g)
                   End Using
                   Dim page = pages(0).Image
                   Using ref As New Bitmap(page.Width, page.Height), g = Graphics.FromImage(ref)
                       g.FillRectangle(Brushes.White, 0, 0, ref.Width, ref.Height)
                       For i = 0 To 1
                           g.DrawString(expected(i), font, Brushes.Black, 10, 50 + (5 + i) * h, New StringFormat())
                       Next
                       ' y0 is one pixel below the top of row 5 and y1 one pixel above the top of
                       ' row 7, so only rows 5 and 6 are compared; with h = 10 that means pixel
                       ' rows 101 to 118, since Strip leaves y1 out.
                       Dim y0 = CInt(50 + 5 * h) + 1, y1 = CInt(50 + 7 * h) - 1
                       Assert.Equal(Strip(ref, y0, y1), Strip(page, y0, y1))
                   End Using
               End Sub)
    End Sub

    ''' <summary>The pixels of rows y0 to y1 of an image.</summary>
    Private Shared Function Strip(img As Image, y0 As Integer, y1 As Integer) As Byte()
        ' Copying into a new Bitmap lets LockBits work on whatever Image the preview returns.
        Using b As New Bitmap(img)
            ' A height of y1 - y0 leaves row y1 out, and the 32-bit ARGB format gives both images
            ' the same byte layout.
            Dim d = b.LockBits(New Rectangle(0, y0, b.Width, y1 - y0), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            ' Stride times height covers every locked row, padding included.
            Dim bytes(d.Stride * d.Height - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(d.Scan0, bytes, 0, bytes.Length)
            ' Unlocked before the Using block disposes the bitmap.
            b.UnlockBits(d)
            Return bytes
        End Using
    End Function

    <Fact>
    Public Sub Copy_finished_by_leaving_the_description_box_copies_the_table()
        Ui.Run(Sub()
                   Dim f = Start()
                   Pick(f, "001")
                   ' The copy starts from the selected table 1; leaving the description box, not a
                   ' key press, completes it.
                   Ui.CallOn(f, "Button_Copy_Click")
                   f.txt_add_table_nr.Text = "9"
                   Ui.CallOn(f, "txt_add_table_nr_Leave")
                   f.txt_add_table_description.Text = "Copy of 1"
                   Ui.CallOn(f, "txt_add_table_description_Leave")
                   ' The new data file must match table 1's file byte for byte.
                   Assert.Equal(File.ReadAllBytes(f.data_path & "U133N001"), File.ReadAllBytes(f.data_path & "U133N009"))
                   Assert.Equal("Copy of 1", RTrim(Mid(f.univers_index_line(9), 1, 39)))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_bad_index_record_still_lets_the_lock_be_released()
        Ui.Run(Sub()
                   Dim index = Path.Combine(SampleData.NewWorkFolder(), "U133NX70.USR")
                   Dim bytes = File.ReadAllBytes(index)
                   bytes(1 + 2 + 79 + 1 + 1) = CByte(AscW("X"))   ' table number "001" of the first record made "0X1"
                   File.WriteAllBytes(index, bytes)
                   Ui.Messages.Clear()
                   Dim f = Reload()
                   ' Loading fails on the bad number, yet the lock byte stays set to this
                   ' station's lsn until Unlock_univers_index_Index clears it.
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Load_Table rtn failed"))
                   Assert.Equal(CByte(f.lsn), File.ReadAllBytes(index)(0))
                   f.Unlock_univers_index_Index()
                   Assert.Equal(0, File.ReadAllBytes(index)(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Run_writes_the_table_number_into_the_station_block()
        Ui.Run(Sub()
                   Dim f = Start()
                   Pick(f, "001")
                   Dim path = f.data_path & f.u011_file_id
                   Dim before = File.ReadAllBytes(path)
                   ' The offset is (lsn × 50 + 50) × 4 + 1, which gives 401 when lsn is 1, the
                   ' report number field read as b(1) of the block at 400 in the UV050N75 tests.
                   ' It is set to 9 first so that the assert shows Run wrote the number.
                   before((f.lsn * 50 + 50) * 4 + 1) = 9
                   File.WriteAllBytes(path, before)
                   ' a stand-in for the run program copies the template index aside as it starts
                   Dim exe = f.exe_path & "UV134N75.EXE"
                   ' The script copies the template index as it starts, which keeps its lock byte
                   ' as it stood during the run.
                   File.WriteAllText(exe, "#!/bin/sh" & vbLf & "cp U133NX70.USR run.usr" & vbLf)
                   ' WaitForExit makes sure the execute bit is set before Run launches the script.
                   Process.Start("chmod", "+x " & exe).WaitForExit()
                   Ui.CallOn(f, "Button_Run_Click")
                   Dim after = File.ReadAllBytes(path)
                   ' Read back as a two-byte little-endian value; table 001 gives 1.
                   Assert.Equal(1, BitConverter.ToInt16(after, (f.lsn * 50 + 50) * 4 + 1))
                   Assert.Equal(0, File.ReadAllBytes("run.usr")(0))   ' unlocked for the run
                   ' Once the run has returned, the index holds lock byte 1 again.
                   Assert.Equal(1, File.ReadAllBytes(f.data_path & "U133NX70.USR")(0))
               End Sub)
    End Sub
End Class

End Namespace
