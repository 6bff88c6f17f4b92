Namespace Global.UV200N75

''' <summary>
''' Work prepares a folder and clears the default forms; Start adds the shown Form1. Tests then
''' drive Form3's command lines one at a time through Execute_Commands and check its fields, the
''' print file and the messages.
''' </summary>
Public Class P019_Tests
    ''' <summary>
    ''' A fresh work folder whose station block runs procedure 1 over the first three parcels;
    ''' with a batch file the program runs it unattended at start.
    ''' </summary>
    Private Shared Function Work(Optional batch As Boolean = False) As String
        Dim folder = SampleData.NewWorkFolder()
        Ui.Messages.Clear()
        Dim u011 = Path.Combine(folder, "U011NS70.USR")
        Dim block = File.ReadAllBytes(u011)
        ' Writes the Short 3 as two bytes at offset 450, (1 * 50 + 50) * 4 + 50, leaving the rest
        ' of the block as shipped.
        BitConverter.GetBytes(CShort(3)).CopyTo(block, (1 * 50 + 50) * 4 + 50)
        File.WriteAllBytes(u011, block)
        If batch Then File.WriteAllLines(Path.Combine(folder, "U040NDAT.001"), {"1", "1", "200", "0", "0", "0", "0", "N"})
        ' Clearing the default instances before Form1 is read gives each test new forms, with none
        ' left by an earlier test.
        UV200N75.My.MyProject.Forms.Dialog1 = Nothing
        UV200N75.My.MyProject.Forms.Form3 = Nothing
        UV200N75.My.MyProject.Forms.Form1 = Nothing
        Return folder
    End Function

    Private Shared Function Start() As Form1
        Work()
        Dim f = UV200N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub Procedure_runs_over_three_parcels_to_the_screen_and_the_print_file()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV200N75.My.MyProject.Forms.Form3
                   ' run up to the Q line, so the print file can be read before quit asks about it
                   r.current_command_seq_nr = 1
                   While Not r.univers_data(r.current_command_seq_nr).StartsWith("Q")
                       r.Execute_Commands()
                   End While
                   ' The print file is written through this StreamWriter; flushing is needed for
                   ' ReadAllText to see every line before the quit handles the file.
                   Dim sw = CType(Ui.FieldOf(r, "sw"), StreamWriter)
                   sw.Flush()
                   Dim printed = File.ReadAllText(CStr(Ui.FieldOf(r, "print_pathfile")))
                   ' The queued No answers the quit's prompt about the print file, so the file is
                   ' then deleted.
                   Ui.Answers.Enqueue(DialogResult.No)
                   r.Execute_Commands()
                   Dim screen = CType(Ui.FieldOf(r, "disp_line"), String())
                   Dim parcels = {({"01-001-0001", "160,600"}), ({"01-001-0002", "136,900"}), ({"01-002-0001", "795,100"})}
                   ' Each parcel prints as its id, a space, the value right-aligned in 11
                   ' characters and " CHECKED", each line ending in CRLF.
                   Assert.Equal(String.Concat(parcels.Select(Function(p) p(0) & " " & p(1).PadLeft(11) & " CHECKED" & vbCrLf)), printed)
                   For i = 0 To 2
                       ' Screen lines start at index 1, so parcel i sits in disp_line(i + 1);
                       ' trailing blanks are trimmed before comparing.
                       Assert.Equal(parcels(i)(0), RTrim(screen(i + 1)))
                   Next
                   Assert.True(r.processed_quit)
                   ' answering No deletes the print file
                   Assert.False(File.Exists(CStr(Ui.FieldOf(r, "print_pathfile"))))
               End Sub)
    End Sub

    <Fact>
    Public Sub Batch_run_leaves_the_station_unlocked_and_deletes_the_batch_file()
        Ui.Run(Sub()
                   Dim folder = Work(batch:=True)
                   ' The answer is queued before Show because the batch procedure runs while the
                   ' form starts, and its quit asks about the print file.
                   Ui.Answers.Enqueue(DialogResult.No)
                   Dim f = UV200N75.My.MyProject.Forms.Form1
                   f.Show()
                   Assert.False(File.Exists(Path.Combine(folder, "U040NDAT.001")))
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("You have created a Print file"))
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(folder, "U203NX70.USR"))(0))
                   Assert.Equal(0, File.ReadAllBytes(Path.Combine(folder, "U095NX70.USR"))(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Zero_keeps_each_slot_type_and_include_loads_a_value_table_once()
        Ui.Run(Sub()
                   Dim f = Start()
                   Dim ascii = System.Text.Encoding.ASCII
                   ' value table 1: two text rows, one column, one element of 6 characters
                   File.WriteAllBytes(f.data_path & "U202N001.USR", {2, 3, 23, 2}.Select(Function(b) CByte(b)).Concat(ascii.GetBytes("ROW".PadRight(8, Chr(0)))) _
                       .Concat({1, 1, 2, 0}.Select(Function(b) CByte(b))).Concat(New Byte(7) {}).Concat({6, 1, 1, 106}.Select(Function(b) CByte(b))) _
                       .Concat(New Byte(139) {}).Concat(ascii.GetBytes("A".PadRight(24, Chr(0)) & "B".PadRight(24, Chr(0)))).Concat({1, 0}.Select(Function(b) CByte(b))).Concat(New Byte(21) {}).ToArray())
                   ' Two elements of six bytes each: ALPHA plus one zero byte, BETA plus two.
                   File.WriteAllBytes(f.data_path & "U202N001", ascii.GetBytes("ALPHA" & Chr(0) & "BETA" & Chr(0) & Chr(0)))
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV200N75.My.MyProject.Forms.Form3
                   ' One unknown command letter, three lines setting slots 30 to 32 with types 2,
                   ' 1 and 4, a zero over slots 30 to 33, and the same include twice.
                   Dim lines = {"X 1", "s 2 30 7", "s 1 31 ABC", "s 4 32 2.5", "z a30 a33", "( a1", "( a1"}
                   For i = 0 To lines.Length - 1
                       r.univers_data(i + 1) = lines(i)
                   Next
                   r.current_command_seq_nr = 1
                   For i = 0 To lines.Length - 1
                       r.Execute_Commands()
                   Next
                   ' the bad letter was reported and skipped
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Invalid Command"))
                   ' Seven lines, the invalid one included, leave the pointer at 8: the bad line
                   ' is skipped, not retried.
                   Assert.Equal(lines.Length + 1, r.current_command_seq_nr)
                   ' Zeroing keeps each slot's type: the Short becomes Short 0, the text a single
                   ' blank, the Double 0.0, and slot 33, never set, stays Nothing.
                   Assert.Equal({CObj(CShort(0)), " ", 0.0R, Nothing}, {r.univers_data_ms(30), r.univers_data_ms(31), r.univers_data_ms(32), r.univers_data_ms(33)})
                   ' The second include finds table 1 loaded already, so only one value-table slot
                   ' is used, and slot 0 points at table 1.
                   Assert.Equal(1, r.uit_next_avail)
                   Assert.Equal(CShort(1), CType(Ui.FieldOf(r, "uit_pointer"), Short())(0))
                   ' Index 1 is the second row, so its header is B and its element BETA, with the
                   ' zero padding dropped.
                   Assert.Equal("B", CType(Ui.FieldOf(r, "uit_row_hdr_value"), Object(,))(0, 1))
                   Assert.Equal("BETA", CType(Ui.FieldOf(r, "uit_element"), Object(,,,))(0, 1, 0, 0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Print_of_a_storage_value_by_its_own_width_and_by_a_format_number_goes_on()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV200N75.My.MyProject.Forms.Form3
                   Dim lines = {"s 1 31 ABC", "s 2 30 1234", "P 031 00 256  <", "P 030 00 001  <"}
                   For i = 0 To lines.Length - 1
                       r.univers_data(i + 1) = lines(i)
                   Next
                   r.current_command_seq_nr = 1
                   Ui.Messages.Clear()
                   ' a failure would offer to quit the run: No goes on to the next line
                   For i = 1 To 4
                       ' Four queued No answers cover any failure prompt; leftovers are cleared
                       ' afterwards so no later prompt takes one.
                       Ui.Answers.Enqueue(DialogResult.No)
                   Next
                   For i = 0 To lines.Length - 1
                       r.Execute_Commands()
                   Next
                   Ui.Answers.Clear()
                   ' width 00 takes the value's own length; format 1 (###,###,###) takes its 32 characters
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   ' ABC keeps its own 3 characters; 1234 formatted as 1,234 is right-aligned in
                   ' 11 and the field filled out to 32.
                   Assert.Equal("ABC" & "1,234".PadLeft(11).PadRight(32), CStr(Ui.FieldOf(r, "print_buffer")))
               End Sub)
    End Sub

    <Fact>
    Public Sub Nearest_row_to_a_key_below_the_first_header_is_the_first_row()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' value table 1: rows 10 and 20 (Short, nearest), one direct column, one Short element
                   Dim hdr = Function(v As Integer) New Byte() {CByte(v), 0}.Concat(New Byte(21) {})
                   File.WriteAllBytes(f.data_path & "U202N001.USR", {2, 1, 2, 2}.Select(Function(b) CByte(b)).Concat(System.Text.Encoding.ASCII.GetBytes("ROW".PadRight(8, Chr(0)))) _
                       .Concat({1, 1, 2, 0}.Select(Function(b) CByte(b))).Concat(New Byte(7) {}).Concat({2, 1, 1, 1}.Select(Function(b) CByte(b))) _
                       .Concat(New Byte(139) {}).Concat(hdr(10)).Concat(hdr(20)).Concat(hdr(1)).ToArray())
                   ' The element file holds the bytes 100,0 and 200,0, one Short per row.
                   File.WriteAllBytes(f.data_path & "U202N001", {100, 0, 200, 0}.Select(Function(b) CByte(b)).ToArray())
                   Ui.CallOn(f, "Button_Start_Click")
                   Dim r = UV200N75.My.MyProject.Forms.Form3
                   Dim lines = {"s 2 30 0", "( a1", "t a1 030 a2 a1 a1"}
                   For i = 0 To lines.Length - 1
                       r.univers_data(i + 1) = lines(i)
                   Next
                   r.current_command_seq_nr = 1
                   Ui.Messages.Clear()
                   ' Two No answers cover any failure prompt from the three lines; leftovers are
                   ' cleared afterwards.
                   For i = 1 To 2
                       Ui.Answers.Enqueue(DialogResult.No)
                   Next
                   For i = 0 To lines.Length - 1
                       r.Execute_Commands()
                   Next
                   Ui.Answers.Clear()
                   ' key 2 lies below the first header: its nearest row is row 10
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
                   ' The lookup returns 100, row 10's element, and stores it in slot 30 as a
                   ' Short.
                   Assert.Equal(CObj(CShort(100)), r.univers_data_ms(30))
               End Sub)
    End Sub
End Class

End Namespace
