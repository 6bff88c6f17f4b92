' Manages the main form's table list: adding, deleting, opening and printing tables, all kept in
' the in-memory array univers_index_line (slots 1 to 999) and rewritten to the index file by
' Unload_Table. Adding is a small state machine. Button_Add shows the entry boxes and sets
' add_in_progress. The number box accepts 1 to 999. Pressing Enter in the description box, or
' leaving it, runs whichever of add, copy or rename is in progress. Delete and add change
' univers_index_max_tables before calling Unload_Table, because it writes only that many occupied
' slots. Printing sets which_to_print and doing_preview, then hands PrintDocument1 to the print or
' preview dialog.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'univers_index_first_buffer

    'univers_index_line

    Public Sub Unlock_univers_index_Index()
        ' Clears the lock field at the very start of the index file and leaves every other byte
        ' alone. FileGet advances past the field, so Seek returns to position 1 before FilePut
        ' overwrites it with 0. File number 1 is hard-coded, so this fails, and the catch shows a
        ' message, if that number is already open.
        Try
            FileOpen(1, univers_index_pathfile, OpenMode.Binary)
            FileGet(1, univers_index_index_lock)
            univers_index_index_lock = 0
            Seek(1, 1)
            FilePut(1, univers_index_index_lock)
            FileClose(1)

        Catch ex As Exception
            MsgBox("Unlock_univers_index_Index rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Serves both as the user's cancel and as a reset before other actions. It clears all three
    ''' mode flags, each with its own message, then empties and hides the entry boxes and their
    ''' labels.
    ''' </summary>
    Public Sub Add_Canceled()
        If add_in_progress Then
            MsgBox("Add process canceled", MsgBoxStyle.Information)
            add_in_progress = False
        End If
        If copy_in_progress Then
            MsgBox("Copy process canceled", MsgBoxStyle.Information)
            copy_in_progress = False
        End If
        If rename_in_progress Then
            MsgBox("Rename process canceled", MsgBoxStyle.Information)
            rename_in_progress = False
        End If
        txt_add_table_nr.Text = Nothing
        txt_add_table_description.Text = Nothing
        txt_add_table_nr.Visible = False
        txt_add_table_description.Visible = False
        Label5.Visible = False
        Label6.Visible = False
    End Sub

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        If rtn.security_is_on Then
            ' Compares only the low four bits of the user's rights with the required level in
            ' sys_par_100(25, 2). For example, user_rw 35 gives 3 and a required 20 gives 4, so 3
            ' < 4 and the action is refused. When security is off, no check is made.
            If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Security Check")
                Exit Sub
            End If
        End If

        ' The boxes stay hidden until an add, copy or rename needs them. Both Enter flags start
        ' False, so the first Leave of each box does its own validation or processing.
        txt_add_table_nr.Visible = True
        txt_add_table_description.Visible = True
        Label5.Visible = True
        Label6.Visible = True
        txt_add_table_nr.Focus()
        add_in_progress = True
        txt_add_table_nr.AcceptsReturn = True
        txt_add_table_description.AcceptsReturn = True
        pressed_enter_in_nr_box = False
        pressed_enter_in_description_box = False
    End Sub

    ''' <summary>
    ''' Uses the same security check as Button_Add.
    ''' </summary>
    Private Sub Button_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete.Click
        Try
            If rtn.security_is_on Then
                If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                    MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Security Check")
                    Exit Sub
                End If
            End If

            ' Add_Canceled clears all three flags at once, so at most one of these three calls
            ' actually runs. Clearing them first stops the entry boxes' Leave handlers from
            ' processing a half-finished entry.
            If add_in_progress Then Add_Canceled()
            If copy_in_progress Then Add_Canceled()
            If rename_in_progress Then Add_Canceled()

            'CLICK ON WHAT TO DELETE.
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ' Each list entry starts with a space and then the three-digit table number, as built
            ' in Process_Add_Table, so characters 2 to 4 give the number. For " 007
            ' Sales...", that is "007".
            Dim y = MsgBox("OK to Delete report generator number " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "? ", MsgBoxStyle.YesNo, "Delete Confirmation")
            If y = MsgBoxResult.Yes Then
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                ' Nothing marks the slot as free. Unload_Table skips such slots, and
                ' Process_Add_Table treats them as available.
                univers_index_line(ul) = Nothing
                ListBox1.Items.Remove(ListBox1.SelectedItem)
                ' The count must drop before Unload_Table runs, because that loop stops once it
                ' has written univers_index_max_tables lines.
                univers_index_max_tables = univers_index_max_tables - 1
                Unload_Table()

                ' A data file name is the m133dat prefix plus the three-digit number, so table 7
                ' maps to the prefix followed by "007". The file is deleted only if it exists, so
                ' a table without data still deletes without error.
                Form2.univers_data_file_id = rtn.m133dat & Format(ul, "000")
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                If File.Exists(Form2.univers_data_pathfile) Then
                    File.Delete(Form2.univers_data_pathfile)
                End If

                MsgBox("Selected Item Deleted")
            Else
                MsgBox("Delete Canceled")
            End If
        Catch ex As Exception
            MsgBox("Button_Delete_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the selected table in Form2 for editing and hides this form. The record counts come
    ''' from characters 75-76 and 77-78 of the index line. The label shows the number and the
    ''' 39-character description after rtn.WipeOut.
    ''' </summary>
    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        Try
            If add_in_progress Then Add_Canceled()
            If copy_in_progress Then Add_Canceled()
            If rename_in_progress Then Add_Canceled()

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            univers_index_max_data_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 75, 2)))
            univers_index_max_calc_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2)))

            Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A Button's Click comes only from the left button, so a right press is caught here to give a
    ''' preview. A left press only cancels pending entries here and then prints through
    ''' Button_Print_Click.
    ''' </summary>
    Private Sub Button_Print_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        'print out contents of table item (right click shows a preview)

        Try
            If add_in_progress Then Add_Canceled()
            If copy_in_progress Then Add_Canceled()
            If rename_in_progress Then Add_Canceled()

            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                doing_preview = True

                Process_Print_Button()

            End If

        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        'print out contents of table item
        Try

            If add_in_progress Then Add_Canceled()
            If copy_in_progress Then Add_Canceled()
            If rename_in_progress Then Add_Canceled()

            ' Reset so that an earlier right-click preview does not leave the flag set for a real
            ' print.
            doing_preview = False

            Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' With no selection, the user confirms printing the summary of all tables ("s"). With a
    ''' selection, that table's data is loaded into Form2 with its item counters reset to 1 ("d").
    ''' Page counters are reset and then the preview or print dialog runs. Afterwards the page range
    ''' is restored to all pages, so the next dialog does not reuse a range chosen this time.
    ''' </summary>
    Public Sub Process_Print_Button()
        Try
            Dim result As MsgBoxResult
            Dim DialogResult As DialogResult

            ' The button handlers have already cleared these flags, so these checks matter only
            ' when this routine is called from elsewhere.
            If add_in_progress Then Add_Canceled()
            If copy_in_progress Then Add_Canceled()
            If rename_in_progress Then Add_Canceled()

            'get table item to print
            If ListBox1.SelectedItem = Nothing Then
                result = MsgBox("You have selected to print all Table Listings", MsgBoxStyle.YesNo, "Print Selection")
                If result = MsgBoxResult.Yes Then
                    'USER SELECTS ALL TABLE ENTRIES TO BE PRINTED.
                    printFont = New Font("Courier New", 7)
                    ul = 1
                    which_to_print = "s"
                Else
                    Exit Sub
                End If
            Else
                'USER SELECTS ONE TABLE ENTRY TO BE PRINTED.
                result = MsgBox("You have selected entry nr " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & " to be printed", MsgBoxStyle.YesNo, "Print Selection")

                If result = MsgBoxResult.Yes Then
                    printFont = New Font("Courier New", 7)
                    ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                    ' Same record-count fields as in Button_Modify_Click, read before
                    ' Form2.Load_Table so they match the table being loaded.
                    univers_index_max_data_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 75, 2)))
                    univers_index_max_calc_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2)))

                    return_ul = ListBox1.SelectedIndex
                    doing_multi_pages_2 = False

                    ' The path must be set before Load_Table, which reads from
                    ' Form2.univers_data_pathfile.
                    Form2.univers_data_file_id = rtn.m133dat & Format(ul, "000")
                    Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                    Form2.Load_Table()
                    Form2.ud = 1
                    Form2.udc = 1
                    which_to_print = "d"

                Else
                    Exit Sub
                End If
            End If

            'ok to continue...will print item selected...all items if none selected, based on 'result' above.

            print_page_count = 1
            ' Page tracking starts fresh for each job, so a previous print's page number or skip
            ' state is not carried over.
            what_page_am_i_on = 1
            do_i_print_this_page = True
            Select Case which_to_print

                ' Picking a page range is offered only for a single table's detail pages. The
                ' summary listing always prints whole.
                Case "d"
                    'PRINTING DETAILED DATA PAGE
                    PrintDialog1.AllowSomePages = True
                Case "s"
                    'PRINTING SUMMARY DATA LISTINGS
                    PrintDialog1.AllowSomePages = False
            End Select
            PrintDialog1.ShowHelp = True


            'assign PrintDocument objects to the PrintDialog's Document
            PrintDialog1.Document = PrintDocument1

            PrintDocument1.DocumentName = "Univers"

            ' Orientation is set on every run from set_landscape, so a change takes effect on the
            ' next print or preview.
            If set_landscape Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            printFont = New Font("Courier New", 7)
            If doing_preview Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
            Else
                ' Nothing is printed unless the user confirms with OK.
                DialogResult = PrintDialog1.ShowDialog()
                If (DialogResult = Windows.Forms.DialogResult.OK) Then
                    PrintDocument1.Print()
                End If
            End If
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages

        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the index file from its start: the lock, the table count, then the first buffer with
    ''' a fresh timestamp. After that come the occupied slots in ascending order, each written as
    ''' univers_index_lock, the three-digit number and the 78-character line. The False argument
    ''' stops FilePut from writing a length prefix before each string, so every field keeps a fixed
    ''' width.
    ''' </summary>
    Public Sub Unload_Table()
        Dim ix As Integer = 1
        Dim ix_count As Integer = 0

        Try
            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Write)

            FilePut(1, univers_index_index_lock)
            FilePut(1, univers_index_max_tables)

            ' DateString is MM-dd-yyyy and TimeString is HH:mm:ss, so characters 1 to 12 of the
            ' buffer become yyMMddHHmmss: two-digit year, month, day, hour, minute and second.
            Mid(univers_index_first_buffer, 1, 2) = Mid(DateString, 9, 2)
            Mid(univers_index_first_buffer, 3, 2) = Mid(DateString, 1, 2)
            Mid(univers_index_first_buffer, 5, 2) = Mid(DateString, 4, 2)
            Mid(univers_index_first_buffer, 7, 2) = Mid(TimeString, 1, 2)
            Mid(univers_index_first_buffer, 9, 2) = Mid(TimeString, 4, 2)
            Mid(univers_index_first_buffer, 11, 2) = Mid(TimeString, 7, 2)
            FilePut(1, univers_index_first_buffer, , False)

            ' Slot 0 is never written. Valid table numbers run from 1 to 999.
            While ix <= 999
                If univers_index_line(ix) <> Nothing Then
                    FilePut(1, univers_index_lock)
                    FilePut(1, Format(ix, "000"), , False)
                    FilePut(1, univers_index_line(ix), , False)
                    ix_count = ix_count + 1
                    ' The loop relies on univers_index_max_tables equalling the number of
                    ' non-Nothing slots. If the count is smaller, higher occupied slots are not
                    ' written. With a count of 0, the loop scans all 999 slots and writes none.
                    If ix_count = univers_index_max_tables Then
                        Exit While
                    End If
                End If
                ix += 1
            End While

            FileClose(1)

        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_add_table_nr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_nr.KeyPress
        Try
            ' CInt throws on empty or non-numeric text, and a number outside 1 to 999 throws
            ' explicitly. Both go to the same catch, which clears the box and refocuses it. CInt
            ' rounds, so "12.6" is accepted as 13.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then

                add_table_nr = CInt(txt_add_table_nr.Text)
                If add_table_nr < 1 Or add_table_nr > 999 Then Throw New ArgumentOutOfRangeException()
                ' Moving focus to the description box raises Leave on this box. The flag tells
                ' that handler the value was already checked.
                pressed_enter_in_nr_box = True
                ' Marks the Enter key as handled so the TextBox does not also process it.
                e.Handled = True
                txt_add_table_description.Focus()
            End If
        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Validates when the user tabs or clicks away without pressing Enter. After Enter, it only
    ''' resets the flag.
    ''' </summary>
    Private Sub txt_add_table_nr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_nr.Leave
        Try
            'do only if not from keypress enter
            If pressed_enter_in_nr_box Then
                pressed_enter_in_nr_box = False
                Exit Sub
            End If
            add_table_nr = CInt(txt_add_table_nr.Text)
            If add_table_nr < 1 Or add_table_nr > 999 Then Throw New ArgumentOutOfRangeException()

        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub

    Private Sub txt_add_table_description_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_description.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                ' The flag is set before processing, so the Leave that follows while focus moves
                ' on returns without processing the entry a second time.
                pressed_enter_in_description_box = True
                If add_in_progress Then Process_Add_Table()
                If copy_in_progress Then Process_Copy_Table()
                If rename_in_progress Then Process_Rename_Table()
                e.Handled = True
            End If
        Catch ex As Exception
            MsgBox("txt_add_table_description_KeyPress rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the description box also commits the entry. Only the mode whose flag is still set
    ''' runs, and each Process routine clears or hides its state when it finishes.
    ''' </summary>
    Private Sub txt_add_table_description_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_description.Leave
        Try
            'do only if not from keypress enter
            If pressed_enter_in_description_box Then
                pressed_enter_in_description_box = False
                Exit Sub
            End If
            If add_in_progress Then Process_Add_Table()
            If copy_in_progress Then Process_Copy_Table()
            If rename_in_progress Then Process_Rename_Table()

        Catch ex As Exception
            MsgBox("txt_add_table_description_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the entry and rejects a number already in use. It then builds the new index line
    ''' and adds the list entry, and rewrites the index file. Next it creates a one-item data file
    ''' through Form2 and opens that table in Form2, hiding this form.
    ''' </summary>
    Public Sub Process_Add_Table()
        Try
            'get enty nr
            'get description
            'verify data entered
            'set some flags

            Dim result As MsgBoxResult

            result = MsgBox("You have entered " & vbCr & "Table number = " & Format(add_table_nr, "000") & vbCr & "Table Descripiton = " & txt_add_table_description.Text, MsgBoxStyle.YesNo, "Is this Correct?")
            If result = MsgBoxResult.Yes Then

                If univers_index_line(add_table_nr) <> Nothing Then
                    MsgBox("Table already exists.")
                    Add_Canceled()
                    Exit Sub
                End If


                ListBox1.BeginUpdate()
                ' DateString is MM-dd-yyyy, so year, month and day come from characters 7-10, 1-2
                ' and 4-5.
                univers_index_date_yr = CInt(Mid(DateString, 7, 4))
                univers_index_date_mo = CInt(Mid(DateString, 1, 2))
                univers_index_date_da = CInt(Mid(DateString, 4, 2))
                ' The creation date is packed into two bytes: date1 = ((year - 1900) Mod 128) * 2 +
                ' (month \ 8), and date2 = (month Mod 8) * 32 + day. For 10/15/2024, date1 = 124 *
                ' 2 + 1 = 249 and date2 = 2 * 32 + 15 = 79. The year has 7 bits, so 2028 stores 0
                ' again and the list adds the 128 years back.
                univers_index_date1 = CByte(((univers_index_date_yr - 1900) Mod 128) * 2 + Int(univers_index_date_mo / 8))
                univers_index_date2 = CByte((univers_index_date_mo - Int(univers_index_date_mo / 8) * 8) * 32 + univers_index_date_da)

                ' StrDup and the Mid statement together force exactly 39 characters: longer text
                ' is cut, and shorter text is padded with spaces. For example, "Sales" becomes
                ' "Sales" followed by 34 spaces, which keeps the list columns aligned.
                bypass_buffer = StrDup(39, " ")
                Mid(bypass_buffer, 1, 39) = txt_add_table_description.Text
                txt_add_table_description.Text = bypass_buffer

                ' The entry is laid out as a space, the three-digit number, six spaces, the padded
                ' description, two spaces and the date as mm/dd/yyyy. Delete, Modify and Print
                ' read the number back from characters 2 to 4.
                ListBox1.Items.Add(" " & Format(add_table_nr, "000").ToString & "      " & txt_add_table_description.Text & "  " & Format(univers_index_date_mo, "00") & "/" & Format(univers_index_date_da, "00") & "/" & CStr(univers_index_date_yr))
                ListBox1.EndUpdate()
                ' The new entry is selected so that ul can be read back from it further down.
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                ' The count is raised before Unload_Table so the loop writes the new line.
                univers_index_max_tables = univers_index_max_tables + 1
                ' Line layout: characters 1-39 hold the description, 41-42 the packed date, 43-67
                ' the options a new table starts with (10 cpi, 6 lpi, 11.0 inches and 1 record a
                ' page, N N N, sketch and addition card 1 item 1 one line, sketch size 00.0 by
                ' 00.0, N), 75-76 the data record count and 77-78 the calc record count. Character
                ' 40 and the others stay Chr(0). Character 75 starts as Chr(1).
                univers_index_line(add_table_nr) = StrDup(78, Chr(0))
                Mid(univers_index_line(add_table_nr), 1, 39) = bypass_buffer
                Mid(univers_index_line(add_table_nr), 41, 1) = Chr(univers_index_date1)
                Mid(univers_index_line(add_table_nr), 42, 1) = Chr(univers_index_date2)
                Mid(univers_index_line(add_table_nr), 43, 25) = Chr(10) & Chr(6) & "11.0" & Chr(1) & "NNN" & Chr(1) & Chr(1) & Chr(1) & "00.000.0N" & Chr(1) & Chr(1) & Chr(1)
                Mid(univers_index_line(add_table_nr), 75, 1) = Chr(1)

                Unload_Table()

                txt_add_table_nr.Text = Nothing
                txt_add_table_description.Text = Nothing
                txt_add_table_nr.Visible = False
                txt_add_table_description.Visible = False
                Label5.Visible = False
                Label6.Visible = False

                add_in_progress = False
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))

                ' Builds the new table's data in Form2. Slot 0 gets 48 spaces, the first buffer
                ' gets the version and user fields plus a banner, and record 1 gets 48 Chr(0).
                ' Then a single "C" item, "Report Generator", is placed at row 1, column 1.
                Form2.univers_data(0) = Space(48)
                Form2.univers_data_first_buffer = rtn.z_ver & rtn.z_user & Chr(0) & Chr(0) & "  UNIVERS -- (c) 1986 --" & Space(16)
                Form2.univers_data(1) = StrDup(48, Chr(0))
                Form2.ud_start_row = 1
                Form2.ud_start_col = 1
                Form2.ud_item_type = "C"
                Form2.ud_data = "Report Generator"
                Form2.ud = 1
                Form2.Update_UD_Items_To_Table()

                ' The path must be set before Form2.Unload_Table, which writes the data file
                ' there. At this point ul and add_table_nr hold the same number.
                Form2.univers_data_file_id = rtn.m133dat & Format(ul, "000")
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                Form2.Unload_Table()

                Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))
                univers_index_max_data_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(add_table_nr), 75, 2)))
                univers_index_max_calc_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2)))

                Form2.SetDesktopLocation(0, 0)
                Form2.Visible = True
                Form2.Activate()
                Form2.something_changed = True
                Me.Visible = False
            Else
                ' Answering No discards the entry and hides the entry boxes.
                Add_Canceled()
            End If
        Catch ex As Exception
            MsgBox("Process_Add_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
