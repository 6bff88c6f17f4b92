Namespace Global.UV155N75

Public Class P006_Tests
    ''' <summary>
    ''' The callers make the work folder, so a restart on the same folder keeps what was saved.
    ''' </summary>
    Private Shared Function Start() As Form1
        UV155N75.My.MyProject.Forms.Form2 = Nothing
        UV155N75.My.MyProject.Forms.Form5 = Nothing
        UV155N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV155N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Typing is simulated by setting Text and then calling the box's own KeyPress handler, found
    ''' by the box's name, with the Enter character.
    ''' </summary>
    Private Shared Sub Enter(f As Form1, box As TextBox, text As String)
        box.Text = text
        Ui.CallOn(f, box.Name & "_KeyPress", box, New KeyPressEventArgs(ChrW(13)))
    End Sub

    <Fact>
    Public Sub Table_is_added_edited_generated_over_the_parcels_and_deleted()
        Ui.Run(Sub()
                   SampleData.NewWorkFolder()
                   Dim f = Start()
                   ' A new index file has a header as long as a record: lock, count and 417 bytes.
                   Assert.Equal(420L, FileLen(f.univers_index_pathfile))

                   Ui.CallOn(f, "Button_Add_Click")
                   Enter(f, f.txt_add_table_nr, "7")
                   ' The Yes answer is queued before the description is entered, since that prompt
                   ' opens as soon as Enter is pressed.
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Enter(f, f.txt_add_table_description, "OWNERS")
                   Dim d = UV155N75.My.MyProject.Forms.Form2
                   Assert.True(d.Visible)
                   Assert.Equal(7, d.ud)
                   d.cb_srch_card_type1.SelectedIndex = 0
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   d.cb_srch_item_nr1.SelectedIndex = 3
                   d.num_static_set.Value = 3
                   Ui.CallOn(d, "num_static_set_Leave")
                   Ui.CallOn(d, "Button_Save_Click")
                   Assert.True(f.Visible)

                   ' Read back as the next start reads the index.
                   f.Unlock_univers_index_Index()
                   f = Start()
                   Dim line = f.univers_index_line(7)
                   ' Mid is 1-based: the description sits in characters 1 to 39, card 1 and item 4
                   ' are stored as character codes at 43 and 44, the item name starts at 45, and
                   ' the static set is at 168.
                   Assert.Equal("OWNERS", RTrim(f.rtn.WipeOut(Mid(line, 1, 39))))
                   Assert.Equal({1, 4}, {Asc(Mid(line, 43, 1)), Asc(Mid(line, 44, 1))})
                   Assert.Equal("OWNER NAME", RTrim(f.rtn.WipeOut(Mid(line, 45, 20))).ToUpper())
                   Assert.Equal(3, Asc(Mid(line, 168, 1)))
                   f.ListBox1.SelectedIndex = f.ListBox1.FindString(" 007")
                   Ui.CallOn(f, "Button_Modify_Click")
                   d = UV155N75.My.MyProject.Forms.Form2
                   Assert.Equal({"1 " & f.nc_card_name(0), "4 Owner Name"}, {d.cb_srch_card_type1.Text, RTrim(d.cb_srch_item_nr1.Text)})
                   Assert.Equal(3D, d.num_static_set.Value)
                   Ui.CallOn(d, "Button_Quit_Click")

                   ' Print of the table (slots 2 to 5 unused): the question, the print dialog, no error box.
                   f.PrintDocument1.PrintController = New PreviewPrintController
                   Ui.Messages.Clear()
                   Ui.CallOn(f, "Button_Print_Click")
                   ' Two messages are expected, the question and the print dialog, with no error
                   ' box.
                   Assert.Equal(2, Ui.Messages.Count)
                   Assert.Single(CType(f.PrintDocument1.PrintController, PreviewPrintController).GetPreviewPageInfo())

                   ' Selfil 1 (all parcels, key 2): one record per parcel in parcel id order, each
                   ' the 3-byte record key and the set number, after a count and the set.
                   f.ListBox1.SelectedIndex = f.ListBox1.FindString(" 007")
                   Ui.CallOn(f, "Button_Generate_Click")
                   Ui.CallOn(UV155N75.My.MyProject.Forms.Form5, "Button_Start_Click")
                   Dim gen = File.ReadAllBytes(f.data_path & "U155N007")
                   ' The count 12 sits in the first three bytes and set 3 in the fourth, followed
                   ' by twelve 4-byte records, 4 + 12 * 4 = 52 bytes.
                   Assert.Equal({0, 0, 12, 3}, gen.Take(4).Select(Function(b) CInt(b)))
                   Assert.Equal(4 + 12 * 4, gen.Length)
                   ' The third byte of each record gives parcel order 1, 2, 3, 4, 11, 12, 5 to 10,
                   ' which is parcel id order rather than parcel number order.
                   Assert.Equal({1, 2, 3, 4, 11, 12, 5, 6, 7, 8, 9, 10}, Enumerable.Range(0, 12).Select(Function(i) CInt(gen(4 + i * 4 + 2))))
                   Assert.All(Enumerable.Range(0, 12), Sub(i) Assert.Equal(3, CInt(gen(4 + i * 4 + 3))))
                   Ui.CallOn(UV155N75.My.MyProject.Forms.Form5, "Button_Quit_Click")

                   Ui.Answers.Enqueue(DialogResult.Yes)
                   ' Confirming the delete removes the index line, the generated file and the list
                   ' entry together.
                   Ui.CallOn(f, "Button_Delete_Click")
                   Assert.Null(f.univers_index_line(7))
                   Assert.False(File.Exists(f.data_path & "U155N007"))
                   Assert.Equal(-1, f.ListBox1.FindString(" 007"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Load_without_the_NC_file_closes_and_gives_up_the_index_lock()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   File.Delete(Path.Combine(work, "U020NC70.USR"))
                   Start()
                   ' The index lock byte of U155NX70.USR must be 0 after a load that failed for
                   ' want of the NC file.
                   Assert.Equal(0, CInt(File.ReadAllBytes(Path.Combine(work, "U155NX70.USR"))(0)))
               End Sub)
    End Sub
End Class

End Namespace
