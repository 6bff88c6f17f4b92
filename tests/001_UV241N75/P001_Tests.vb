Namespace Global.UV241N75

''' <summary>
''' Tests drive Form1 and its child forms by calling their event handlers by name through Ui, inside
''' Ui.Run, with queued answers standing in for the user at each confirmation box.
''' </summary>
Public Class P001_Tests
    ''' <summary>A fresh work folder and Form1 loaded as My.Application starts it.</summary>
    Friend Shared Function Start() As Form1
        ' The work folder is made before any form exists, so the Load that Show raises below reads
        ' the fresh sample files.
        SampleData.NewWorkFolder()
        ' Setting a My.Forms default instance to Nothing disposes the one a previous test left, so
        ' the next read of the property builds a new form with empty fields.
        UV241N75.My.MyProject.Forms.Form2 = Nothing
        UV241N75.My.MyProject.Forms.Form4 = Nothing
        UV241N75.My.MyProject.Forms.Form5 = Nothing
        UV241N75.My.MyProject.Forms.Form1 = Nothing
        ' Messages and Answers are shared across tests; clearing them keeps earlier message boxes
        ' out of Failures() and stale answers out of this test's prompts.
        Ui.Messages.Clear()
        Ui.Answers.Clear()
        Dim f = UV241N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The text is set before the handler runs because the handler reads the box; ChrW(13) is the
    ''' Enter key, the press that ends entry in the box.
    ''' </summary>
    Private Shared Sub Enter(box As TextBox, f As Form1, handler As String, text As String)
        box.Text = text
        Ui.CallOn(f, handler, box, New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Adds table nr with a description through the Add button and the two entry boxes.</summary>
    Private Shared Sub AddTable(f As Form1, nr As String, description As String)
        ' The order matters: Add first, then the number, then the description; the test that uses
        ' it finds Form2 visible afterwards.
        Ui.CallOn(f, "Button_Add_Click")
        Enter(f.txt_add_table_nr, f, "txt_add_table_nr_KeyPress", nr)
        Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", description)
    End Sub

    ''' <summary>
    ''' Only messages containing "failed" count, so an expected message such as "Table already
    ''' exists." does not make a test fail on its Failures() check.
    ''' </summary>
    Private Shared Function Failures() As String
        Return String.Join(vbLf, Ui.Messages.Where(Function(m) m.Contains("failed")))
    End Function

    ''' <summary>Sets the station's key range in U011NS70.USR (low at block + 53, high at + 83).</summary>
    Friend Shared Sub SetRange(dataPath As String, low As String, high As String)
        Dim u = dataPath & "U011NS70.USR"
        Dim b = File.ReadAllBytes(u)
        ' (1 * 50 + 50) * 4 gives 400, the block's start; low then fills bytes 452 to 481 and high
        ' bytes 482 to 511, 30 bytes each.
        Dim pos = (1 * 50 + 50) * 4
        For i = 0 To 29
            ' A string shorter than 30 is padded with zero bytes and a longer one is cut at 30; a
            ' character above code 255 makes CByte throw.
            b(pos + 52 + i) = If(i < low.Length, CByte(AscW(low(i))), CByte(0))
            b(pos + 82 + i) = If(i < high.Length, CByte(AscW(high(i))), CByte(0))
        Next
        File.WriteAllBytes(u, b)
    End Sub

    ''' <summary>
    ''' values must hold at least seven strings, in the order of boxes below, or values(i) throws;
    ''' Modify then applies them to the selected line.
    ''' </summary>
    Private Shared Sub SetLine(t As Form2, index As Integer, ParamArray values() As String)
        t.ListBox1.SelectedIndex = index
        Dim boxes = {t.txt_card, t.txt_item, t.txt_selwgt, t.txt_adj, t.txt_screen, t.txt_selwgt_type, t.txt_adj_type}
        For i = 0 To 6
            boxes(i).Text = values(i)
        Next
        Ui.CallOn(t, "Button_Modify_Click")
    End Sub

    ''' <summary>
    ''' Table 1 as the runtime's sample uses it: acres (weight 10, 20,000 an acre) and building value
    ''' (weight 0.001); parcel ID 1-2, sale price 1-7, MRA value 1-8, neighbourhood group 1-11,
    ''' estimates to 1-8 and 1-9; screen format 1, 4 comparables, distance 999.
    ''' </summary>
    Friend Shared Function MakeSampleTable() As Form1
        Dim f = Start()
        ' Yes is queued before Delete so its confirmation box is answered without a user; AddTable
        ' then makes table 1 again, empty.
        Ui.Answers.Enqueue(DialogResult.Yes)
        Ui.CallOn(f, "Button_Delete_Click")                     ' the shipped table 1, made again
        AddTable(f, "1", "Comp sales sample")
        Dim t = UV241N75.My.MyProject.Forms.Form2
        SetLine(t, 0, "1", "10", "10", "20000", "1", "1", "1")
        SetLine(t, 1, "1", "9", "0.001", "0", "1", "1", "1")
        Ui.CallOn(t, "Button_Save_Click")
        Ui.CallOn(t, "Button_Quit_Click")
        Ui.CallOn(f, "Button_Parms_Click")
        Dim p = UV241N75.My.MyProject.Forms.Form4
        ' The fields are set directly, not through controls, as card type and item number pairs;
        ' Save stores the six card types, then the six item numbers, in record 4 of the table
        ' file.
        p.ud_parm_parcel_id_card_type = 1 : p.ud_parm_parcel_id_item_nr = 2
        p.ud_parm_sales_price_card_type = 1 : p.ud_parm_sales_price_item_nr = 7
        p.ud_parm_mra_value_card_type = 1 : p.ud_parm_mra_value_item_nr = 8
        p.ud_parm_nbhd_group_card_type = 1 : p.ud_parm_nbhd_group_item_nr = 11
        p.ud_parm_market_estimate_card_type = 1 : p.ud_parm_market_estimate_item_nr = 8
        p.ud_parm_weighted_estimate_card_type = 1 : p.ud_parm_weighted_estimate_item_nr = 9
        Ui.CallOn(p, "Button_Save_Click")
        Ui.CallOn(p, "Button_Quit_Click")
        Return f
    End Function

    <Fact>
    Public Sub Load_locks_the_shipped_index_lists_table_1_and_quit_unlocks_it()
        Ui.Run(Sub()
                   Dim f = Start()
                   Dim index = f.data_path & "U241NX70.USR"
                   ' Byte 0 of the index file is the lock flag the test checks: 1 while Form1
                   ' holds the index, 0 after Quit.
                   Assert.Equal(1, File.ReadAllBytes(index)(0))
                   Assert.StartsWith(" 001      Comp sales sample ", f.ListBox1.Items(0).ToString())
                   Assert.EndsWith("12/14/2026", f.ListBox1.Items(0).ToString())
                   Ui.CallOn(f, "Button_Quit_Click")
                   Assert.Equal(0, File.ReadAllBytes(index)(0))
                   ' The second line of U000N1 must read "000" once Form1 quits.
                   Assert.Equal("000", File.ReadAllLines(f.data_path & "U000N1")(1))
                   Assert.Equal("", Failures())
               End Sub)
    End Sub

    <Fact>
    Public Sub Load_without_the_NC_file_closes_and_gives_up_the_index_lock()
        Ui.Run(Sub()
                   ' Start is not used, so U020NC70.USR can be removed before Form1's Load runs;
                   ' the test only asks that the failed load leave the index unlocked.
                   Dim work = SampleData.NewWorkFolder()
                   File.Delete(Path.Combine(work, "U020NC70.USR"))
                   UV241N75.My.MyProject.Forms.Form1 = Nothing
                   UV241N75.My.MyProject.Forms.Form1.Show()
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(work, "U241NX70.USR"))(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Table_made_in_1970_lists_its_date()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' Mid as a statement overwrites characters 41 and 42 of the line in memory
                   ' only; Populate_List_Box then rebuilds the list from univers_index_line.
                   Mid(f.univers_index_line(1), 41, 2) = Chr(140) & Chr(37)     ' 01/05/1970, packed as New_Index_Line packs it
                   f.Populate_List_Box()
                   Assert.EndsWith("01/05/1970", f.ListBox1.Items(0).ToString())
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_copy_rename_and_delete_keep_index_and_table_files_in_step()
        Ui.Run(Sub()
                   Dim f = Start()
                   AddTable(f, "5", "Town sales")
                   Assert.True(UV241N75.My.MyProject.Forms.Form2.Visible)
                   Dim table5 = f.data_path & "U241N005.USR"
                   Dim bytes = File.ReadAllBytes(table5)
                   ' A table file is five records of 429 bytes, 2145 bytes; record 4 starts at
                   ' 1716, so the comparables count is byte 1729 and the three characters "  2"
                   ' are bytes 1739 to 1741.
                   Assert.Equal(5 * 429, bytes.Length)
                   Assert.Equal(4, bytes(4 * 429 + 13))             ' 4 comparables
                   Assert.Equal("  2", Text.Encoding.ASCII.GetString(bytes, 4 * 429 + 23, 3))
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form2, "Button_Quit_Click")

                   ' The list is 001 then 005, so index 1 copies table 5; the copy must match it
                   ' byte for byte.
                   f.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f, "Button_Copy_Click")
                   Enter(f.txt_add_table_nr, f, "txt_add_table_nr_KeyPress", "7")
                   Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", "Copy")
                   Assert.Equal(bytes, File.ReadAllBytes(f.data_path & "U241N007.USR"))

                   ' a number already in use is refused
                   AddTable(f, "7", "Again")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Table already exists."))

                   ' After the copy the list is 001, 005, 007, so index 2 is table 7.
                   f.ListBox1.SelectedIndex = 2
                   Ui.CallOn(f, "Button_Rename_Click")
                   Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", "Renamed")
                   Assert.StartsWith(" 007      Renamed", f.ListBox1.Items(2).ToString())

                   ' Index 1 is table 5 again; deleting it removes U241N005.USR and leaves 001 and
                   ' 007.
                   f.ListBox1.SelectedIndex = 1
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f, "Button_Delete_Click")
                   Assert.False(File.Exists(table5))
                   Assert.Equal(2, f.ListBox1.Items.Count)

                   ' the index on disk lists what the screen lists
                   f.Unlock_univers_index_Index()
                   Array.Clear(f.univers_index_line, 0, 1000)
                   f.Load_Table()
                   f.Populate_List_Box()
                   Assert.Equal(2, f.ListBox1.Items.Count)
                   Assert.StartsWith(" 007      Renamed", f.ListBox1.Items(1).ToString())
                   Assert.Equal("", Failures())
               End Sub)
    End Sub

    <Fact>
    Public Sub Copy_ended_by_leaving_the_description_box_copies_the_table()
        Ui.Run(Sub()
                   Dim f = Start()
                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Copy_Click")
                   Enter(f.txt_add_table_nr, f, "txt_add_table_nr_KeyPress", "7")
                   f.txt_add_table_description.Text = "Copy"
                   Ui.CallOn(f, "txt_add_table_description_Leave")
                   Assert.Equal(File.ReadAllBytes(f.data_path & "U241N001.USR"), File.ReadAllBytes(f.data_path & "U241N007.USR"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Lines_and_parameters_are_saved_and_generate_writes_the_sales_set_and_its_groups()
        Ui.Run(Sub()
                   Dim f = MakeSampleTable()
                   Dim table = File.ReadAllBytes(f.data_path & "U241N001.USR")
                   Assert.Equal({1, 10}, {CInt(table(429)), CInt(table(430))})             ' line 1: card 1 item 10
                   Assert.Equal(10.0F, BitConverter.ToSingle(table, 431))                 ' its weight
                   Assert.Equal({1, 9}, {CInt(table(429 + 13)), CInt(table(430 + 13))})   ' line 2
                   Assert.Equal({1, 1, 1, 1, 1, 1, 2, 7, 8, 11, 8, 9}, table.Skip(4 * 429).Take(12).Select(Function(b) CInt(b)).ToArray())

                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Modify_Click")                         ' the editor reads the lines back
                   Dim t = UV241N75.My.MyProject.Forms.Form2
                   ' Three rows: the two saved lines and an empty one for a new line.
                   Assert.Equal(3, t.ListBox1.Items.Count)                       ' two lines and a new one
                   Assert.StartsWith("01  01-010    10.000  20000.000", t.ListBox1.Items(0).ToString())
                   Ui.CallOn(t, "Button_Quit_Click")

                   SetRange(f.data_path, "02-010-0005", "03-020-0004")
                   Ui.CallOn(f, "Button_Generate_Click")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form5, "Button_Start_Click")
                   Assert.Equal("", Failures())

                   ' .DAT: a 48-byte header (records + 1, record length, date), then acres, building
                   ' value, parcel ID, sale price and MRA value of the five parcels in key order
                   Dim dat = File.ReadAllBytes(f.data_path & "U241N001.DAT")
                   ' Six 48-byte records, 288 bytes: one header record holding 6 (records + 1) as
                   ' an Int32 at 0 and 48 as an Int16 at 4, then the five parcels.
                   Assert.Equal(6 * 48, dat.Length)
                   Assert.Equal(6, BitConverter.ToInt32(dat, 0))
                   Assert.Equal(48, CInt(BitConverter.ToInt16(dat, 4)))
                   Dim ids = Enumerable.Range(1, 5).Select(Function(r) Text.Encoding.ASCII.GetString(dat, r * 48 + 12, 11)).ToArray()
                   Assert.Equal({"02-010-0005", "02-010-0007", "02-011-0002", "03-020-0001", "03-020-0004"}, ids)
                   ' The first parcel record starts at 48: acres as a Single at 0, building value
                   ' as a Double at 4, parcel ID in 11 bytes at 12, sale price at 32 and MRA value
                   ' at 40, both Doubles.
                   Assert.Equal(1.05F, BitConverter.ToSingle(dat, 48))
                   Assert.Equal(312000.0, BitConverter.ToDouble(dat, 48 + 4))
                   Assert.Equal(400000.0, BitConverter.ToDouble(dat, 48 + 32))
                   Assert.Equal(88000.0, BitConverter.ToDouble(dat, 48 + 40))

                   ' .NDX: 10-byte records; header (2 groups, key length 2), the groups (key, record of
                   ' first member, member count), then the members (key, .DAT record)
                   Dim ndx = File.ReadAllBytes(f.data_path & "U241N001.NDX")
                   ' Eight 10-byte records: the header, two groups and five members.
                   Assert.Equal(8 * 10, ndx.Length)
                   Assert.Equal({2, 2}, {CInt(BitConverter.ToInt16(ndx, 0)), CInt(BitConverter.ToInt16(ndx, 2))})
                   ' Records count from 1, header first: group 1 (key 1) starts at record 4 with 4
                   ' members, so group 2 (key 2) starts at 4 + 4 = 8 with 1 member.
                   Assert.Equal({1, 4, 4}, {CInt(BitConverter.ToInt16(ndx, 10)), BitConverter.ToInt32(ndx, 12), BitConverter.ToInt32(ndx, 16)})
                   Assert.Equal({2, 8, 1}, {CInt(BitConverter.ToInt16(ndx, 20)), BitConverter.ToInt32(ndx, 22), BitConverter.ToInt32(ndx, 26)})
                   ' The five members, records 3 to 7 from 0, hold .DAT records 2, 3, 4, 6 and 5
                   ' as Int32s at byte 2; the last, .DAT record 5 (parcel 03-020-0001), is the one
                   ' in group 2.
                   Assert.Equal({2, 3, 4, 6, 5}, Enumerable.Range(3, 5).Select(Function(r) BitConverter.ToInt32(ndx, r * 10 + 2)).ToArray())
                   Assert.False(File.Exists(f.data_path & "U241N001.NDR"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Generate_without_a_neighbourhood_card_writes_the_sales_set_alone()
        Ui.Run(Sub()
                   Dim f = Start()
                   AddTable(f, "5", "Ids only")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form2, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Parms_Click")
                   Dim p = UV241N75.My.MyProject.Forms.Form4
                   p.ud_parm_parcel_id_card_type = 1 : p.ud_parm_parcel_id_item_nr = 2
                   Ui.CallOn(p, "Button_Save_Click")
                   Ui.CallOn(p, "Button_Quit_Click")
                   SetRange(f.data_path, "01-001-0001", "01-001-0002")
                   ' Table 1 here is the shipped one, not MakeSampleTable's; its range of two
                   ' parcels gives a header and two 48-byte records.
                   f.ListBox1.SelectedIndex = 0                      ' table 1 first, then 5 in the same session
                   Ui.CallOn(f, "Button_Generate_Click")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form5, "Button_Start_Click")
                   Assert.Equal(3 * 48, File.ReadAllBytes(f.data_path & "U241N001.DAT").Length)
                   ' Form5 is closed before table 5 is generated, so the second run shows that the
                   ' earlier one left nothing behind in the session.
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form5, "Button_Quit_Click")
                   f.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f, "Button_Generate_Click")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form5, "Button_Start_Click")
                   Assert.Equal("", Failures())
                   Dim dat = File.ReadAllBytes(f.data_path & "U241N005.DAT")
                   ' Table 5 names only the parcel ID, so each record is 20 bytes; 3 * 20 is the
                   ' header and two parcels, and the second parcel's ID starts its record at byte
                   ' 40.
                   Assert.Equal(3 * 20, dat.Length)
                   Assert.Equal("01-001-0002", Text.Encoding.ASCII.GetString(dat, 40, 11))
                   Assert.False(File.Exists(f.data_path & "U241N005.NDX"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Print_detail_of_a_table_and_summary_of_all()
        Ui.Run(Sub()
                   Dim f = MakeSampleTable()
                   Ui.CallOn(f, "Button_Parms_Click")
                   Dim p = UV241N75.My.MyProject.Forms.Form4
                   ' The value is given to the control and then Leave is raised, so the form takes
                   ' it as if the user had left the box; Save then writes "  1" where a new table
                   ' holds "  2".
                   p.num_minkowski.Value = 1
                   Ui.CallOn(p, "num_minkowski_Leave")
                   Ui.CallOn(p, "Button_Save_Click")
                   Ui.CallOn(p, "Button_Quit_Click")
                   Assert.Equal("  1", Text.Encoding.ASCII.GetString(File.ReadAllBytes(f.data_path & "U241N001.USR"), 4 * 429 + 23, 3))
                   Ui.CallOn(f, "Button_Parms_Click")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form4, "Button_Quit_Click")
                   ' PreviewPrintController renders pages in memory, not on a printer, so
                   ' GetPreviewPageInfo gives the page count of the last print.
                   Dim preview As New PreviewPrintController
                   f.PrintDocument1.PrintController = preview
                   f.ListBox1.SelectedIndex = 0
                   Ui.Answers.Enqueue(DialogResult.Yes)          ' entry 001 to be printed
                   Ui.CallOn(f, "Button_Print_Click")
                   ' With a list item selected Print chooses the detail of that table ("d"); with
                   ' none selected below, the summary of all tables ("s"), one page each here.
                   Assert.Equal("d", f.which_to_print)
                   Assert.Equal(1, preview.GetPreviewPageInfo().Length)
                   f.ListBox1.SelectedItem = Nothing
                   Ui.Answers.Enqueue(DialogResult.Yes)          ' all table listings
                   Ui.CallOn(f, "Button_Print_Click")
                   Assert.Equal("s", f.which_to_print)
                   Assert.Equal(1, preview.GetPreviewPageInfo().Length)
                   Assert.Equal("", Failures())
               End Sub)
    End Sub

    <Fact>
    Public Sub Run_and_Select_hand_the_table_to_the_runtime_and_the_selfil_editor()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' stand-ins for the two programs: each copies the table index aside as it starts
                   For Each pgm In {"UV242N75.EXE", "UV095N75.EXE"}
                       Dim exe = Path.Combine(f.exe_path.TrimEnd("\"c), pgm)
                       File.WriteAllText(exe, "#!/bin/sh" & vbLf & "cp U241NX70.USR " & pgm & ".ran" & vbLf)
                       Process.Start("chmod", "+x " & exe).WaitForExit()
                   Next
                   AddTable(f, "5", "Town sales")
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form2, "Button_Quit_Click")
                   f.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f, "Button_Run_Click")
                   ' The runtime's copy shows the index unlocked (0) while it started, and the
                   ' file is locked (1) again once Run returns.
                   Assert.Equal(0, File.ReadAllBytes("UV242N75.EXE.ran")(0))   ' unlocked for the runtime
                   Assert.Equal(1, File.ReadAllBytes(f.data_path & "U241NX70.USR")(0))
                   ' The Int16 at byte 401, one past the block's start at 400, holds 5, the number
                   ' of the table selected.
                   Assert.Equal(5, CInt(BitConverter.ToInt16(File.ReadAllBytes(f.data_path & "U011NS70.USR"), 401)))
                   Ui.CallOn(f, "Button_Select_Click")
                   Assert.True(File.Exists("UV095N75.EXE.ran"))
                   Assert.Equal("", Failures())
               End Sub)
    End Sub
End Class

End Namespace
