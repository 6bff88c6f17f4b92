Namespace Global.UV095N75

Public Class P015_Tests
    ''' <summary>
    ''' Same single-byte code page as the other tests, so characters and bytes match one to one.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>The 305-byte line of table nr among the file's counted tables, Nothing when it is not there.</summary>
    Private Shared Function Stored_Line(work As String, nr As String) As String
        Dim file = Latin1.GetString(IO.File.ReadAllBytes(Path.Combine(work, "U095NX70.USR")))
        ' Bytes 1 and 2 of the header hold the table count, low byte first.
        Dim count = AscW(file(1)) + AscW(file(2)) * 256
        ' Records are 309 bytes long and start at offset 309. The bound is the smaller of the
        ' counted records and the last full record in the file, e.g. a count of 2 in a 927-byte
        ' file checks 309 and 618.
        For pos = 309 To Math.Min(file.Length - 309, count * 309) Step 309
            ' In each record, character 0 is skipped, characters 1 to 3 hold the table number, and
            ' the 305-byte line starts at 4.
            If file.Substring(pos + 1, 3) = nr Then Return file.Substring(pos + 4, 305)
        Next
        Return Nothing
    End Function

    ''' <summary>Form1's add job: number, description, Enter (the confirmation is answered Yes); it opens Form2c.</summary>
    Private Shared Function Add_Table(nr As String, description As String) As UV095N75.Form1
        ' Clearing both default instances gives fresh forms that carry no state from an earlier
        ' test.
        My.MyProject.Forms.Form1 = Nothing
        My.MyProject.Forms.Form2c = Nothing
        Dim f1 = My.MyProject.Forms.Form1
        ' Load is called by hand since the form is never shown.
        Ui.CallOn(f1, "Form1_Load")
        Ui.CallOn(f1, "Button_Add_Click")
        f1.txt_add_table_nr.Text = nr
        ' ChrW(13) is Enter; the KeyPress handler takes the number when it sees it.
        Ui.CallOn(f1, "txt_add_table_nr_KeyPress", f1.txt_add_table_nr, New KeyPressEventArgs(ChrW(13)))
        f1.txt_add_table_description.Text = description
        ' The queued Yes answers the confirmation asked once the description is entered.
        Ui.Answers.Enqueue(DialogResult.Yes)
        Ui.CallOn(f1, "txt_add_table_description_KeyPress", f1.txt_add_table_description, New KeyPressEventArgs(ChrW(13)))
        Return f1
    End Function

    <Fact>
    Public Sub Add_two_search_lines_save_then_delete()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   Dim f1 = Add_Table("950", "TWO LINES")
                   Dim f2 = My.MyProject.Forms.Form2c
                   f2.cbo_srch_card_type1.SelectedIndex = 1
                   f2.cbo_srch_item_nr1.SelectedIndex = 2
                   f2.cbo_srch_condition1.SelectedIndex = 0
                   f2.cbo_srch_line1.SelectedIndex = 1
                   f2.txt_srch_string1.Text = "ABC"
                   f2.cbo_srch_card_type2.SelectedIndex = 3
                   f2.cbo_srch_item_nr2.SelectedIndex = 0
                   f2.cbo_srch_condition2.SelectedIndex = 2
                   f2.txt_srch_string2.Text = "5"
                   f2.txt_selfil_nr_of_finds.Text = "12"
                   Ui.CallOn(f2, "Button_Save_Click")
               End Sub)
        Dim line = Stored_Line(work, "950")
        ' The 40-character description is trimmed of both zero bytes and spaces before the
        ' compare.
        Assert.Equal("TWO LINES", line.Substring(0, 40).Trim(ChrW(0), " "c))
        Assert.Equal(ChrW(1) & ChrW(3) & ChrW(1) & ChrW(1) & "ABC" & New String(ChrW(0), 26), line.Substring(135, 33))
        Assert.Equal(ChrW(3) & ChrW(1) & ChrW(3) & ChrW(0) & "5" & New String(ChrW(0), 28), line.Substring(168, 33))
        ' Finds 12 is stored at offsets 300 and 301, low byte first.
        Assert.Equal(ChrW(12) & ChrW(0), line.Substring(300, 2))

        Ui.Run(Sub()
                   Dim f1 = My.MyProject.Forms.Form1
                   ' List entries are matched by their leading " 950" text; FindIndex gives -1 if
                   ' none match.
                   f1.ListBox1.SelectedIndex = f1.ListBox1.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString().StartsWith(" 950"))
                   ' Yes answers the delete confirmation.
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f1, "Button_Delete_Click")
               End Sub)
        Assert.Null(Stored_Line(work, "950"))
    End Sub

    <Fact>
    Public Sub Display_lists_the_tables_and_a_second_add_of_a_number_is_refused()
        Dim work = SampleData.NewWorkFolder()
        Ui.Run(Sub()
                   Dim f1 = Add_Table("951", "DISPLAY ME")
                   Dim f2 = My.MyProject.Forms.Form2c
                   f2.cbo_srch_card_type1.SelectedIndex = 1
                   f2.cbo_srch_item_nr1.SelectedIndex = 0
                   f2.cbo_srch_condition1.SelectedIndex = 0
                   f2.txt_srch_string1.Text = "X"
                   Ui.CallOn(f2, "Button_Save_Click")
                   ' Cleared so that the check reads only what Do_Displays reports.
                   Ui.Messages.Clear()
                   Ui.CallOn(f1, "Do_Displays")
               End Sub)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("nr=951") AndAlso m.Contains("name=DISPLAY ME") AndAlso m.Contains("Type 1 Item 1 EQ"))

        Ui.Run(Sub()
                   Ui.Messages.Clear()
                   Dim f1 = My.MyProject.Forms.Form1
                   Ui.CallOn(f1, "Button_Add_Click")
                   f1.txt_add_table_nr.Text = "951"
                   ' The same number is entered again; the refusal comes once the description is
                   ' entered.
                   Ui.CallOn(f1, "txt_add_table_nr_KeyPress", f1.txt_add_table_nr, New KeyPressEventArgs(ChrW(13)))
                   f1.txt_add_table_description.Text = "AGAIN"
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f1, "txt_add_table_description_KeyPress", f1.txt_add_table_description, New KeyPressEventArgs(ChrW(13)))
               End Sub)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Table already exists."))
    End Sub

    <Fact>
    Public Sub Start_without_the_card_file_frees_the_selfil_lock_it_took()
        Dim work = SampleData.NewWorkFolder()
        ' Same check as for UV050N75: a failed start-up must release the lock it took.
        IO.File.Delete(Path.Combine(work, "U020NC70.USR"))
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
               End Sub)
        Assert.Equal(0, IO.File.ReadAllBytes(Path.Combine(work, "U095NX70.USR"))(0))
    End Sub
End Class

End Namespace
