Namespace Global.UV401N75

''' <summary>
''' Cross tabs on the sample data (12 parcels in BASE). The sample data holds no cross-tab index,
''' so Form1 starts with 15 empty slots; the station block chooses selfil table 1 (all parcels).
''' </summary>
Public Class P021_Tests

    ''' <summary>Adds table 3 through the entry boxes and defines it in Form2: assessed value
    ''' (card 1 item 7) by total acres (card 1 item 10), breaks 0/150000/300000 .. 2000000 and
    ''' 0/1 .. 100, no statistics factor, counts and row percentages; then saves.</summary>
    Private Shared Function Add_Table_3() As UV401N75.Form1
        Dim f1 = My.MyProject.Forms.Form1
        Ui.CallOn(f1, "Button_Add_Click")
        f1.txt_add_table_nr.Text = "3"
        Ui.CallOn(f1, "txt_add_table_nr_Leave")
        f1.txt_add_table_description.Text = "VALUE BY ACRES"
        Ui.CallOn(f1, "txt_add_table_description_Leave")
        Dim f2 = My.MyProject.Forms.Form2
        Assert.True(f2.Visible)
        f2.cbo_card_type1.SelectedIndex = 1 : f2.cbo_item_nr1.SelectedIndex = 6
        f2.cbo_card_type2.SelectedIndex = 1 : f2.cbo_item_nr2.SelectedIndex = 9
        f2.txt_vertical_break1.Text = "0" : f2.txt_vertical_break2.Text = "150000" : f2.txt_vertical_break3.Text = "300000" : f2.txt_vertical_break7.Text = "2000000"
        f2.txt_horizontal_break1.Text = "0" : f2.txt_horizontal_break2.Text = "1" : f2.txt_horizontal_break6.Text = "100"
        f2.cb_frequency1.Checked = False : f2.cb_frequency3.Checked = True
        Ui.CallOn(f2, "Button_Save_Click")
        Return f1
    End Function

    ''' <summary>Fresh default instances; Form1 shown as My.Application shows its main form.</summary>
    Private Shared Sub New_Forms()
        My.MyProject.Forms.Form1 = Nothing
        My.MyProject.Forms.Form2 = Nothing
        My.MyProject.Forms.Form4 = Nothing
        My.MyProject.Forms.Form1.Show()
    End Sub

    <Fact>
    Public Sub Add_and_modify_a_definition_save_and_reload()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   New_Forms()
                   Dim f1 = My.MyProject.Forms.Form1
                   Assert.Equal(0, f1.ListBox1.Items.Count)    ' empty slots are not listed
                   ' A table number out of 1-15 is refused.
                   Ui.CallOn(f1, "Button_Add_Click")
                   f1.txt_add_table_nr.Text = "16"
                   Ui.Messages.Clear()
                   Ui.CallOn(f1, "txt_add_table_nr_Leave")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("between 1 and 15"))
                   Ui.CallOn(f1, "Add_Canceled")
                   Add_Table_3()

                   New_Forms()
                   f1 = My.MyProject.Forms.Form1
                   Assert.Equal({" 003      VALUE BY ACRES"}, f1.ListBox1.Items.Cast(Of String).Select(Function(s) s.TrimEnd()).ToArray())
                   f1.ul = 3
                   Dim f2 = My.MyProject.Forms.Form2
                   f2.Update_UD_Items_From_Table()
                   Assert.Equal({1, 7, 1, 10, 0}, {f2.ud_vertical_card_type, f2.ud_vertical_item_nr, f2.ud_horizontal_card_type, f2.ud_horizontal_item_nr, f2.ud_statistics_card_type})
                   Assert.Equal({"0", "150000", "300000", "", "", "", "2000000"}, f2.ud_vertical_break)
                   Assert.Equal({"0", "1", "", "", "", "100"}, f2.ud_horizontal_break)
                   Assert.Equal({Nothing, Nothing, "3", Nothing, Nothing, Nothing, Nothing}, f2.ud_frequency)
               End Sub)
    End Sub

    ''' <summary>
    ''' Hand count of the sample parcels (assessed value; acres):
    ''' row 0-150000: 136800;0.22 109200;0.18 | 35000;12 -> 2 | 1
    ''' row 150000-300000: 160500;0.25 248400;0.6 198400;0.2 | 189600;5.2 -> 3 | 1
    ''' row 300000-2000000: (none) | 795000;2.1 400000;1.05 498300;1.4 1250000;3.75 305000;86.5 -> 0 | 5
    ''' </summary>
    <Fact>
    Public Sub Report_counts_the_sample_parcels_into_the_break_cells()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   New_Forms()
                   Dim f1 = Add_Table_3()
                   f1.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f1, "Button_Run_Click")
                   Dim f4 = My.MyProject.Forms.Form4
                   Assert.Equal(9, f4.cbo_srch_item_nr2.SelectedIndex)
                   Dim preview As New PreviewPrintController
                   f4.PrintDocument1.PrintController = preview
                   Ui.Messages.Clear()
                   Ui.CallOn(f4, "Button_Start_Click")
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.Single(preview.GetPreviewPageInfo())
                   Dim freq = CType(Ui.FieldOf(f4, "Freq"), Object(,))
                   Assert.Equal({2, 1, 3, 1, 0, 5}, {freq(1, 1), freq(1, 2), freq(2, 1), freq(2, 2), freq(3, 1), freq(3, 2)})
                   Assert.Equal(12, CInt(Ui.FieldOf(f4, "Cases")))
               End Sub)
    End Sub

    ''' <summary>Station sample rate 11 keeps parcels 1 and 12: the last one's step of 11 base
    ''' reads would carry the progress bar past its maximum (12 records).</summary>
    <Fact>
    Public Sub Report_with_a_sample_rate_counts_the_last_parcel()
        Dim work = SampleData.NewWorkFolder()
        Dim u = File.ReadAllBytes(Path.Combine(work, "U011NS70.USR"))
        u(400 + 5) = 11                                  ' station 1's sample rate
        File.WriteAllBytes(Path.Combine(work, "U011NS70.USR"), u)
        Ui.Run(Sub()
                   New_Forms()
                   Dim f1 = Add_Table_3()
                   f1.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f1, "Button_Run_Click")
                   Dim f4 = My.MyProject.Forms.Form4
                   f4.PrintDocument1.PrintController = New PreviewPrintController
                   Ui.Messages.Clear()
                   Ui.CallOn(f4, "Button_Start_Click")
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   Assert.Equal(2, CInt(Ui.FieldOf(f4, "Cases")))
               End Sub)
    End Sub
End Class

End Namespace
