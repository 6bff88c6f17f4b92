' Keeps the list of up to 999 static index tables, held as text lines in univers_index_line, and
' runs the main form's buttons over them. Populate_List_Box shows each non-empty line as a row
' whose characters 2 to 4 hold the three-digit table number, and the Delete, Modify, Print and
' Generate handlers read that number back into the shared field ul. Add, copy and rename share two
' entry boxes, and each has an in-progress flag that every other button clears first through
' Add_Canceled. Delete writes the whole index file again through Unload_Table, and Quit releases
' the index lock byte before the program exits.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Printing.PrintDocument

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ListBox1 again from univers_index_line(1 to 999), skipping empty lines. Each row is a
    ''' space, the three-digit number, six spaces, the first 39 characters passed through
    ''' rtn.WipeOut, two spaces and the date as mm/dd/yyyy. For example, table 7 gives a row
    ''' starting " 007". Other handlers read positions 2 to 4 of the row, so that layout must not
    ''' change.
    ''' </summary>
    Public Sub Populate_List_Box()
        Try
            ListBox1.BeginUpdate()
            ' The list is emptied first, so calling this again gives no duplicate rows.
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()
            ListBox1.BeginUpdate()
            Dim ix1, ix2 As Integer
            ' The loop counter is the shared field ul, so after a full pass ul holds 1000 and
            ' every handler sets it again before use.
            For ul = 1 To 999
                If univers_index_line(ul) = vbNullString Then Continue For
                ' Bytes 41 and 42 of each line hold the change date packed in 16 bits: year offset
                ' from 1900 in the top 7 bits, month split across both bytes, and day in the low 5
                ' bits. For example, ix1 = 248 and ix2 = 172 give year 1900 + 124 = 2024, month 0
                ' * 8 + 5 = 5 and day 172 Mod 32 = 12. A year 128 or more before this one was
                ' stored from 2028 on, when the 7 bits of the year started again at 0.
                ix1 = Asc(Mid(univers_index_line(ul), 41, 1))
                ix2 = Asc(Mid(univers_index_line(ul), 42, 1))
                univers_index_date_yr = 1900 + Int(ix1 / 2)
                ' DateString is mm-dd-yyyy, so characters 7 to 10 are the current year. Stored
                ' byte 248 gives 2024, and in 2030 that stays 2024 because 2152 is later than
                ' 2030. Stored byte 4 gives 1902, and since 1902 + 128 = 2030 is not later than
                ' 2030, it becomes 2030.
                If univers_index_date_yr + 128 <= CInt(Mid(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
                ' The low bit of ix1 gives the high bit of the month, and Int(ix2 / 32) gives its
                ' three low bits.
                univers_index_date_mo = (ix1 Mod 2) * 8 + Int(ix2 / 32)
                univers_index_date_da = ix2 Mod 32
                ListBox1.Items.Add(" " + Format(ul, "000").ToString() + "      " +
                    rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)) + "  " + Format(univers_index_date_mo, "00") +
                    "/" + Format(univers_index_date_da, "00") + "/" & univers_index_date_yr)
            Next ul
            ListBox1.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels any pending add, copy or rename and writes "000" as common block parameter 1. When
    ''' univers_index_in_use_flag is False and an index path is known, it also sets the lock at the
    ''' start of the index file back to zero before exiting. When the flag is True, the lock is left
    ''' as it is.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Quit.Click
        Try
            ' Add_Canceled clears all three flags in one call, so at most one of these three lines
            ' actually runs it.
            If add_in_progress = True Then Add_Canceled()
            If copy_in_progress = True Then Add_Canceled()
            If rename_in_progress = True Then Add_Canceled()

            rtn.z_cbf_param(1) = "000"
            return_value = CStr(rtn.Put_Common_Block_File)

            If univers_index_in_use_flag = True Then
                System.Windows.Forms.Application.Exit()
                Me.Close()
                Exit Sub
            Else
                If univers_index_pathfile = vbNullString Then
                    '  do nothing
                Else
                    Call Unlock_univers_index_Index()
                End If
                System.Windows.Forms.Application.Exit()
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears this session's slot in the u011 file under data_path, which is found from lsn. The
    ''' slot keeps its four date and time bytes and sets the 8 bytes before them and the 108 bytes
    ''' after them to zero. If the file does not exist, nothing happens.
    ''' </summary>
    Public Sub Release_Selfil_Entry_In_UV011()
        Try
            u011_pathfile = data_path & u011_file_id

            If System.IO.File.Exists(u011_pathfile) = True Then
                '  it already exists, so process it

                ' if u011_pathfile is opened by another user, this first FileOpen will fail & bomb out to exception msg

                FileOpen(3, u011_pathfile, OpenMode.Binary)
                ' Binary positions start at 1. For lsn = 2, this gives (100 + 50) * 4 + 1 = 601,
                ' so the slot starts 600 bytes into the file.
                Seek(3, (lsn * 50 + 50) * 4 + 1)
                ' release seq & file name for this univers data file
                Dim y As Integer
                For y = 1 To 8
                    ' In Binary mode, each of these writes puts a single zero byte, with no length
                    ' prefix.
                    FilePut(3, Chr(0))
                Next y

                ' skip date & time for this univers data file
                Dim date_time_test_byte As Byte
                For y = 1 To 4
                    ' The bytes are read only to move the file position past them, so the date and
                    ' time stay as stored.
                    FileGet(3, date_time_test_byte)
                Next y

                ' release program file name for this univers data file
                For y = 1 To 108
                    FilePut(3, Chr(0))
                Next y
                FileClose(3)
            Else
                '  it does not exist.
            End If
        Catch ex As Exception
            MsgBox("Release_Selfil_Entry_In_UV011 rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the lock value at the start of the index file, then seeks back to byte 1 and writes it
    ''' as zero. Only as many bytes as that field's type holds are changed.
    ''' </summary>
    Public Sub Unlock_univers_index_Index()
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
    ''' Shows one message for each process in progress and clears its flag. It then empties and
    ''' hides both entry boxes and their labels. When no flag is set, it only clears and hides the
    ''' boxes.
    ''' </summary>
    Public Sub Add_Canceled()
        If add_in_progress = True Then
            MsgBox("Add process canceled", MsgBoxStyle.Information)
            add_in_progress = False
        End If
        If copy_in_progress = True Then
            MsgBox("Copy process canceled", MsgBoxStyle.Information)
            copy_in_progress = False
        End If
        If rename_in_progress = True Then
            MsgBox("Rename process canceled", MsgBoxStyle.Information)
            rename_in_progress = False
        End If
        txt_add_table_nr.Text = vbNullString
        txt_add_table_description.Text = vbNullString
        txt_add_table_nr.Visible = False
        txt_add_table_description.Visible = False
        Label5.Visible = False
        Label6.Visible = False
    End Sub

    ''' <summary>
    ''' Rights compare the low four bits of both values. For example, user_rw 35 gives 3 and a
    ''' parameter of 20 gives 4, and since 3 &lt; 4 the add is refused. Otherwise it only shows the
    ''' entry boxes and sets add_in_progress. The add itself runs when Enter is pressed in the
    ''' description box or focus leaves it.
    ''' </summary>
    Private Sub Button_Add_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Add.Click
        If rtn.security_is_on = True Then
            If (rtn.user_rw Mod 16) < (rtn.sys_par_100(25, 2) Mod 16) Then
                MsgBox("You have insufficient rights." & Chr(13) _
                       & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                Exit Sub
            End If
        End If

        txt_add_table_nr.Visible = True
        txt_add_table_description.Visible = True
        Label5.Visible = True
        Label6.Visible = True
        txt_add_table_nr.Focus()
        add_in_progress = True
        txt_add_table_nr.AcceptsReturn = True
        txt_add_table_description.AcceptsReturn = True
        ' These flags are reset so that an Enter from an earlier entry does not make the next
        ' Leave handler skip its work.
        pressed_enter_in_nr_box = False
        pressed_enter_in_description_box = False
    End Sub

    ''' <summary>
    ''' Uses the same rights check as Add. After confirmation it clears the selected line, removes
    ''' its row and lowers the table count. It then writes the index file again and deletes the
    ''' table's data file, if that file exists.
    ''' </summary>
    Private Sub Button_Delete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Delete.Click
        Try
            If rtn.security_is_on = True Then
                If (rtn.user_rw Mod 16) < (rtn.sys_par_100(25, 2) Mod 16) Then
                    MsgBox("You have insufficient rights." & Chr(13) _
                           & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If

            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            If ListBox1.SelectedItem = Nothing Then
                ' unselected index is "-1"
                MsgBox("You must select an item first")
                Exit Sub
            End If

            Dim ans As MsgBoxResult
            ans = MsgBox("OK to Delete Static Index number " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "? ", MsgBoxStyle.YesNo, "Delete Confirmation")
            If ans = MsgBoxResult.Yes Then
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                univers_index_line(ul) = vbNullString
                ListBox1.Items.Remove(ListBox1.SelectedItem)
                ' The count must drop before Unload_Table, because that routine stops writing once
                ' it has written this many records.
                univers_index_max_tables = univers_index_max_tables - 1
                Call Unload_Table()
                ' The data file name is rtn.m155dat followed by the three-digit number. For
                ' example, table 7 ends in "007".
                Form2.univers_data_file_id = rtn.m155dat & Format(ul, "000")
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                If System.IO.File.Exists(Form2.univers_data_pathfile) = True Then
                    System.IO.File.Delete(Form2.univers_data_pathfile)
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
    ''' Sets ul to the selected table, titles Form2 with the number and the first 40 characters of
    ''' the line, and clears something_changed. It then shows Form2 at the top-left of the screen
    ''' and hides this form.
    ''' </summary>
    Private Sub Button_Modify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Modify.Click
        Try
            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            If ListBox1.SelectedItem = Nothing Then
                ' unselected index is "-1"
                MsgBox("You must select an item first")
                Exit Sub
            End If

            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 40))
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Form2.something_changed = False
            ' if any changes are made in the modify proess or the "edit table values" process, the close procedure will 
            '   update the seq nr to indicate a change has been made & the version nr will be incremented by one.
            '   this is done to force any user currently working in the same table, to reload the updated table.
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A right-button press sets doing_preview and runs the print flow as a preview. A normal left
    ''' click goes through Button_Print_Click instead, which prints without a preview.
    ''' </summary>
    Private Sub Button_Print_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try
            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Call Process_Print_Button()
            End If
        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Print_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Print.Click
        Try
            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            doing_preview = False
            Call Process_Print_Button()
        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' With no row selected, it asks to print every table ("s", starting at ul 1). With a row
    ''' selected, it prints that entry ("d"). In that case it remembers the list index in return_ul,
    ''' sets Form2.ud and has Form2 load the items of that table before printing. The page counters
    ''' start at 1, 1 and True for each run.
    ''' </summary>
    Public Sub Process_Print_Button()
        Try
            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            '  determine to print a single item, or all items
            Dim ans As MsgBoxResult
            If ListBox1.SelectedItem = Nothing Then
                ans = MsgBox("You have selected to print all Table Listings", MsgBoxStyle.YesNo, "Print Selection")
                If ans = MsgBoxResult.Yes Then
                    printFont = New System.Drawing.Font("Courier New", 7)
                    ul = 1
                    which_to_print = "s"
                Else
                    Exit Sub
                End If
            Else
                ans = MsgBox("You have selected entry nr " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & " to be printed", MsgBoxStyle.YesNo, "Print Selection")
                If ans = MsgBoxResult.Yes Then
                    printFont = New System.Drawing.Font("Courier New", 7)
                    ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                    return_ul = ListBox1.SelectedIndex
                    doing_multi_pages_2 = False
                    Form2.ud = ul
                    which_to_print = "d"
                    Call Form2.Update_UD_Items_From_Table()
                Else
                    Exit Sub
                End If
            End If

            print_page_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True
            Select Case which_to_print
                Case "d"
                    ' Only a single-table print lets the user pick a page range.
                    PrintDialog1.AllowSomePages = True
                Case "s"
                    PrintDialog1.AllowSomePages = False
            End Select
            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            printFont = New System.Drawing.Font("Courier New", 7)

            If doing_preview = True Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New StandardPrintController
            Else

                Dim result As DialogResult = PrintDialog1.ShowDialog

                If result = DialogResult.OK Then
                    PrintDocument1.Print()
                End If
            End If
            ' The page range is set back to all pages, so the next run does not inherit the range
            ' from this print.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the selected table number in ul, shows Form5 at the top-left of the screen and hides
    ''' this form.
    ''' </summary>
    Private Sub Button_Generate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Generate.Click
        Try
            If add_in_progress = True Then Call Add_Canceled()
            If copy_in_progress = True Then Call Add_Canceled()
            If rename_in_progress = True Then Call Add_Canceled()

            If ListBox1.SelectedItem = Nothing Then
                ' unselected index is "-1"
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            Form5.SetDesktopLocation(0, 0)
            Form5.Visible = True
            Form5.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Process_Generate_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the index file: the lock value, the table count, a 12-character yymmddhhmmss stamp in
    ''' univers_index_first_buffer, and then each non-empty line. Each line is written as
    ''' univers_index_lock, its three-digit number and its text.
    ''' </summary>
    Public Sub Unload_Table()
        Dim x As Integer = 1
        Dim records_out As Integer = 0
        Try
            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Write)

            FilePut(1, univers_index_index_lock)
            FilePut(1, univers_index_max_tables)
            ' For DateString "05-12-2024" and TimeString "14:03:09", these six assignments give
            ' "240512140309".
            Mid(univers_index_first_buffer, 1, 2) = Mid(DateString, 9, 2)
            Mid(univers_index_first_buffer, 3, 2) = Mid(DateString, 1, 2)
            Mid(univers_index_first_buffer, 5, 2) = Mid(DateString, 4, 2)
            Mid(univers_index_first_buffer, 7, 2) = Mid(TimeString, 1, 2)
            Mid(univers_index_first_buffer, 9, 2) = Mid(TimeString, 4, 2)
            Mid(univers_index_first_buffer, 11, 2) = Mid(TimeString, 7, 2)
            FilePut(1, univers_index_first_buffer, , False)
            While x <= 999
                If univers_index_line(x) = vbNullString Then
                    '  not in use, so don't write it
                    x = x + 1
                    Continue While
                End If
                FilePut(1, univers_index_lock)
                FilePut(1, Format(x, "000"), , False)
                FilePut(1, univers_index_line(x), , False)
                records_out = records_out + 1
                ' Writing stops once univers_index_max_tables records are out, so later non-empty
                ' lines are dropped if the count is too low. With a count of 0, records_out is
                ' already 1 at its first check, so every non-empty line is written.
                If records_out = univers_index_max_tables Then Exit While
                x = x + 1
            End While
            FileClose(1)
        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, the number text is converted with CInt into add_table_nr and focus moves to the
    ''' description box. The flag stops the Leave event that follows from converting again. Text
    ''' that cannot be converted goes to the Catch, which shows the range message and clears the
    ''' box.
    ''' </summary>
    Private Sub txt_add_table_nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_nr.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If KeyAscii = 13 Then
                add_table_nr = CInt(txt_add_table_nr.Text)
                pressed_enter_in_nr_box = True
                eventArgs.Handled = True
                txt_add_table_description.Focus()
            End If
        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = vbNullString
            txt_add_table_nr.Focus()
        End Try
    End Sub

    Private Sub txt_add_table_nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txt_add_table_nr.Leave
        Try
            ' The Enter key has already converted this value, so only the flag is consumed here.
            If pressed_enter_in_nr_box = True Then
                pressed_enter_in_nr_box = False
                Exit Sub
            End If
            add_table_nr = CInt(txt_add_table_nr.Text)
        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = vbNullString
            txt_add_table_nr.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, it runs the add, copy or rename process that is in progress. The flag is set
    ''' first, so the Leave event that may follow does not run the process a second time.
    ''' </summary>
    Private Sub txt_add_table_description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_description.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If KeyAscii = 13 Then
                pressed_enter_in_description_box = True
                If add_in_progress = True Then Call Process_Add_Table()
                If copy_in_progress = True Then Call Process_Copy_Table()
                If rename_in_progress = True Then Call Process_Rename_Table()
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            MsgBox("txt_add_table_description_KeyPress rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_add_table_description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txt_add_table_description.Leave
        Try
            ' The entry has already been processed on Enter, so only the flag is consumed here.
            If pressed_enter_in_description_box = True Then
                pressed_enter_in_description_box = False
                Exit Sub
            End If
            ' Leaving the box without pressing Enter processes the entry as well.
            If copy_in_progress = True Then
                Call Process_Copy_Table()
            ElseIf rename_in_progress = True Then
                Call Process_Rename_Table()
            Else
                Call Process_Add_Table()
            End If
        Catch ex As Exception
            MsgBox("txt_add_table_description_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
