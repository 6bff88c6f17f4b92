Namespace Global.UV811N75

''' <summary>
''' The tests drive the UV811N75 import definitions: fields are added in Form2, options are saved
''' and an import is run in Form3, and the results are read straight from the parcel records.
''' </summary>
Public Class P007_Tests

    ''' <summary>
    ''' The selection is cleared first, because Add with a field selected changes that field instead
    ''' of adding a new one.
    ''' </summary>
    Private Shared Sub Add_Field(f2 As UV811N75.Form2, pos As String, card As String, item As String, Optional low As String = "", Optional high As String = "")
        f2.ListBox1.SelectedIndex = -1
        f2.txt_starting_pos.Text = pos
        f2.txt_field_size.Text = "10"
        f2.txt_data_format.Text = "0"
        f2.txt_card_type.Text = card
        f2.txt_item_nr.Text = item
        f2.txt_low_limit.Text = low
        f2.txt_high_limit.Text = high
        f2.txt_default_limit.Text = ""
        Ui.CallOn(f2, "Button_Add_Click")
    End Sub

    ''' <summary>Owner name and assessed value of parcel ppn, read through Univers' Btrieve routines.</summary>
    Private Shared Function Parcel(rtn As Univers.Routines, ppn As Integer) As String
        ' The Btrieve routines take these arguments as Object, so each is a boxed variable the
        ' call can set.
        Dim abort As Object = 0, eof As Object = 0, max As Object = 0, missing As Object = False, present As Object = False
        ' Only card type 1 is flagged before the read.
        Array.Clear(rtn.card_type, 0, rtn.card_type.Length)
        rtn.card_type(0) = 1
        ' The key is two zero characters followed by the parcel number as a character.
        rtn.Btrieve_Normal_Read(btrnet.Cnst.OC.GETEQUAL, abort, eof, 1, ChrW(0) & ChrW(0) & ChrW(ppn), max, missing, 1, present)
        ' The owner name is taken from characters 28 to 57 of card 1's buffer and the assessed
        ' value from 8 characters at 89.
        Dim result = rtn.WipeOut(Mid(rtn.DBuf(1), 28, 30)).Trim() & "/" & rtn.Convert_String_to_Double(Mid(rtn.DBuf(1), 89, 8))
        rtn.Btrieve_Close(abort, eof)
        Return result
    End Function

    <Fact>
    Public Sub Add_a_three_field_definition_save_options_and_import()
        Dim work = SampleData.NewWorkFolder()
        Dim csv = Path.Combine(work, "IMPORT.CSV")
        ' Record 2's value of 999,999,999 is above the 500,000 high limit given to item 7, so only
        ' record 1 should be imported.
        IO.File.WriteAllText(csv, "1,ADAMS NEW,150000" & vbCrLf & "2,BROWN NEW,999999999" & vbCrLf)
        Dim standIn = Path.Combine(work, "exe", "UniversP.EXE")
        ' UniversP.EXE is replaced by a shell script that writes its arguments into printed.txt,
        ' which is checked at the end of the test.
        IO.File.WriteAllText(standIn, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & Path.Combine(work, "printed.txt") & """" & vbLf)
        Process.Start("chmod", "+x """ & standIn & """").WaitForExit()
        Dim before2 As String = Nothing
        Ui.Run(Sub()
                   My.MyProject.Forms.Form1 = Nothing
                   My.MyProject.Forms.Form2 = Nothing
                   My.MyProject.Forms.Form3 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
                   f1.Show()
                   ' Parcel 2 is read before the import so that it can be shown to be left
                   ' unchanged.
                   before2 = Parcel(f1.rtn, 2)
                   Ui.CallOn(f1, "Button_Add_Click")
                   f1.txt_add_table_nr.Text = "5"
                   Ui.CallOn(f1, "txt_add_table_nr_KeyPress", f1.txt_add_table_nr, New KeyPressEventArgs(ChrW(13)))
                   f1.txt_add_table_description.Text = "THREE FIELDS"
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f1, "txt_add_table_description_KeyPress", f1.txt_add_table_description, New KeyPressEventArgs(ChrW(13)))

                   Dim f2 = My.MyProject.Forms.Form2
                   Assert.Equal(1, f2.ListBox1.Items.Count)        ' the field a new definition starts with
                   Ui.CallOn(f2, "Button_Delete_Click", Nothing, EventArgs.Empty) ' nothing selected: refused
                   f2.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f2, "Button_Delete_Click")
                   Add_Field(f2, "1", "1", "3")
                   Add_Field(f2, "2", "1", "4")
                   Add_Field(f2, "3", "1", "7", "0", "500000")
                   f2.ListBox1.SelectedIndex = 2                   ' changed as read back: the limit stays
                   Assert.Equal("500000", f2.txt_high_limit.Text)
                   Ui.CallOn(f2, "Button_Add_Click")
                   Ui.CallOn(f2, "Button_Save_Click")

                   ' The run needs table 5 selected, so the list entry starting with " 005" is
                   ' looked up.
                   f1.ListBox1.SelectedIndex = f1.ListBox1.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString().StartsWith(" 005"))
                   Ui.CallOn(f1, "Button_Run_Click")
                   Dim f3 = My.MyProject.Forms.Form3
                   Assert.Equal(3, f3.ListBox1.Items.Count)
                   ' Comma separation is the default for a new run.
                   Assert.True(f3.rb_comma.Checked)
                   f3.txt_import_pathfile.Text = csv
                   ' Save writes the options to U811N005.CTL, which is read after Ui.Run ends.
                   Ui.CallOn(f3, "Button_Save_Click")
                   Ui.Messages.Clear()
                   Ui.CallOn(f3, "Button_Start_Click")
                   Assert.Equal(1, Ui.Messages.Count)              ' only the closing count
                   Assert.Contains("2 records read, 1 errors", Ui.Messages(0))
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f3, "Button_Quit_Click")
                   ' The valid record updates parcel 1, while parcel 2 keeps its old owner and
                   ' value because its record failed the limit.
                   Assert.Equal("ADAMS NEW/150000", Parcel(f1.rtn, 1))
                   Assert.Equal(before2, Parcel(f1.rtn, 2))
               End Sub)
        ' Code page 28591 maps each byte to one character, so byte offsets and string indexes
        ' agree.
        Dim ctl = IO.File.ReadAllText(Path.Combine(work, "U811N005.CTL"), Text.Encoding.GetEncoding(28591))
        Assert.Equal(ChrW(3), ctl(1))                      ' comma
        ' The import path is stored from character 50 on.
        Assert.Equal(csv, ctl.Substring(50).Trim())
        Dim report = IO.File.ReadAllText(Path.Combine(work, "UVBP811.001"))
        Assert.Contains("Record 2", report)
        Assert.Contains("High Limit Exceeded", report)
        Assert.DoesNotContain("Record 1", report)
        ' The report is sent out through UniversP with /YES /VALGEN and the report's path.
        Assert.Contains("/YES /VALGEN=" & work & "\UVBP811.001", IO.File.ReadAllText(Path.Combine(work, "printed.txt")))
    End Sub

    <Fact>
    Public Sub Load_without_the_NC_file_closes_and_gives_up_the_index_lock()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   IO.File.Delete(Path.Combine(work, "U020NC70.USR"))
                   My.MyProject.Forms.Form1 = Nothing
                   My.MyProject.Forms.Form1.Show()
                   Assert.Equal(0, CInt(IO.File.ReadAllBytes(Path.Combine(work, "U811NX70.USR"))(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub Line_detail_print_of_fifty_records_goes_on_to_a_second_page()
        Ui.Run(Sub()
                   Dim work = SampleData.NewWorkFolder()
                   ' Each record is 48 characters long (1+1+20+21+1+1+1+1+1), the same length as
                   ' the 48-space header written in front of the 50 records.
                   Dim rec = ChrW(1) & ChrW(3) & "NAME".PadRight(20) & "TEXT".PadRight(21) & ChrW(10) & ChrW(0) & ChrW(1) & ChrW(0) & ChrW(0)
                   IO.File.WriteAllText(Path.Combine(work, "U811N009"), Space(48) & String.Concat(Enumerable.Repeat(rec, 50)), Text.Encoding.GetEncoding(28591))
                   My.MyProject.Forms.Form1 = Nothing
                   Dim f1 = My.MyProject.Forms.Form1
                   f1.Show()
                   f1.ul = 9
                   GetType(Form1).GetField("printFont", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f1, New Font("Courier New", 7))
                   f1.PrintDocument2.PrintController = New PreviewPrintController
                   f1.PrintDocument2.Print()
                   ' Fifty line-detail records do not fit on one page at this font, so the preview
                   ' holds two pages.
                   Assert.Equal(2, CType(f1.PrintDocument2.PrintController, PreviewPrintController).GetPreviewPageInfo().Length)
               End Sub)
    End Sub
End Class

End Namespace
