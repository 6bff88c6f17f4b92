' Handles the main list's rename, export, import, print and add-table actions, reading the table
' number from characters 2 to 4 of the selected list line. Rename, export, import and print first
' pass any pending add, copy or rename to Add_Canceled. They then set the shared ul and return_ul
' fields before Form2 does the work on the value table. Right-clicking Export, Import or Print
' switches to the Excel or preview path through the doing_excel_files and doing_preview flags.
' Adding a table builds a 74-character index record and rewrites the index file through
' Unload_Table, then resets Form2's table to a 1 by 1 default and hands control to Form3.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rename only opens the description box with the current name; Process_Rename_Table commits
    ''' the change later, when Enter is pressed in that box or focus leaves it.
    ''' </summary>
    Private Sub Button_Rename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Rename.Click

        Try
            ' Any add, copy or rename still pending is passed to Add_Canceled before this rename
            ' begins.
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If

            ' With nothing selected there is no table number to parse, so the handler stops here.
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ' List lines start with a space followed by the three-digit table number, so
            ' characters 2 to 4 give it; for " 042      ..." ul becomes 42, the slot used in
            ' univers_index_line.
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))

            return_ul = ListBox1.SelectedIndex

            ' The first 40 characters of the index record hold the description; they pass through
            ' rtn.WipeOut and lose trailing blanks before being shown for editing.
            txt_add_table_description.Text = RTrim(rtn.WipeOut(Mid(univers_index_line(ul), 1, 40)))

            txt_add_table_description.Visible = True
            Label6.Visible = True
            txt_add_table_description.Focus()
            ' This flag makes the description box's KeyPress and Leave handlers run
            ' Process_Rename_Table.
            rename_in_progress = True
            txt_add_table_description.AcceptsReturn = True
            ' Cleared so the box's Leave handler does not skip this edit because of an Enter
            ' pressed during an earlier one.
            pressed_enter_in_description_box = False
        Catch ex As Exception
            MsgBox("Button_Rename_Click rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Button_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Export.Click

        Try

            ' Windows Forms raises Click only for the left button, so this path resets the flag to
            ' text; a right click reaches Process_Export through MouseDown instead.
            doing_excel_files = False

            Process_Export()

        Catch ex As Exception
            MsgBox("Button_Export_Click rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Button_Export_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Export.MouseDown
        Try
            ' The right button exports to Excel instead of a text file.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' The flag must be set before Process_Export reads it to choose the Excel branch.
                doing_excel_files = True
                Process_Export()
            End If
        Catch ex As Exception
            MsgBox("Button_Export_MouseDown rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Public Sub Process_Export()
        Dim fileExport As New SaveFileDialog
        Dim result As MsgBoxResult

        Try

            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select a Value Table first")
                Exit Sub
            End If

            ' The default file name is the three-digit table number inside MyPath, with a
            ' separator added only when MyPath lacks a trailing backslash.
            If MyPath.EndsWith("\") = True Then
                fileExport.FileName = MyPath & Mid(ListBox1.SelectedItem.ToString, 2, 3)
            Else
                fileExport.FileName = MyPath & "\" & Mid(ListBox1.SelectedItem.ToString, 2, 3)
            End If
            fileExport.Filter = "Text Files (*.txt)|*.txt|All files (*.*)|*.*"
            fileExport.ShowHelp = False

            ' A text export asks for the file; an Excel export (right button) fills a new
            ' workbook instead.
            If doing_excel_files = False Then
                result = fileExport.ShowDialog
                ' DialogResult.OK and Cancel have the values 1 and 2, the same as MsgBoxResult.Ok
                ' and Cancel, so this comparison matches the dialog's answer.
                If result = MsgBoxResult.Ok Then
                    ' The chosen path, the table number and its list position are all set before
                    ' Form2.Process_Export_Value_Table is called.
                    dialog_export_pathfile = fileExport.FileName

                    ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                    return_ul = ListBox1.SelectedIndex

                    Form2.Process_Export_Value_Table()

                    MsgBox("Export Complete")
                    ' The progress bar is hidden only after the completion message has been
                    ' dismissed.
                    ProgressBar1.Visible = False


                End If

                If result = MsgBoxResult.Cancel Then
                    MsgBox("you have canceled the export")
                    Exit Sub
                End If
            Else
                ' The Excel path shows no file dialog here; it only sets the table number and list
                ' position and leaves the rest to Form2.Export_Excel.
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                return_ul = ListBox1.SelectedIndex
                Form2.Export_Excel()
            End If

        Catch ex As Exception
            MsgBox("Process_Export rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Button_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Import.Click
        Try

            ' As with Export, a left click always takes the text path.
            doing_excel_files = False
            Process_Import()


        Catch ex As Exception
            MsgBox("Button_Import_Click rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub
    Private Sub Button_Import_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Import.MouseDown

        Try
            ' The right button imports from an Excel file instead of a text file.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_excel_files = True
                Process_Import()
            End If
        Catch ex As Exception
            MsgBox("Button_Import_MouseDown rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Public Sub Process_Import()
        Dim fileImport As New OpenFileDialog
        Dim result As MsgBoxResult
        Try

            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select a Value Table first")
                Exit Sub
            End If

            ' Only the text path gets a default ".txt" name and a filter; the Excel path still
            ' shows the dialog, but with neither set.
            If MyPath.EndsWith("\") = True Then
                If doing_excel_files = False Then
                    fileImport.FileName = MyPath & Mid(ListBox1.SelectedItem.ToString, 2, 3) & ".txt"
                End If
            Else
                If doing_excel_files = False Then
                    fileImport.FileName = MyPath & "\" & Mid(ListBox1.SelectedItem.ToString, 2, 3) & ".txt"
                End If
            End If
            If doing_excel_files = False Then
                fileImport.Filter = "Text Files (*.txt)|*.txt|Excel files (*.xls)|*.xls|All files (*.*)|*.*"
            End If
            fileImport.ShowHelp = False

            result = fileImport.ShowDialog
            If result = MsgBoxResult.Ok Then
                ' The chosen path, ul and return_ul are all set before either Form2 import routine
                ' runs.
                dialog_import_pathfile = fileImport.FileName

                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                return_ul = ListBox1.SelectedIndex

                If doing_excel_files = False Then
                    Form2.Process_Import_Value_Table()

                    ' Here the progress bar is hidden before the completion message, unlike the
                    ' export path.
                    ProgressBar1.Visible = False
                    MsgBox("Import Complete")
                Else
                    Form2.Import_Excel()
                    MsgBox("Import Complete")
                End If

            End If

            If result = MsgBoxResult.Cancel Then
                MsgBox("you have canceled the import")
            End If

        Catch ex As Exception
            MsgBox("Process_Import rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Button_Print_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try

            ' A right click previews on screen instead of sending the job to the printer.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Process_Print_Button()
            End If

        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click

        Try

            ' A left click prints through the print dialog rather than the preview.
            doing_preview = False
            Process_Print_Button()


        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Public Sub Process_Print_Button()
        Dim result As MsgBoxResult
        Dim printresult As System.Windows.Forms.DialogResult
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If

            ' With no selection the whole table listing is printed ("s") starting at ul = 1; with
            ' a selection only that table is printed ("d"), after Form2.Load_Table has loaded it.
            If ListBox1.SelectedItem = Nothing Then
                result = MsgBox("You have selected to print all Table Listings", MsgBoxStyle.YesNo, "Print Selection")
                If result = MsgBoxResult.Yes Then
                    printFont = New System.Drawing.Font("Courier New", 7)
                    ul = 1
                    which_to_print = "s"

                Else
                    Exit Sub
                End If
            Else
                result = MsgBox("You have selected entry nr " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & " to be printed", MsgBoxStyle.YesNo, "Print Selection")
                If result = MsgBoxResult.Yes Then
                    printFont = New System.Drawing.Font("Courier New", 7)
                    ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                    return_ul = ListBox1.SelectedIndex
                    ' A single-table print starts with doing_multi_pages_2 cleared.
                    doing_multi_pages_2 = False
                    which_to_print = "d"

                    ' Form2.Load_Table runs only after ul and return_ul point at the chosen table.
                    Form2.Load_Table()
                Else
                    Exit Sub
                End If
            End If

            ' The page counters and do_i_print_this_page start fresh for every job.
            print_page_count = 1
            what_page_am_i_on = 1

            do_i_print_this_page = True


            Select Case which_to_print
                Case "d"
                    ' Only the single-table print lets the user choose a page range.
                    PrintDialog1.AllowSomePages = True
                Case "s"
                    PrintDialog1.AllowSomePages = False

            End Select

            PrintDialog1.ShowHelp = True : PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"

            ' The orientation is applied from set_landscape again for every job.
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            printFont = New System.Drawing.Font("Courier New", 7)

            If doing_preview = True Then

                ' Prep_Detail_Print runs in both modes and for the listing as well as a single
                ' table; on the printer path it runs only after the dialog returns OK.
                Prep_Detail_Print()

                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
            Else
                printresult = PrintDialog1.ShowDialog()
                If printresult = System.Windows.Forms.DialogResult.OK Then
                    Prep_Detail_Print()
                    PrintDocument1.Print()
                End If
            End If

            ' Resetting the range after each job makes the next print dialog open on all pages
            ' rather than the range chosen last time.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0

            PrintDialog1.PrinterSettings.PrintRange = Printing.PrintRange.AllPages



        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub


    ''' <summary>
    ''' Rewrites the whole index file from memory: the index lock, the table count, a 12-character
    ''' timestamp buffer, then one record per used table number in ascending order.
    ''' </summary>
    Public Sub Unload_Table()
        Dim i As Integer = 1
        Dim delivered_max_tables As Integer = 0

        Try

            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Write)

            FilePut(1, univers_index_index_lock)
            FilePut(1, univers_index_max_tables)

            ' DateString is mm-dd-yyyy and TimeString is hh:mm:ss, so characters 1 to 12 of the
            ' buffer become yymmddhhmmss, with the year's last two digits first.
            Mid$(univers_index_first_buffer, 1, 2) = Mid(DateString, 9, 2)
            Mid$(univers_index_first_buffer, 3, 2) = Mid(DateString, 1, 2)
            Mid$(univers_index_first_buffer, 5, 2) = Mid(DateString, 4, 2)
            Mid$(univers_index_first_buffer, 7, 2) = Mid(TimeString, 1, 2)
            Mid$(univers_index_first_buffer, 9, 2) = Mid(TimeString, 4, 2)
            Mid$(univers_index_first_buffer, 11, 2) = Mid(TimeString, 7, 2)
            ' Passing False writes a string with no length prefix, so the fixed widths of these
            ' fields alone define the file layout.
            FilePut(1, univers_index_first_buffer, , False)

            ' Each record is univers_index_lock, the table number as three digits, then the stored
            ' line; empty slots are skipped.
            Do While i <= 999

                If univers_index_line(i) <> Nothing Then

                    FilePut(1, univers_index_lock)
                    FilePut(1, Format(i, "000"), , False)
                    FilePut(1, univers_index_line(i), , False)
                    delivered_max_tables = delivered_max_tables + 1
                    ' The loop stops once univers_index_max_tables records are written, so a count
                    ' lower than the filled slots drops the later tables, and a count of zero
                    ' never matches, so every filled slot is written.
                    If delivered_max_tables = univers_index_max_tables Then
                        Exit Do
                    End If
                End If
                i = i + 1

            Loop

            FileClose(1)

        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub txt_add_table_nr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_nr.KeyPress
        Try

            ' Enter validates the number at once and moves on to the description box.
            If e.KeyChar = Chr(Keys.Enter) Then

                ' A CInt failure on non-numeric text lands in the same Catch as the range check,
                ' so "abc" and "0" both give the range message and clear the box.
                add_table_nr = CInt(txt_add_table_nr.Text)
                If add_table_nr < 1 Or add_table_nr > 999 Then
                    Throw New ArgumentOutOfRangeException("add_table_nr")
                End If
                ' This flag lets the Leave raised when focus moves skip a second check of the same
                ' number.
                pressed_enter_in_nr_box = True
                ' Marking the key handled stops the Enter character from reaching the text box.
                e.Handled = True

                txt_add_table_description.Focus()
            End If

        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try

    End Sub

    Private Sub txt_add_table_nr_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_add_table_nr.Leave
        Try

            ' The flag is a one-shot skip: it is cleared here, so the next Leave validates again.
            If pressed_enter_in_nr_box = True Then
                pressed_enter_in_nr_box = False
                Exit Sub
            End If
            add_table_nr = CInt(txt_add_table_nr.Text)
            If add_table_nr < 1 Or add_table_nr > 999 Then
                Throw New ArgumentOutOfRangeException("add_table_nr")
            End If
        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try

    End Sub

    Private Sub txt_add_table_description_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_description.KeyPress
        Try

            ' Enter commits whichever of add, copy or rename is pending.
            If e.KeyChar = Chr(Keys.Enter) Then

                ' Set before the commit so that the Leave raised when focus later moves does not
                ' commit a second time.
                pressed_enter_in_description_box = True
                If add_in_progress = True Then
                    Process_Add_Table()
                End If
                If copy_in_progress = True Then
                    Process_Copy_Table()
                End If
                If rename_in_progress = True Then
                    Process_Rename_Table()
                End If
                e.Handled = True

            End If


        Catch ex As Exception
            MsgBox("txt_add_table_description_KeyPress rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub txt_add_table_description_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_description.Leave
        Try

            ' One-shot skip matching the Enter flag, cleared so the next edit is committed on
            ' Leave.
            If pressed_enter_in_description_box = True Then
                pressed_enter_in_description_box = False
                Exit Sub
            End If



            ' Leaving the box without pressing Enter also commits the pending add, copy or rename.
            If add_in_progress = True Then
                Process_Add_Table()
            End If
            If copy_in_progress = True Then
                Process_Copy_Table()
            End If
            If rename_in_progress = True Then
                Process_Rename_Table()
            End If

        Catch ex As Exception
            MsgBox("txt_add_table_description_Leave rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Confirms the number and description, builds the new index record, saves the index, then
    ''' clears Form2's table to a 1 by 1 default and opens Form3 to edit it.
    ''' </summary>
    Public Sub Process_Add_Table()
        Dim result As MsgBoxResult
        Dim qry As String
        Dim pathfile As String
        Dim i As Integer
        Try

            result = MsgBox("You have entered " & Chr(13) & _
                            "Table number = " & Format(add_table_nr, "000") & Chr(13) & _
                            "Table Descripiton = " & txt_add_table_description.Text, _
                            MsgBoxStyle.YesNo, "Is this Correct?")
            If result = MsgBoxResult.Yes Then

                ' A number whose index slot already holds a record is refused and the add is
                ' cancelled.
                If univers_index_line(add_table_nr) <> Nothing Then
                    MsgBox("Table already exists.")
                    Add_Canceled()
                    Exit Sub

                End If

                ListBox1.BeginUpdate()

                ' DateString is mm-dd-yyyy, so characters 7 to 10 give the year, 1 to 2 the month
                ' and 4 to 5 the day.
                univers_index_date_yr = CInt(Mid(DateString, 7, 4))
                univers_index_date_mo = CInt(Mid(DateString, 1, 2))
                univers_index_date_da = CInt(Mid(DateString, 4, 2))

                ' The date is packed into two bytes. date1 = ((year - 1900) Mod 128) * 2 + month \
                ' 8, and date2 = (month Mod 8) * 32 + day. For example, year offset 110, month 10,
                ' day 5 gives date1 = 221 and date2 = 69. The year has 7 bits, so 2028 stores 0
                ' again and the list adds the 128 years back.
                univers_index_date1 = CByte(((univers_index_date_yr - 1900) Mod 128) * 2 + Int(univers_index_date_mo / 8))
                ' Both values fit in a Byte: date1 is at most 127 * 2 + 1 = 255 and date2 at most
                ' 7 * 32 + 31 = 255.
                univers_index_date2 = CByte((univers_index_date_mo - Int(univers_index_date_mo / 8) * 8) * 32 + univers_index_date_da)

                ' The Mid$ statement copies into a 40-space buffer, padding a short description
                ' and cutting a longer one to 40 characters so the list columns line up.
                bypass_buffer = StrDup(40, " ")
                Mid$(bypass_buffer, 1, 40) = txt_add_table_description.Text
                txt_add_table_description.Text = bypass_buffer

                ' The line is a space, the three-digit number, six spaces, the 40-character
                ' description, a space and mm/dd/yyyy; the leading space keeps the number at
                ' characters 2 to 4, where the other handlers parse it.
                ListBox1.Items.Add(" " & Format(add_table_nr, "000").ToString & _
                                           "      " & txt_add_table_description.Text & _
                                           " " & Format(univers_index_date_mo, "00") & _
                                           "/" & Format(univers_index_date_da, "00") & _
                                           "/" & univers_index_date_yr)

                ListBox1.EndUpdate()
                ' Selecting the new last item lets ul and return_ul be read back from it further
                ' down.
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1

                qry = rtn.temp_value_table_data & "." & Format(lsn, "000") ' the system (in memory) file is a temp disk file with a pathfile of this temp disk file name

                pathfile = MyPath & "\" & qry
                ' A leftover temp file is removed so the record is built in an empty file.
                If System.IO.File.Exists(pathfile) = True Then
                    System.IO.File.Delete(pathfile)
                End If

                FileOpen(2, pathfile, OpenMode.Binary, OpenAccess.Default)

                ' The description is trimmed and then null-padded to 40 bytes, filling record
                ' bytes 1 to 40.
                qry = rtn.Pad_With_Nulls(RTrim(txt_add_table_description.Text), 40)
                FilePut(2, qry, , False) '1-40 = Table Description

                FilePut(2, univers_index_date1) '41 & 42 = date 1 & 2
                FilePut(2, univers_index_date2)

                ' 32 nulls complete the record at 74 bytes: 40 + 2 + 32.
                FilePut(2, Microsoft.VisualBasic.StrDup(32, Chr(0)), , False)
                ' Seeking back to position 1 and reading 74 bytes returns the whole record as one
                ' string, the two date bytes included, in the form Unload_Table later writes.
                Seek(2, 1)

                'save entire record to the univers_index array
                bypass_buffer = StrDup(74, Chr(0))
                FileGet(2, bypass_buffer, , False)
                univers_index_line(add_table_nr) = bypass_buffer

                FileClose(2)

                ' The temp file serves only to build the record and is deleted once it is read
                ' back.
                System.IO.File.Delete(pathfile)

                ' The count is raised before Unload_Table so its loop limit covers the new table.
                univers_index_max_tables = CShort(univers_index_max_tables + 1)

                Unload_Table()

                txt_add_table_nr.Text = Nothing
                txt_add_table_description.Text = Nothing
                txt_add_table_nr.Visible = False
                txt_add_table_description.Visible = False
                Label5.Visible = False
                Label6.Visible = False
                add_in_progress = False

                ' The selection is the item just added, so ul equals add_table_nr here.
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                return_ul = ListBox1.SelectedIndex

                '****************************************************
                For i = 0 To 9
                    ' Form2's table is cleared: 10 element descriptors, 99 row and column headers
                    ' and the 99 by 99 by 10 element grid.
                    Form2.ud_cell_element_start_position(i) = 0
                    Form2.ud_cell_element_type(i) = 0
                    Form2.ud_cell_element_desc(i) = Nothing
                Next i
                For i = 0 To 98
                    Form2.ud_row_hdr_value(i) = Nothing
                    Form2.ud_col_hdr_value(i) = Nothing
                Next i
                For col = 0 To 98
                    For row = 0 To 98
                        For ele = 0 To 9
                            Form2.ud_element(row, col, ele) = Nothing
                        Next ele
                    Next row
                Next col
                '****************************************************
                Form2.ud_row_count = 1
                ' The defaults give one row, one column and one element starting at position 1,
                ' with both headers set to 1 and the single element set to 0.
                Form2.ud_row_hdr_type = 1
                Form2.ud_row_hdr_lgth = 2
                Form2.ud_row_search_method = 0 : Form2.ud_row_desc = "Row Desc"
                Form2.ud_col_count = 1
                Form2.ud_col_hdr_type = 1
                Form2.ud_col_hdr_lgth = 2
                Form2.ud_col_search_method = 0 : Form2.ud_col_desc = "Col Desc"
                Form2.ud_cell_rcd_lgth = 2
                Form2.ud_cell_element_count = 1
                Form2.ud_cell_element_start_position(0) = 1
                Form2.ud_cell_element_type(0) = 1
                Form2.ud_cell_element_desc(0) = "Element Desc"
                Form2.ud_row_hdr_value(0) = CShort(1)
                Form2.ud_col_hdr_value(0) = CShort(1)
                Form2.ud_element(0, 0, 0) = CShort(0)
                '***************************************************

                Form2.Unload_Table() 'unload the temp_value_table_index array on to the temp_VT_index file on disk
                Form3.Unload_Table()

                ' Form3's caption shows the table number and the cleaned description from the new
                ' record.
                Form3.Label2.Text = "Table : " & _
                Mid(ListBox1.SelectedItem.ToString, 2, 3) & _
                "   " & _
                rtn.WipeOut(Mid(univers_index_line(ul), 1, 40))
                Form3.SetDesktopLocation(0, 0) : Form3.Visible = True : Form3.Activate()

                ' Form1 is hidden while Form3 edits the new table, with focus on its row
                ' description.
                Me.Visible = False

                Form3.txt_row_desc.Focus()

                MsgBox("Add completed")

            Else
                ' Answering No at the confirmation cancels the add.
                Add_Canceled()
            End If

        Catch ex As Exception
            MsgBox("Process_Add_Table rtn failed: " & ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub
End Class
