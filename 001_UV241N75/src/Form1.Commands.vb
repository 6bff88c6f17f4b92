' Handles the command buttons and entry boxes of the form that lists the table index. The list is
' filled from the in-memory array univers_index_line, whose slots 1 to 999 are keyed by table
' number. Delete empties a slot, rewrites the index file through Unload_Table and then removes
' that table's data files. Modify, Generate and Print pass the selected table to Form2, Form5 or
' the print document, reading the table number back from characters 2 to 4 of the list line that
' Populate_List_Box builds. The flags add_in_progress, copy_in_progress and rename_in_progress are
' shared across the handlers, and each button except Add first calls Add_Canceled to end any
' pending add, copy or rename.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Printing.PrintDocument

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '
    ' same as exist in menu MDI form UV241N00
    '
    '

    '
    Public Sub Populate_List_Box()
        ' The list is rebuilt from scratch each time. ul is a form-level field shared with other
        ' handlers, so it ends at 1000 here, and each later handler sets it again before use.
        Try
            ' clear list box once first
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()
            '
            ' fill list box once each time program enters.
            '
            ListBox1.BeginUpdate()
            '
            ul = 1
            ' Walks slots 1 to 999 of univers_index_line. Each filled slot becomes one line: a
            ' space, the three-digit table number, six spaces, the cleaned first 39 characters and
            ' the date as mm/dd/yyyy, e.g. " 007      ...  10/15/2000". The other handlers read
            ' characters 2 to 4 of this line back as the table number, so the leading space and
            ' the 000 format must stay.
            Do
                ' Unused slots are skipped, so the list shows gaps in numbering rather than blank
                ' lines.
                If univers_index_line(ul) = Nothing Then
                    '
                Else
                    '
                    Dim date_low, date_high As Integer
                    ' The entry's date is packed into the two characters at positions 41 and 42.
                    ' The first holds (year - 1900) * 2 plus the top bit of the month. The second
                    ' holds the low three month bits * 32 plus the day. For example, 201 and 79
                    ' give year 1900 + 100 = 2000, month 1 * 8 + 2 = 10 and day 79 Mod 32 = 15. A
                    ' year 128 or more before this one was stored from 2028 on, when the 7 bits of
                    ' the year started again at 0.
                    date_high = Asc(Mid(univers_index_line(ul), 41, 1))
                    date_low = Asc(Mid(univers_index_line(ul), 42, 1))
                    '
                    univers_index_date_yr = CInt(1900.0# + Int(date_high / 2.0#))
                    ' DateString returns mm-dd-yyyy, so characters 7 to 10 are the current
                    ' four-digit year.
                    If univers_index_date_yr + 128 <= CInt(Mid(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
                    univers_index_date_mo = CInt((date_high Mod 2) * 8 + Int(date_low / 32.0#))
                    univers_index_date_da = date_low Mod 32
                    '
                    ListBox1.Items.Add(" " & Format(ul, "000").ToString & "      " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)) & "  " & Format(univers_index_date_mo, "00") & "/" & Format(univers_index_date_da, "00") & "/" & univers_index_date_yr)
                    '
                End If
                '
                ul = ul + 1
                ' 999 is the same upper slot that Unload_Table scans to and that the entry box
                ' message names.
                If ul > 999 Then
                    Exit Do
                End If
            Loop
            '
            ListBox1.EndUpdate()
            '
        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Add_Canceled clears all three flags itself. The first call ends any pending add, copy or
    ''' rename, and the later checks then find their flags already False.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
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

            ' in case they sent a table, 
            rtn.z_cbf_param(1) = "000"
            ' Parameter 1 is written as "000" to the common block file on every quit, before any
            ' exit path below.
            return_value = rtn.Put_Common_Block_File()

            ' When univers_index_in_use_flag is set, the form exits at once and does not touch the
            ' index lock.
            If univers_index_in_use_flag = True Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            If univers_index_pathfile = Nothing Then
                '  no action needed, nothing opened yet or user quite from another screen
                '
            Else
                ' user quit from 102, need to give up lock of univers_index
                Unlock_univers_index_Index()
            End If
            ' Application.Exit closes all forms; Me.Close follows for this form.
            Application.Exit()

            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Release_Selfil_Entry_In_UV011()
        Try
            ' rtn to extract selfil entry from row
            ' 

            u011_pathfile = data_path & u011_file_id

            ' A missing file is skipped without a message.
            If File.Exists(u011_pathfile) = True Then
                ' Each user's slot starts at (lsn * 50) * 4 + 50 * 4 + 1, and Seek positions are
                ' 1-based. For example, lsn 2 gives 400 + 200 + 1 = 601, so the first 200
                ' positions come before slot 0.
                FileOpen(3, u011_pathfile, OpenMode.Binary)

                ' seek to line specific for user then plot blanks for 8 characters

                Seek(3, (lsn * 50) * 4 + 50 * 4 + 1)
                '
                Dim for_work_4 As Byte
                '
                For ullu = 1 To 8
                    ' Chr(0) is written, not a space, into each of the first 8 positions of the
                    ' slot.
                    FilePut(3, Chr(0))
                Next ullu
                ' skip past next 4 characters for location
                For ullu = 1 To 4
                    ' Reading four values into for_work_4 moves the file position past the
                    ' location field without changing it.
                    FileGet(3, for_work_4)
                Next ullu
                ' plot blanks for 108 characters
                For ullu = 1 To 108
                    ' After the four skipped positions, the 108 that follow are cleared the same
                    ' way. Anything past them in the slot is left as it was.
                    FilePut(3, Chr(0))
                Next ullu

                ' Closing here frees file number 3 for other routines.
                FileClose(3)
            End If

        Catch ex As Exception
            MsgBox("Release_Selfil_Entry_In_UV011 rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Unlock_univers_index_Index()
        '
        ' this rtn resets the lock byte on the univers_index_Index to allow others concurrent access
        ' to open and lock the table
        '
        Try
            ' Open the Index.
            FileOpen(1, univers_index_pathfile, OpenMode.Binary)
            '
            FileGet(1, univers_index_index_lock)
            '
            ' blank out lock character, allowing for other uses to access
            '
            univers_index_index_lock = 0
            ' FileGet moved the position past the lock value. Without seeking back to 1, the zero
            ' would be written over the field that follows the lock.
            Seek(1, 1)
            ' A lock value of 0 marks the index as free. Quit calls this only when an index path
            ' has been set.
            FilePut(1, univers_index_index_lock)
            '
            FileClose(1)
            '
        Catch ex As Exception
            MsgBox("Unlock_univers_index_Index rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Add_Canceled()
        '
        '
        If add_in_progress = True Then
            ' Each flag is checked on its own, so one call ends every pending process and tells
            ' the user about each one.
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
        ' The number and description boxes are shared by add, copy and rename. Clearing and hiding
        ' them here ends the input for all three.
        txt_add_table_nr.Text = Nothing
        txt_add_table_description.Text = Nothing

        txt_add_table_nr.Visible = False
        txt_add_table_description.Visible = False
        Label5.Visible = False
        Label6.Visible = False
    End Sub
    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        '
        If rtn.security_is_on = True Then
            ' Only the low four bits (Mod 16) of both values are compared. For example, user_rw 35
            ' gives 3 and a required value of 20 gives 4, so 3 < 4 denies the action. When
            ' security is off, the check is skipped.
            If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                '  insufficient rights - abort
                MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                Exit Sub
            End If
        End If
        '
        txt_add_table_nr.Visible = True
        txt_add_table_description.Visible = True
        '
        Label5.Visible = True
        Label6.Visible = True
        '
        txt_add_table_nr.Focus()
        ' add_in_progress tells the description box handlers to call Process_Add_Table.
        add_in_progress = True
        '
        txt_add_table_nr.AcceptsReturn = True
        txt_add_table_description.AcceptsReturn = True
        ' Resetting both Enter flags makes the next Leave of each box read or process its input
        ' instead of skipping it.
        pressed_enter_in_nr_box = False
        pressed_enter_in_description_box = False
        '
    End Sub

    Private Sub Button_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete.Click
        '
        ' delete job
        '
        Try
            If rtn.security_is_on = True Then
                ' Same rights check as Add, against parameter 25.
                If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                    '  insufficient rights - abort
                    MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If
            '
            If add_in_progress = True Then
                Add_Canceled()
            End If

            If copy_in_progress = True Then
                Add_Canceled()
            End If

            If rename_in_progress = True Then
                Add_Canceled()
            End If
            '
            If ListBox1.SelectedItem = Nothing Then
                ' no selected item from list box to delete
                MsgBox("You must select an item first")
                Exit Sub
            End If
            '
            Dim response As MsgBoxResult
            ' Characters 2 to 4 of the selected line hold its table number, as laid out by
            ' Populate_List_Box.
            response = MsgBox("OK to Delete comparable sale number " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "? ", MsgBoxStyle.YesNo, "Delete Confirmation")
            '
            If response = MsgBoxResult.Yes Then
                ' isolate item to remove from univers_index_array
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                ' Emptying the slot is what removes the table from the index, since Unload_Table
                ' writes only filled slots.
                univers_index_line(ul) = Nothing
                ' Unload_Table writes univers_index_max_tables to the file and stops once it has
                ' written that many filled slots, so the count is lowered to match the slots left
                ' after this removal.
                ListBox1.Items.Remove(ListBox1.SelectedItem)
                ' must adjust max pgms by 1 due to processing
                univers_index_max_tables = univers_index_max_tables - 1
                '
                Unload_Table()
                '
                ' must also take out "m241dat###" files under menu directory for that table nr
                Form2.univers_data_file_id = rtn.m241dat & Format(ul, "000")
                ' The data files share the base name rtn.m241dat plus the three-digit number; for
                ' example, table 7 gives m241dat007. Each of the four forms (no extension, .DAT,
                ' .NDX, .USR) is deleted only if it exists.
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id

                If File.Exists(Form2.univers_data_pathfile) Then
                    File.Delete(Form2.univers_data_pathfile)
                End If
                ' take out corresponding ".dat"
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id & ".DAT"
                If File.Exists(Form2.univers_data_pathfile) Then
                    File.Delete(Form2.univers_data_pathfile)
                End If
                ' take out corresponding ".ndx"
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id & ".NDX"
                If File.Exists(Form2.univers_data_pathfile) Then
                    File.Delete(Form2.univers_data_pathfile)
                End If
                ' take out corresponding ".USR"
                Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id & ".USR"
                If File.Exists(Form2.univers_data_pathfile) Then
                    File.Delete(Form2.univers_data_pathfile)
                End If

                MsgBox("Selected Item Deleted", MsgBoxStyle.OkOnly)
            Else
                MsgBox("Delete Canceled", MsgBoxStyle.OkOnly)
            End If
            '
        Catch ex As Exception
            MsgBox("Button_Delete_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        '
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If
            '
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            '
            If rename_in_progress = True Then
                Add_Canceled()
            End If
            '
            If ListBox1.SelectedItem = Nothing Then
                ' no selected item from list box to modify
                MsgBox("You must select an item first")
                Exit Sub
            End If
            '

            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            ' Form2's title shows the number and the first 40 characters of the index line, one
            ' more character than the list shows.
            Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 40))
            ' Form2 opens at the top left, and this form is hidden, not closed, so it can be shown
            ' again later.
            Form2.SetDesktopLocation(0, 0)
            '
            Form2.Visible = True
            '
            Form2.Activate()
            '
            Me.Visible = False
            '

        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Print_MouseDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try
            '
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If
            '
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Only the right button previews. A left click goes through Button_Print_Click,
                ' which sets doing_preview to False.
                doing_preview = True
                Process_Print_Button()
            End If
            '
        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        '
        Try
            '
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If

            ' set doing_preview to false for no.  if enters here then it is the left button, but will leave it
            '
            doing_preview = False
            Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Process_Print_Button()
        '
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
            '
            If ListBox1.SelectedItem = Nothing Then
                ' all print option
                Dim response As MsgBoxResult
                ' With nothing selected, the whole index is printed: which_to_print is set to "s"
                ' and ul is reset to 1.
                response = MsgBox("You have selected to print all Table Listings", MsgBoxStyle.YesNo, "Print Selection")
                If response = MsgBoxResult.Yes Then
                    printFont = New Font("Courier New", 7)
                    ul = 1
                    which_to_print = "s"
                Else
                    Exit Sub
                End If
            Else
                Dim response As MsgBoxResult
                response = MsgBox("You have selected entry nr " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & " to be printed", MsgBoxStyle.YesNo, "Print Selection")
                If response = MsgBoxResult.Yes Then
                    printFont = New Font("Courier New", 7)
                    ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                    ' return_ul keeps the selected row's position in the list.
                    return_ul = ListBox1.SelectedIndex
                    doing_multi_pages_2 = False
                    '
                    ' since user wishes to see parm file listings, taken from univers_table_in_use to get his name, open menu dat file and print 
                    '

                    Form2.univers_data_file_id = rtn.m241dat & Format(ul, "000") & ".USR"
                    ' For a single table, its .USR parameter file is loaded into Form2, then
                    ' Form2.ud is set to 1 before Form4 refreshes its parameter items from it.
                    Form2.univers_data_pathfile = data_path & Form2.univers_data_file_id
                    '
                    Form2.Load_Table()
                    '
                    Form2.ud = 1
                    Form4.Update_UD_Parm_Items_From_Table()
                    '

                    which_to_print = "d"
                Else
                    Exit Sub
                End If
            End If
            '
            print_page_count = 1
            ' The page counters restart at 1 for every print or preview.
            what_page_am_i_on = 1
            do_i_print_this_page = True
            '
            ' need next to give the print dialog form multi-page opt usage if sls file
            '
            Select Case which_to_print
                ' A page range can be chosen only for a single table ("d"); the full listing ("s")
                ' always prints all pages.
                Case "d"
                    PrintDialog1.AllowSomePages = True
                Case "s"
                    PrintDialog1.AllowSomePages = False
            End Select
            '
            PrintDialog1.ShowHelp = True
            ' Connect the PrintDialog1 to PrintDocument1 to allow print page display during operator selection
            PrintDialog1.Document = PrintDocument1

            PrintDocument1.DocumentName = "Univers"

            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            ' The font set here is the one used for every print, whatever was set above.
            printFont = New Font("Courier New", 7)

            ' In preview, no printer dialog appears. Otherwise PrintDocument1.Print runs only when
            ' the dialog returns OK.
            If doing_preview = True Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New StandardPrintController
            Else
                Dim result As DialogResult = PrintDialog1.ShowDialog()
                If (result = Windows.Forms.DialogResult.OK) Then
                    ' only here when user clicks OK, not print
                    PrintDocument1.Print()
                End If
            End If

            ' return user to defautl all print range to allow single (next) page prints or preview. 
            PrintDialog1.PrinterSettings.FromPage = 0
            ' After each run the range goes back to all pages, so a page range chosen once does
            ' not carry over to the next print or preview.
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = PrintRange.AllPages
            '
        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Generate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Generate.Click
        '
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
            '
            If ListBox1.SelectedItem = Nothing Then
                ' no selected item from list box to modify
                MsgBox("You must select an item first")
                Exit Sub
            End If
            '
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            ' A new Form5 loads this table's lines and parameters (Quit only hides the old one).
            Form2.univers_data_pathfile = Nothing
            ' Setting the My.Forms entry to Nothing disposes the old default instance, so the next
            ' reference to Form5 creates a new one. Form2's data path is cleared just before this.
            My.Forms.Form5 = Nothing

            Form5.SetDesktopLocation(0, 0)
            '
            Form5.Visible = True
            '
            Form5.Activate()
            '
            Me.Visible = False

        Catch ex As Exception
            MsgBox("Process_Generate_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Unload_Table()
        '
        Dim tot_pgms, entries As Integer
        '
        Try
            '
            entries = 1
            ' entries scans the slots from 1, and tot_pgms counts the records written so far.
            tot_pgms = 0
            '
            ' rewrite updated totals and index back to disk
            '
            ' Open the Index as binary.
            FileOpen(1, univers_index_pathfile, OpenMode.Binary, OpenAccess.Write)
            '
            FilePut(1, univers_index_index_lock)
            ' The header order is the lock value, then univers_index_max_tables, then the
            ' time-stamp buffer. The file is opened for writing only and is written from its
            ' start.
            FilePut(1, univers_index_max_tables)
            '
            Mid(univers_index_first_buffer, 1, 2) = Mid(DateString, 9, 2)
            Mid(univers_index_first_buffer, 3, 2) = Mid(DateString, 1, 2)
            Mid(univers_index_first_buffer, 5, 2) = Mid(DateString, 4, 2)
            Mid(univers_index_first_buffer, 7, 2) = Mid(TimeString, 1, 2)
            Mid(univers_index_first_buffer, 9, 2) = Mid(TimeString, 4, 2)
            Mid(univers_index_first_buffer, 11, 2) = Mid(TimeString, 7, 2)
            ' A length of -1 with False writes the string's characters with no length prefix.
            FilePut(1, univers_index_first_buffer, -1, False)
            '
            Do While entries <= 999
                If univers_index_line(entries) = Nothing Then
                Else
                    ' Each record is univers_index_lock, then the three-digit slot number, then
                    ' the line text, in that order.
                    FilePut(1, univers_index_lock)
                    FilePut(1, Format(entries, "000"), -1, False)
                    FilePut(1, univers_index_line(entries), -1, False)
                    tot_pgms = tot_pgms + 1
                    ' Writing stops once the count reaches univers_index_max_tables. A count of 0
                    ' is never matched after the increment, so in that case every filled slot up
                    ' to 999 is written.
                    If tot_pgms = univers_index_max_tables Then
                        Exit Do
                    End If
                End If
                entries = entries + 1
            Loop
            '
            FileClose(1)
            '
            '
        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_add_table_nr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_nr.KeyPress
        Try
            ' On Enter, the number is taken, the key is marked handled so the box does not act on
            ' it, and focus moves to the description box.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
                add_table_nr = txt_add_table_nr.Text
                ' The flag tells the Leave handler, which fires on that focus move, not to read
                ' the box a second time.
                pressed_enter_in_nr_box = True
                e.Handled = True
                '
                txt_add_table_description.Focus()
            End If
        Catch ex As Exception
            ' Any exception here is shown as a range message, and the box is cleared and refocused
            ' for re-entry.
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub
    Private Sub txt_add_table_nr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_nr.Leave
        Try
            If pressed_enter_in_nr_box = True Then
                pressed_enter_in_nr_box = False
                Exit Sub
            Else
                ' Leaving by Tab or mouse takes the text as the table number, the same way Enter
                ' does.
                add_table_nr = txt_add_table_nr.Text
            End If
        Catch ex As Exception
            MsgBox("Must be between 1 and 999, inclusive.", MsgBoxStyle.Exclamation, "Invalid Input")
            txt_add_table_nr.Text = Nothing
            txt_add_table_nr.Focus()
        End Try
    End Sub

    Private Sub txt_add_table_description_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_add_table_description.KeyPress
        Try

            ' On Enter, the process whose flag is set runs. The flag set first stops the Leave
            ' handler from running it again when focus moves.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
                pressed_enter_in_description_box = True
                '
                If add_in_progress = True Then
                    Process_Add_Table()
                End If

                If copy_in_progress = True Then
                    Process_Copy_Table()
                End If

                If rename_in_progress = True Then
                    Process_Rename_Table()
                End If
                '
                e.Handled = True
                Exit Sub

            End If

        Catch ex As Exception
            MsgBox("txt_add_table_description_KeyPress rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub txt_add_table_description_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_add_table_description.Leave
        Try
            ' Leave runs copy, rename or add only if Enter has not already done so. When neither
            ' copy nor rename is flagged, it calls Process_Add_Table whatever add_in_progress
            ' holds.
            If pressed_enter_in_description_box = True Then
                pressed_enter_in_description_box = False
                Exit Sub
            ElseIf copy_in_progress = True Then
                Process_Copy_Table()
            ElseIf rename_in_progress = True Then
                Process_Rename_Table()
            Else
                Process_Add_Table()
            End If
        Catch ex As Exception
            MsgBox("txt_add_table_description_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
