Namespace Global.UV121N75

''' <summary>
''' Each test drives the UV121N75 forms by calling their event handlers by name through Ui.CallOn,
''' then checks the on-screen lines, the written files and the lock byte of U121NX70.USR.
''' </summary>
Public Class P003_Tests
    ''' <summary>A fresh work folder and a new Form1 loaded as My.Application would start it.</summary>
    Private Shared Function Start() As Form1
        ' The work folder comes first so that the forms load from fresh sample data, and setting
        ' each My.Forms entry to Nothing makes the next access build a new instance.
        SampleData.NewWorkFolder()
        UV121N75.My.MyProject.Forms.Form2 = Nothing
        UV121N75.My.MyProject.Forms.Form3 = Nothing
        UV121N75.My.MyProject.Forms.Form4 = Nothing
        UV121N75.My.MyProject.Forms.Form1 = Nothing
        ' Reading Form1 after clearing it creates the new instance, and Show raises its Load as a
        ' normal start would.
        Dim f = UV121N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The item name and starting position are left empty, yet the listing later shows "Total
    ''' Acres" and "026", so Form2 fills in both when Add is clicked.
    ''' </summary>
    Private Shared Sub Add_Column(c As Form2, card As String, item As String, format As String, size As String)
        c.txt_card_type.Text = card
        c.txt_item_nr.Text = item
        c.txt_item_name.Text = ""
        c.txt_data_format.Text = format
        c.txt_field_size.Text = size
        c.txt_starting_pos.Text = ""
        Ui.CallOn(c, "Button_Add_Click")
    End Sub

    ''' <summary>Runs table 5 from Form1 through Form4 to Form3's screen and returns Form3.</summary>
    Private Shared Function Run_On_Screen(f As Form1, medians As Boolean, Optional view As Boolean = True) As Form3
        ' Index 0 is the table just added, since the list is expected to start with " 005".
        f.ListBox1.SelectedIndex = 0
        Ui.CallOn(f, "Button_Run_Click")
        ' Button_Run opens Form4, and Form4's Start then leads on to Form3.
        Ui.CallOn(UV121N75.My.MyProject.Forms.Form4, "Button_Start_Click")
        Dim v = UV121N75.My.MyProject.Forms.Form3
        ' A PreviewPrintController keeps any printout in memory as preview pages, which the last
        ' run counts instead of sending them to a printer.
        v.PrintDocument1.PrintController = New PreviewPrintController
        ' Both buttons of each pair are set so that the choice never rests on what Form3 held from
        ' an earlier run.
        v.rb_view_results_yes.Checked = view
        v.rb_view_results_no.Checked = Not view
        v.rb_medians_yes.Checked = medians
        v.rb_medians_no.Checked = Not medians
        v.rb_continue_yes.Checked = True
        Ui.CallOn(v, "Button_Start_Click")
        Return v
    End Function

    <Fact>
    Public Sub Table_with_three_columns_is_added_and_runs_on_screen_with_sums()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Add_Click")
                   f.txt_add_table_nr.Text = "5"
                   f.txt_add_table_description.Text = "VALUES"
                   f.Process_Add_Table()
                   Dim c = UV121N75.My.MyProject.Forms.Form2
                   Add_Column(c, "1", "2", "", "12")
                   Add_Column(c, "1", "7", "###,###,##0", "11")
                   Add_Column(c, "1", "10", "##0.##", "7")
                   Ui.CallOn(c, "Button_Save_Click")
                   Ui.CallOn(c, "Button_Quit_Click")
                   Assert.Equal(" 005      VALUES", Left(f.ListBox1.Items(0).ToString, 16))
                   ' After three columns the table file is expected to be 192 bytes, four blocks
                   ' of 48.
                   Assert.Equal(48 * 4, File.ReadAllBytes(Path.Combine(CurDir(), "U121N005")).Length)
                   ' Item 2 is the third column, item 10 on card 1, which is the one defined with
                   ' format ##0.## and size 7.
                   Assert.Equal(" 01  010  Total Acres          ##0.##                 07   026", c.ListBox1.Items(2).ToString)

                   ' Chain selfil 2 must reach Form4 unchanged as temp_chain_selfil_line, which is
                   ' what the next assert checks.
                   f.u011_chain_selfil = 2
                   Dim v = Run_On_Screen(f, False)
                   Assert.Equal(f.selfil_line(2), UV121N75.My.MyProject.Forms.Form4.temp_chain_selfil_line)
                   Assert.Equal("01-001-0001      160,500    0.25", RTrim(v.txt_line_01.Text))
                   Assert.Equal("03-021-0002      189,600    5.20", RTrim(v.txt_line_12.Text))
                   Assert.Equal("", Trim(v.txt_line_13.Text))
                   Ui.CallOn(v, "Button_Quit_Click")
                   Assert.True(f.Visible)

                   ' With medians on, each summary line holds the name, the sum and the sum over
                   ' the 12 parcels, e.g. 4,326,200 / 12 = 360,516.667 and 113.450 / 12 = 9.454.
                   v = Run_On_Screen(f, True)
                   Assert.Equal(LSet("Assessed Value", 25) & RSet("4,326,200.000", 25) & RSet("360,516.667", 25), RTrim(v.txt_line_02.Text))
                   Assert.Equal(LSet("Total Acres", 25) & RSet("113.450", 25) & RSet("9.454", 25), RTrim(v.txt_line_03.Text))
                   Ui.CallOn(v, "Button_Quit_Click")

                   ' When the results are not viewed they go to the print document, and the
                   ' preview controller captures two pages.
                   v = Run_On_Screen(f, True, False)
                   Assert.Equal(2, CType(v.PrintDocument1.PrintController, PreviewPrintController).GetPreviewPageInfo().Length)
                   Ui.CallOn(v, "Button_Quit_Click")
               End Sub)
    End Sub

    <Fact>
    Public Sub Sample_rate_11_runs_on_screen_to_the_last_parcel()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Add_Click")
                   f.txt_add_table_nr.Text = "5"
                   f.txt_add_table_description.Text = "IDS"
                   f.Process_Add_Table()
                   Dim c = UV121N75.My.MyProject.Forms.Form2
                   Add_Column(c, "1", "2", "", "12")
                   Ui.CallOn(c, "Button_Save_Click")
                   Ui.CallOn(c, "Button_Quit_Click")
                   f.u011_sample_rate = 11                      ' parcels 1 and 12
                   Dim v = Run_On_Screen(f, False)
                   ' Rate 11 keeps parcels 1 and 12, so the second line shows the same parcel that
                   ' closes the full twelve-line run.
                   Assert.Equal("03-021-0002", RTrim(v.txt_line_02.Text))
                   Ui.CallOn(v, "Button_Quit_Click")
               End Sub)
    End Sub

    <Fact>
    Public Sub Load_without_the_NC_file_closes_and_gives_up_the_index_lock()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   ' Without the NC file Form1's load cannot go on, and the first byte of
                   ' U121NX70.USR must still be back at 0 once it has given up.
                   File.Delete(Path.Combine(work, "U020NC70.USR"))
                   UV121N75.My.MyProject.Forms.Form1 = Nothing
                   UV121N75.My.MyProject.Forms.Form1.Show()
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(work, "U121NX70.USR"))(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Wrong_table_number_and_undefined_item_are_refused_and_quit_unlocks()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Add_Click")
                   f.txt_add_table_nr.Text = "1000"
                   f.Process_Add_Table()
                   ' Table number 1000 is refused before any table is listed.
                   Assert.Equal(0, f.ListBox1.Items.Count)
                   f.txt_add_table_nr.Text = "7"
                   f.Process_Add_Table()
                   Dim c = UV121N75.My.MyProject.Forms.Form2
                   Add_Column(c, "1", "1", "", "5")
                   ' Item 300 is refused with a "not defined on card 1" message, and
                   ' univers_data_max_tables stays 0.
                   Add_Column(c, "1", "300", "", "5")
                   Assert.Equal(0, c.univers_data_max_tables)
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("not defined on card 1"))
                   Ui.CallOn(c, "Button_Quit_Click")
                   ' The index lock byte stays 1 while Form1 is still open after Form2 quits, and
                   ' it drops to 0 only when Form1 quits.
                   Assert.Equal(1, File.ReadAllBytes(Path.Combine(CurDir(), "U121NX70.USR"))(0))
                   Ui.CallOn(f, "Button_Quit_Click")
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(CurDir(), "U121NX70.USR"))(0))
                   Assert.Equal("000", File.ReadAllLines(Path.Combine(CurDir(), "U000N1"))(1))
               End Sub)
    End Sub
End Class

End Namespace
