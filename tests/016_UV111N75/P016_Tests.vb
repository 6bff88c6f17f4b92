Namespace Global.UV111N75

Public Class P016_Tests
    ''' <summary>
    ''' A fresh work folder with selfil 1 made read/write, Form1 started, and screen 1 added with
    ''' three fields (parcel id, total acres in range 1-100, owner name) saved from Form2.
    ''' </summary>
    Private Shared Function Start() As Form1
        Dim work = SampleData.NewWorkFolder()
        Ui.Messages.Clear()
        Dim selfils = File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))
        ' Offset 3 + 306 + 4 + 302 = 615 is byte 302 of the first table's line (309-byte header
        ' plus a 4-byte record prefix); it is set to 1 to make that table read/write.
        selfils(3 + 306 + 4 + 302) = 1
        File.WriteAllBytes(Path.Combine(work, "U095NX70.USR"), selfils)
        ' My.Forms default instances live on across tests, so all three are dropped to start from
        ' new forms.
        UV111N75.My.MyProject.Forms.Form3 = Nothing
        UV111N75.My.MyProject.Forms.Form2 = Nothing
        UV111N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV111N75.My.MyProject.Forms.Form1
        ' Shown so that the form's load code runs before its buttons are used.
        f.Show()
        Ui.CallOn(f, "Button_Add_Click")
        f.txt_add_table_nr.Text = "1"
        f.txt_add_table_description.Text = "ACRES"
        ' Called directly rather than through its key or leave handlers.
        f.Process_Add_Table()
        Dim d = UV111N75.My.MyProject.Forms.Form2
        ' Each triple holds a card type, an item number, and 1 when the field gets the range 1 to
        ' 100; only the second field gets it.
        Dim fields = {({1, 2, 0}), ({1, 10, 1}), ({1, 4, 0})}
        For i = 1 To 3
            d.ud_card_type(i) = CByte(fields(i - 1)(0))
            d.ud_item_nr(i) = CByte(fields(i - 1)(1))
            d.ud_range_low(i) = If(fields(i - 1)(2) = 1, "1", Nothing)
            d.ud_range_high(i) = If(fields(i - 1)(2) = 1, "100", Nothing)
            d.ud_location_x(i) = 100
            ' Rows sit 24 apart starting from y 4: 4, 28, 52.
            d.ud_location_y(i) = i * 24 - 20
        Next
        Ui.CallOn(d, "Button_Save_Click")
        Return f
    End Function

    <Fact>
    Public Sub Layout_of_three_fields_is_saved_and_read_back()
        Ui.Run(Sub()
                   Start()
                   Dim d = UV111N75.My.MyProject.Forms.Form2
                   ' The first 39 entries are cleared so that the loaded values must come from the
                   ' saved file.
                   Array.Clear(d.ud_card_type, 0, 39)
                   Array.Clear(d.ud_item_nr, 0, 39)
                   d.Load_Table()
                   Assert.Equal(1504L, New FileInfo(d.univers_data_pathfile).Length)
                   ' Slot 4 stays 0, which marks that there is no fourth field.
                   Assert.Equal({CByte(1), CByte(1), CByte(1), CByte(0)}, {d.ud_card_type(1), d.ud_card_type(2), d.ud_card_type(3), d.ud_card_type(4)})
                   Assert.Equal({CByte(2), CByte(10), CByte(4)}, {d.ud_item_nr(1), d.ud_item_nr(2), d.ud_item_nr(3)})
                   ' Only field 2 was given a range.
                   Assert.Equal({"1", "100"}, {d.ud_range_low(2), d.ud_range_high(2)})
                   Assert.Equal(52, d.ud_location_y(3))
                   ' Delete takes field 3 out of the saved layout too.
                   d.num_qd_current_field.Value = 3
                   ' The Save after Delete writes the shorter layout; Load_Table then shows slot 3
                   ' empty.
                   Ui.CallOn(d, "Button_Delete_Click")
                   Ui.CallOn(d, "Button_Save_Click")
                   d.Load_Table()
                   Assert.Equal(CByte(0), d.ud_card_type(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub Records_are_browsed_range_checked_and_a_saved_change_reads_back()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' Form2 is closed so that Form1 can go on to the next add.
                   Ui.CallOn(UV111N75.My.MyProject.Forms.Form2, "Button_Quit_Click")
                   ' Screen 2 holds key fields only (Ppn, Owner Name): the first Run leaves the focus in the
                   ' first key box, and the click on Next takes it from there before any record is read.
                   f.txt_add_table_nr.Text = "2"
                   f.Process_Add_Table()
                   Dim d = UV111N75.My.MyProject.Forms.Form2
                   ' Card 1 items 3 and 4 make up the two key fields of screen 2.
                   d.ud_card_type(1) = 1 : d.ud_item_nr(1) = 3
                   d.ud_card_type(2) = 1 : d.ud_item_nr(2) = 4
                   Ui.CallOn(d, "Button_Save_Click")
                   Ui.CallOn(d, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Run_Click")
                   Dim r = UV111N75.My.MyProject.Forms.Form3
                   ' Lets the shown Form3 handle its pending messages, so that focus is where the
                   ' run left it.
                   Application.DoEvents()
                   Ui.Messages.Clear()
                   ' Focus moves to Next the way a click would take it, and no message may appear
                   ' for the empty key box.
                   r.Button_Next.Focus()
                   Ui.CallOn(r, "Button_Next_Click")
                   Assert.Empty(Ui.Messages)
                   Assert.Equal("01-001-0001", RTrim(r.txt_parcel_id.Text))
                   Ui.CallOn(r, "Button_Quit_Click")
                   ' Selects screen 1, which holds the acres field with its range.
                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Run_Click")
                   r = UV111N75.My.MyProject.Forms.Form3
                   Ui.CallOn(r, "Button_Next_Click")
                   Assert.Equal("01-001-0001", RTrim(r.Panel1_Textbox1.Text))
                   Ui.CallOn(r, "Button_Next_Click")
                   Assert.Equal("01-001-0002", RTrim(r.Panel1_Textbox1.Text))
                   ' 20 lies in 1-100; 1000 does not (as text both would be the other way round).
                   Ui.Messages.Clear()
                   r.Panel1_Textbox2.Text = "1000"
                   ' Cancel answers the range warning.
                   Ui.Answers.Enqueue(DialogResult.Cancel)
                   Ui.CallOn(r, "Panel1_Textbox2_Leave")
                   Assert.Single(Ui.Messages.Where(Function(m) m.Contains("outside of Range Check")))
                   r.Panel1_Textbox2.Text = "20"
                   Ui.CallOn(r, "Panel1_Textbox2_Leave")
                   ' Still only one message in all, so 20 raised none.
                   Assert.Single(Ui.Messages.Where(Function(m) m.Contains("outside of Range Check")))
                   ' The save followed by a fresh Run shows that 20 was stored for the second
                   ' record.
                   Ui.CallOn(r, "Button_Save_Click")
                   Ui.CallOn(r, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Run_Click")
                   r = UV111N75.My.MyProject.Forms.Form3
                   Ui.CallOn(r, "Button_Next_Click")
                   Ui.CallOn(r, "Button_Next_Click")
                   Assert.Equal("01-001-0002", RTrim(r.Panel1_Textbox1.Text))
                   Assert.Equal(20.0, Val(r.Panel1_Textbox2.Text))
                   Ui.CallOn(r, "Button_Quit_Click")
                   ' A table added after the Run starts empty.
                   f.txt_add_table_nr.Text = "3"
                   f.Process_Add_Table()
                   ' Slot 1 of the new table is empty and does not carry over from screen 2.
                   Assert.Equal(CByte(0), UV111N75.My.MyProject.Forms.Form2.ud_card_type(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub A_value_refused_by_the_range_check_is_not_saved()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(UV111N75.My.MyProject.Forms.Form2, "Button_Quit_Click")
                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Run_Click")
                   Dim r = UV111N75.My.MyProject.Forms.Form3
                   Ui.CallOn(r, "Button_Next_Click")
                   ' The value stored before the refused edit, kept to compare after reloading.
                   Dim acres = Val(r.Panel1_Textbox2.Text)
                   ' 1000 lies outside 1-100: Cancel puts the old value back, and Save keeps it.
                   r.Panel1_Textbox2.Text = "1000"
                   Ui.Answers.Enqueue(DialogResult.Cancel)
                   Ui.CallOn(r, "Panel1_Textbox2_Leave")
                   Ui.CallOn(r, "Button_Save_Click")
                   Ui.CallOn(r, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Run_Click")
                   r = UV111N75.My.MyProject.Forms.Form3
                   Ui.CallOn(r, "Button_Next_Click")
                   Assert.Equal("01-001-0001", RTrim(r.Panel1_Textbox1.Text))
                   ' The reloaded record still holds the old acres value.
                   Assert.Equal(acres, Val(r.Panel1_Textbox2.Text))
               End Sub)
    End Sub
End Class

End Namespace
