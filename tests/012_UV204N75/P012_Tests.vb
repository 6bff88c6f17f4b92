Namespace Global.UV204N75

Public Class P012_Tests
    ''' <summary>A fresh work folder with an empty value-table index (or the shipped one), and Form1 loaded as My.Application starts it.</summary>
    Private Shared Function Start(Optional shipped As Boolean = False) As Form1
        ' Each Start uses a new work folder, so tables added by one test never appear in another.
        Dim work = SampleData.NewWorkFolder()
        ' The index as a new installation holds it: free lock, no tables, 75-byte header.
        If Not shipped Then File.WriteAllBytes(Path.Combine(work, "U202NX70.USR"), New Byte(77) {})
        UV204N75.My.MyProject.Forms.Form2 = Nothing
        UV204N75.My.MyProject.Forms.Form3 = Nothing
        ' Dropping all three default instances makes the next read of each form construct a new
        ' one, so no arrays or selections carry over between Start calls.
        UV204N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV204N75.My.MyProject.Forms.Form1
        ' Form1 is never shown, so its Load handler is called directly to run its start-up code.
        Ui.CallOn(f, "Form1_Load")
        Return f
    End Function

    ''' <summary>Adds table nr through Form1's add boxes, then gives it 2 rows, 3 columns and 2 elements (Short, Single).</summary>
    Private Shared Sub Add_Table(f As Form1, nr As Integer, scale As Integer)
        ' These steps follow the user's path: open the add boxes, type the number, and leave the
        ' box so its Leave check runs.
        Ui.CallOn(f, "Button_Add_Click")
        f.txt_add_table_nr.Text = CStr(nr)
        Ui.CallOn(f, "txt_add_table_nr_Leave")
        f.txt_add_table_description.Text = "TABLE " & nr
        ' Ui.Answers hands out queued dialog results in order, and this Yes is queued for any
        ' dialog that Process_Add_Table raises.
        Ui.Answers.Enqueue(System.Windows.Forms.DialogResult.Yes)
        f.Process_Add_Table()
        Dim t = UV204N75.My.MyProject.Forms.Form2
        ' The new table's contents live in Form2's ud_ arrays, which are filled here directly
        ' rather than through its screen.
        t.ud_row_count = 2 : t.ud_col_count = 3 : t.ud_cell_element_count = 2
        t.ud_cell_element_type(1) = 2 : t.ud_cell_element_desc(1) = "RATE"
        For r = 0 To 1
            ' Row headers become 10 and 20. Column headers become 1, 2 and 3, rewritten
            ' identically on each row pass.
            t.ud_row_hdr_value(r) = CShort(10 * (r + 1))
            For c = 0 To 2
                t.ud_col_hdr_value(c) = CShort(c + 1)
                ' Element 0 numbers the cells row by row, times scale: at scale 100, row 1 column
                ' 2 gets 100 * (3 + 2 + 1) = 600. Element 1 is scale * (r + c) + 0.5, so the same
                ' cell gets 300.5.
                t.ud_element(r, c, 0) = CShort(scale * (r * 3 + c + 1))
                t.ud_element(r, c, 1) = CSng(scale * (r + c) + 0.5)
            Next
        Next
        ' Unload_Table stores the arrays under the table, which Load_Table later reads back.
        t.Unload_Table()
    End Sub

    <Fact>
    Public Sub Table_exported_and_imported_into_another_table_keeps_headers_and_cells()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 100)
                   Add_Table(f, 2, 0)
                   Assert.Equal(2, f.ListBox1.Items.Count)
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   Dim export = Path.Combine(f.data_path, "vt1.txt")
                   f.dialog_export_pathfile = export
                   ' ul picks the table the export works on.
                   f.ul = 1
                   t.Process_Export_Value_Table()
                   Dim lines = File.ReadAllLines(export)
                   ' The first line is the table number followed by the column headers. Each row
                   ' then takes two lines: its header with element 0's cells, then its header with
                   ' element 1's cells. For table 1 at scale 100, row 10 gives 100, 200, 300 and
                   ' 0.5, 100.5, 200.5.
                   Assert.Equal({"1,1,2,3", "10,100,200,300", "10,0.5,100.5,200.5", "20,400,500,600", "20,100.5,200.5,300.5"}, lines)
                   ' The import takes a file only for the table number it names.
                   lines(0) = "2" & lines(0).Substring(1)
                   ' Each line is written back ending in CRLF.
                   File.WriteAllText(export, String.Join(vbCrLf, lines) & vbCrLf)
                   f.dialog_import_pathfile = export
                   ' The import targets table 2, whose cells hold only 0 and 0.5 because it was
                   ' added at scale 0.
                   f.ul = 2
                   t.Process_Import_Value_Table()
                   ' Reloading table 2 shows what the import saved, not what was left in the
                   ' arrays.
                   t.Load_Table()
                   Assert.Equal(CShort(20), t.ud_row_hdr_value(1))
                   Assert.Equal(CShort(3), t.ud_col_hdr_value(2))
                   Assert.Equal(CShort(600), t.ud_element(1, 2, 0))
                   ' 200.5 comes from table 1, so it can be here only if the import replaced table
                   ' 2's 0.5.
                   Assert.Equal(200.5F, t.ud_element(0, 2, 1))
                   Assert.Equal(300.5F, t.ud_element(1, 2, 1))
               End Sub)
    End Sub

    <Fact>
    Public Sub Export_that_fails_does_not_take_the_next_export()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   ' Table 1 is saved with zero rows, which is what makes its export fail below.
                   t.ud_row_count = 0
                   t.Unload_Table()
                   ' Adding table 2 refills the Form2 arrays with a full 2 by 3 table.
                   Add_Table(f, 2, 1)
                   ' Clearing first means the failure message checked next comes from this export.
                   Ui.Messages.Clear()
                   f.dialog_export_pathfile = Path.Combine(f.data_path, "vt1.txt")
                   f.ul = 1
                   t.Process_Export_Value_Table()
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Process_Export_Value_Table rtn failed"))
                   f.dialog_export_pathfile = Path.Combine(f.data_path, "vt2.txt")
                   f.ul = 2
                   t.Process_Export_Value_Table()
                   ' The file starts with table 2's number, so the earlier failure did not stop or
                   ' redirect this export.
                   Assert.Equal("2,1,2,3", File.ReadAllLines(f.dialog_export_pathfile)(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Import_that_fails_does_not_take_the_next_import()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   Dim import = Path.Combine(f.data_path, "vt1.txt")
                   ' The cell x is not a number, and the file has only one row line, so this
                   ' import fails.
                   File.WriteAllText(import, "1,1,2,3" & vbCrLf & "10,x,2,3" & vbCrLf)
                   f.dialog_import_pathfile = import
                   f.ul = 1
                   Ui.Messages.Clear()
                   t.Process_Import_Value_Table()
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Process_Import_Value_Table rtn failed"))
                   ' This file is well formed: a header line, then two lines for each of rows 10
                   ' and 20.
                   File.WriteAllText(import, "1,1,2,3" & vbCrLf & "10,7,8,9" & vbCrLf & "10,1,1,1" & vbCrLf & "20,4,5,6" & vbCrLf & "20,1,1,1" & vbCrLf)
                   t.Process_Import_Value_Table()
                   t.Load_Table()
                   ' 9 is the third value on row 10's first line, which is element 0 at row index
                   ' 0, column index 2.
                   Assert.Equal(CShort(9), t.ud_element(0, 2, 0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Sorting_row_headers_moves_the_cells_with_them()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   ' Before sorting, row 0 (header 10) holds 1, 2, 3 and row 1 (header 20) holds
                   ' 4, 5, 6. Raising row 0's header to 30 moves it after 20.
                   t.ud_row_hdr_value(0) = CShort(30)
                   t.Sort_Row_Hdr()
                   Assert.Equal({CShort(20), CShort(30)}, {t.ud_row_hdr_value(0), t.ud_row_hdr_value(1)})
                   Assert.Equal({CShort(4), CShort(5), CShort(6)}, {t.ud_element(0, 0, 0), t.ud_element(0, 1, 0), t.ud_element(0, 2, 0)})
                   ' Row 1 now holds the cells that were row 0's.
                   Assert.Equal(CShort(1), t.ud_element(1, 0, 0))
               End Sub)
    End Sub

    <Fact>
    Public Sub Excel_export_letters_columns_past_Z_and_import_reads_a_sheet()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   ' A 27th column pushes the sheet past Z. Column A holds the row headers, so
                   ' column index c lands in sheet column c + 2 and header 27 goes to AB.
                   t.ud_col_count = 27
                   For c = 0 To 26
                       t.ud_col_hdr_value(c) = CShort(c + 1)
                       t.ud_element(0, c, 0) = CShort(0) : t.ud_element(1, c, 0) = CShort(0)
                       t.ud_element(0, c, 1) = 0F : t.ud_element(1, c, 1) = 0F
                   Next
                   ' Only this cell is non-zero. Finding 77 in AB4 confirms both the column
                   ' letters and the row layout: sheet row 1 holds the headers, rows 2 and 3 hold
                   ' row 0's two elements, and row 4 holds row 1's element 0.
                   t.ud_element(1, 26, 0) = CShort(77)
                   t.Unload_Table()
                   f.ul = 1
                   t.Export_Excel()
                   Dim sheet = CType(Ui.FieldOf(t, "worksheet"), Microsoft.Office.Interop.Excel._Worksheet)
                   Assert.Equal("26", sheet.Range("AA1").Value2)
                   Assert.Equal("27", sheet.Range("AB1").Value2)
                   Assert.Equal("77", sheet.Range("AB4").Value2)
                   ' A sheet saved as tab-separated text comes back through Import_Excel.
                   Dim rows = Enumerable.Range(1, 5).Select(Function(r) String.Join(vbTab, Enumerable.Range(0, 28).Select(
                       Function(c) CStr(If(sheet.Range(If(c < 26, "", Chr(64 + c \ 26)) & Chr(65 + c Mod 26) & r).Value2, ""))))).ToArray()
                   ' The lambda above names columns A to Z for c below 26 and uses two letters
                   ' otherwise, so c = 26 gives AA and c = 27 gives AB. rows(3) is sheet row 4,
                   ' where 77 becomes 88.
                   rows(3) = rows(3).Replace(vbTab & "77", vbTab & "88")
                   Dim sheetfile = Path.Combine(f.data_path, "vt1.xls")
                   ' The .xls file is tab-separated text: five lines of 28 cells.
                   File.WriteAllLines(sheetfile, rows)
                   f.dialog_import_pathfile = sheetfile
                   ' ul is still 1, so the sheet goes back into table 1.
                   t.Import_Excel()
                   t.Load_Table()
                   Assert.Equal(CShort(88), t.ud_element(1, 26, 0))
                   Assert.Equal(CShort(27), t.ud_col_hdr_value(26))
               End Sub)
    End Sub
    <Fact>
    Public Sub Cell_chosen_in_the_matrix_is_edited_and_saved()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   ' Selecting the first list entry tells Modify which table to open in Form2.
                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Modify_Click")
                   Dim t = UV204N75.My.MyProject.Forms.Form2
                   ' rb_r1c1_Click runs while rb_r2c3 is checked, and the labels then show row
                   ' header 20 and column header 3.
                   t.rb_r2c3.Checked = True
                   Ui.CallOn(t, "rb_r1c1_Click")
                   Assert.Equal({"20", "3"}, {t.lbl_row_value.Text, t.lbl_col_value.Text})
                   Assert.Equal(2, t.ListBox1.Items.Count)
                   ' Element 0 at row index 1, column index 2 is 1 * (3 + 2 + 1) = 6. Element 1
                   ' there is 1 * (1 + 2) + 0.5 = 3.5.
                   Assert.Equal("6", t.txt_element_value.Text)
                   ' The table has only two rows, so third-row buttons are disabled.
                   Assert.False(t.rb_r3c1.Enabled)
                   t.ListBox1.SelectedIndex = 1
                   Assert.Equal("3.5", t.txt_element_value.Text)
                   t.ListBox1.SelectedIndex = 0
                   t.txt_element_value.Text = "9"
                   ' The Leave handler takes the typed value, and Save writes the table.
                   Ui.CallOn(t, "txt_element_value_Leave")
                   Ui.CallOn(t, "Button_Save_Click")
                   ' Clearing the cell in memory means the 9 checked next must come from the saved
                   ' table.
                   t.ud_element(1, 2, 0) = Nothing
                   t.Load_Table()
                   Assert.Equal(CShort(9), t.ud_element(1, 2, 0))
                   Assert.Equal(3.5F, t.ud_element(1, 2, 1))
                   ' The shipped table 1 lists; a cell of its text element is edited and saved too.
                   f = Start(True)
                   Assert.Equal({"001", "PARCEL", "NAMES", "12/14/2026"}, f.ListBox1.Items(0).ToString().Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
                   Ui.CallOn(f, "Button_Modify_Click")
                   t = UV204N75.My.MyProject.Forms.Form2
                   ' Row 3, column 1 of the shipped table is parcel 01-002-0001.
                   t.rb_r3c1.Checked = True
                   Ui.CallOn(t, "rb_r1c1_Click")
                   Assert.Equal({"01-002-0001", "RIVER PLAZA"}, {t.lbl_row_value.Text, t.txt_element_value.Text})
                   t.txt_element_value.Text = "RIVER MALL"
                   Ui.CallOn(t, "txt_element_value_Leave")
                   Ui.CallOn(t, "Button_Save_Click")
                   t.Load_Table()
                   Assert.Equal("RIVER MALL", t.ud_element(2, 0, 0))
               End Sub)
    End Sub
    <Fact>
    Public Sub One_table_prints_without_a_failure()
        Ui.Run(Sub()
                   Dim f = Start()
                   Add_Table(f, 1, 1)
                   f.ListBox1.SelectedIndex = 0
                   ' The preview keeps the pages in memory, so the check needs no printer.
                   Dim preview As New System.Drawing.Printing.PreviewPrintController
                   f.PrintDocument1.PrintController = preview
                   Ui.Messages.Clear()
                   ' A Yes is queued for any dialog that Button_Print_Click raises.
                   Ui.Answers.Enqueue(System.Windows.Forms.DialogResult.Yes)
                   Ui.CallOn(f, "Button_Print_Click")
                   Assert.NotEmpty(preview.GetPreviewPageInfo())
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("failed"))
               End Sub)
    End Sub
End Class

End Namespace
