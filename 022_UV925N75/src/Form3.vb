' Builds, shows and prints a version listing of program files. Load_Table reads two lists of
' name/release-version line pairs from the data folder and looks up each program's actual version
' in the executable folder. It formats each entry as a fixed-width row in univers_data, sorts the
' rows and passes them to Populate_List_Box for display. Printing goes through
' Process_Print_Button to PrintDocument1, whose PrintPage event calls Print_Detail; that method
' walks the rows with the shared ud cursor and asks what_page_to_print whether each line falls in
' the chosen page range. The version lookups hand their result back through the return_version
' field, which the caller reads right after each call.
Imports System.IO
Imports UniversRtns
Public Class Form3
    Dim something_changed As Boolean
    Dim flash_error As Boolean
    Dim sr As System.IO.StreamReader
    Dim sr2 As System.IO.StreamReader
    Dim univers_data_file_id As String
    Dim univers_data_pathfile As String
    Dim univers_param_file_id As String
    Dim univers_param_pathfile As String
    Dim univers_data_in_use_flag As Boolean
    ''' <summary>
    ''' Shared row cursor: Populate_List_Box uses it as its loop variable, and printing restarts it
    ''' at 1 and advances it across pages, so a print job must reset it first.
    ''' </summary>
    Dim ud As Integer
    ''' <summary>
    ''' Number of filled rows in univers_data, set by Load_Table; it bounds the list, print, sort
    ''' and save loops.
    ''' </summary>
    Dim univers_data_max_tables As Short
    Dim univers_data_first_buffer As String
    ''' <summary>
    ''' Rows are 1-based and index 0 is never used. A source with more than 500 entries raises an
    ''' exception in Load_Table, which that method's handler shows.
    ''' </summary>
    Dim univers_data(500) As String
    Dim univers_copy(999) As String
    Dim uc As Integer
    Dim print_line_lgth_error As Boolean
    Dim temp_byte As Byte
    Dim temp_buffer As String

    Dim form_size As Size
    Dim form_lower_size As Size
    Dim listbox_size As Size
    Dim listbox_lower_size As Size
    Dim icon_size As Size

    ''' <summary>
    ''' ComCode, MaxLen and Help span indexes 0 to 24; Print_Detail scans ComCode from 1 to MaxCode.
    ''' </summary>
    Dim MaxCode As Integer = 24
    Dim ComCode(MaxCode) As String
    Dim MaxLen(MaxCode) As Integer
    Dim Help(MaxCode) As String
    Dim Cmd As String
    Dim ComStr As String
    Dim Arg As String
    Dim Cmnd As String
    Dim Flag As Integer
    Dim Aflag As Integer
    Dim Cflag As Integer
    Dim Pptr As Integer
    Dim pressed_escape As Boolean

    Dim printFont As Font

    Public using_card(10) As Boolean

    Dim print_ud_file_id_2 As String
    Dim print_ud_pathfile_2 As String
    Dim print_srt_file_id_2 As String
    Dim print_srt_pathfile_2 As String
    Dim doing_multi_pages_2 As Boolean
    Dim print_page_count_2 As Integer = 1
    Dim brk_line_count As Integer
    Dim return_value As String
    Dim pressed_enter_in_nr_box As Boolean
    Dim pressed_enter_in_description_box As Boolean
    Dim doing_preview As Boolean
    Dim print_page_count As Integer
    Dim line As String
    Dim set_landscape As Boolean

    ''' <summary>
    ''' Declared without a type, so it is an Object. It holds the 1-based number of the page being
    ''' laid out in the current print job and is compared against FromPage and ToPage.
    ''' </summary>
    Dim what_page_am_i_on = 1
    Dim do_i_print_this_page As Boolean = True
    Dim univers_user_name As String
    Dim which_to_print As String
    ''' <summary>
    ''' Output slot of GetFileVersion and GetDosFileVersion; each caller reads it immediately after
    ''' the call, before the next lookup overwrites it.
    ''' </summary>
    Public return_version As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        icon_size.Height = 0
        icon_size.Width = 0

    End Sub
    ''' <summary>
    ''' Places the form at the top-left corner, clears the change flag, builds the table and list,
    ''' and selects the first entry.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Me.SetDesktopLocation(0, 0)
            something_changed = False

            Call Load_Table()


            Call Populate_List_Box()

            ' SetSelected(0) would throw on an empty list, so the selection is made only when rows
            ' exist.
            If ListBox1.Items.Count > 0 Then
                ListBox1.SetSelected(0, True)
            End If


            Exit Sub
        Catch ex As Exception
            MsgBox("Form3 Load rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Shows each non-empty row prefixed by its 1-based index, right-aligned in four characters.
    ''' For example, row 7 becomes "    7  " followed by the row text. Because empty slots are
    ''' skipped, the numbers can have gaps. The loop leaves ud at univers_data_max_tables + 1.
    ''' </summary>
    Sub Populate_List_Box()

        Try
            Me.ListBox1.BeginUpdate()
            Me.ListBox1.Items.Clear()
            Me.ListBox1.EndUpdate()

            ListBox1.BeginUpdate()
            For ud = 1 To univers_data_max_tables
                If univers_data(ud) = Nothing Then
                    Continue For
                End If
                ListBox1.Items.Add(" " & RSet(Format(ud, "###0"), 4) & "  " & univers_data(ud))
            Next
            ListBox1.EndUpdate()

            Exit Sub
        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Re-reads both list files and rebuilds the display, picking up any version changes on disk.
    ''' </summary>
    Private Sub Button_Fresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Fresh.Click
        Try

            Call Load_Table()
            Call Populate_List_Box()

            If ListBox1.Items.Count > 0 Then
                ListBox1.SetSelected(0, True)
            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Fresh_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A right-button press opens a preview instead of printing; the ordinary Click handler below
    ''' prints for real.
    ''' </summary>
    Private Sub Button_Print_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Call Process_Print_Button()
            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        Try
            doing_preview = False
            Call Process_Print_Button()

            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the row cursor and page counters, sets up the dialog and document, then either shows
    ''' the preview or prints once the user clicks OK. Afterwards the page range is reset so the
    ''' next job starts without one.
    ''' </summary>
    Sub Process_Print_Button()
        Try

            Dim DeResult As System.Windows.Forms.DialogResult

            ' BeginPrint resets these values again; setting them here also covers code that reads
            ' them before the job starts.
            ud = 1
            ' Fixed to "d", so only the detail report path runs.
            which_to_print = "d"

            print_page_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True


            Select Case which_to_print
                Case "d" 'detailed version selected
                    PrintDialog1.AllowSomePages = True
                Case "s" 'shortend version selected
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

            ' A fixed-pitch font is needed because columns are lined up by padding with spaces.
            printFont = New Font("Courier New", 7)

            If doing_preview = True Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController

            Else
                DeResult = PrintDialog1.ShowDialog()
                If DeResult = Windows.Forms.DialogResult.OK Then
                    PrintDocument1.Print()
                End If

            End If


            ' A FromPage of 0 is the value that Print_Detail and what_page_to_print treat as "no
            ' range, print every page".
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = Printing.PrintRange.AllPages


            Exit Sub
        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' If changes are flagged, asks for confirmation before leaving. It then shows Form1 again,
    ''' refreshes its list, restores its selection from return_ul, closes Form4 if open, and hides
    ''' and closes this form.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim quit_answer As MsgBoxResult
        Dim color_cycle As Integer = 1
        Try

            If something_changed = True Then
                quit_answer = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Quit without Saving?")
                If quit_answer = MsgBoxResult.No Then
                    MsgBox("Now you can click Save and then Quit")
                    Exit Sub
                End If

                MsgBox("All changes lost")
            End If

            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()

            Form1.ListBox1.SelectedIndex = Form1.return_ul
            If Form4.Visible = True Then
                Form4.Close()
            End If
            Me.Visible = False
            Me.Close()

            Exit Sub
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Each list file holds pairs of lines: a program file name followed by its release version. A
    ''' row is built as: name padded to 16 characters, two spaces, release version, padding to 34
    ''' characters, two spaces, the version found on disk, and padding to 52 characters. "Yes" is
    ''' added when the two version fields differ. For example, a 7-character name is padded to 16,
    ''' so the release version starts at column 19 and the found version at column 37.
    ''' </summary>
    Sub Load_Table()
        Dim swapped As Boolean
        Dim x As Integer = 1
        Dim temp_ud As String
        Dim z_exe_path As String


        Try
            z_exe_path = Form1.rtn.z_exe_path
            ' A trailing backslash is ensured so that appending a file name forms a valid path.
            If z_exe_path.EndsWith("\") Then

            Else
                z_exe_path = z_exe_path & "\"
            End If


            ' Every slot is cleared so rows from an earlier load cannot survive when the new lists
            ' are shorter.
            For x = 1 To 500
                univers_data(x) = Nothing
            Next
            x = 1

            univers_data_file_id = Form1.rtn.dos_ver_file
            univers_data_pathfile = Form1.data_path & univers_data_file_id
            ' A missing list file is skipped without a message, and rows continue from the current
            ' x.
            If File.Exists(univers_data_pathfile) Then
                sr = New System.IO.StreamReader(univers_data_pathfile)
                Do Until sr.EndOfStream
                    If sr.EndOfStream Then
                        Exit Do
                    End If
                    univers_data(x) = sr.ReadLine
                    ' The DOS-style lookup runs while the row still holds only the file name,
                    ' because the name is used as part of the path.
                    Call GetDosFileVersion(z_exe_path, univers_data(x))
                    If Len(univers_data(x)) < 16 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(16 - Len(univers_data(x)))
                    End If
                    univers_data(x) = univers_data(x) & "  " & sr.ReadLine
                    If Len(univers_data(x)) < 34 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(34 - Len(univers_data(x)))
                    End If
                    univers_data(x) = univers_data(x) & "  " & return_version
                    If Len(univers_data(x)) < 52 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(52 - Len(univers_data(x)))
                    End If
                    ' Compares the 16-character release field (columns 19–34) with the
                    ' 16-character found-version field (columns 37–52).
                    If Mid(univers_data(x), 19, 16) = Mid(univers_data(x), 37, 16) Then

                    Else
                        univers_data(x) = univers_data(x) & "Yes"
                    End If
                    x = x + 1
                Loop
                sr.Close()
            End If

            ' Entries from the second list are appended after the first list's rows, continuing
            ' from the same x.
            univers_data_file_id = Form1.rtn.win_ver_file
            univers_data_pathfile = Form1.data_path & univers_data_file_id
            If File.Exists(univers_data_pathfile) Then
                sr = New System.IO.StreamReader(univers_data_pathfile)
                Do Until sr.EndOfStream
                    If sr.EndOfStream Then
                        Exit Do
                    End If
                    univers_data(x) = sr.ReadLine
                    Call GetFileVersion(z_exe_path, univers_data(x))
                    If Len(univers_data(x)) < 16 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(16 - Len(univers_data(x)))
                    End If
                    univers_data(x) = univers_data(x) & "  " & sr.ReadLine
                    If Len(univers_data(x)) < 34 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(34 - Len(univers_data(x)))
                    End If
                    univers_data(x) = univers_data(x) & "  " & return_version
                    If Len(univers_data(x)) < 52 Then
                        univers_data(x) = univers_data(x) & Microsoft.VisualBasic.Space(52 - Len(univers_data(x)))
                    End If
                    If Mid(univers_data(x), 19, 16) = Mid(univers_data(x), 37, 16) Then

                    Else
                        univers_data(x) = univers_data(x) & "  Yes"
                    End If
                    x = x + 1
                Loop
                sr.Close()
            End If

            ' x points one past the last row written, so the count is x - 1.
            univers_data_max_tables = x - 1

            ' Closes VB file number 1, which is separate from the StreamReader closed above.
            FileClose(1)

            ' With zero or one row there is nothing to sort.
            If univers_data_max_tables < 2 Then
                Exit Sub
            End If

            swapped = False
            x = 1
            ' Bubble sort on the first 8 characters of each row. A pass compares neighbours from 1
            ' up to max-1. When x reaches the max, a pass with no swaps ends the method; otherwise
            ' another pass starts. For example, C, A, B becomes A, C, B and then A, B, C in the
            ' first pass, and the second pass finds no swaps and exits. Rows whose first 8
            ' characters match keep their relative order.
            Do
                If Mid(univers_data(x), 1, 8) > Mid(univers_data(x + 1), 1, 8) Then
                    temp_ud = univers_data(x)
                    univers_data(x) = univers_data(x + 1)
                    univers_data(x + 1) = temp_ud
                    swapped = True
                End If
                x = x + 1
                If x = univers_data_max_tables Then
                    If swapped = False Then
                        Exit Sub
                    End If
                    swapped = False
                    x = 1
                End If
            Loop

            Exit Sub
        Catch ex As Exception
            MsgBox("Load_Table rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the file version resource through FileVersionInfo. return_version is set to a blank
    ''' first, so if the file is missing (GetVersionInfo throws FileNotFoundException) the caller
    ''' still receives the blank after the error message.
    ''' </summary>
    Sub GetFileVersion(ByVal exe_path As String, ByVal exe_program As String)
        Dim myFileVersionInfo As FileVersionInfo

        Try

            return_version = " "
            myFileVersionInfo = FileVersionInfo.GetVersionInfo(exe_path & exe_program)
            return_version = myFileVersionInfo.FileVersion


            Exit Sub
        Catch ex As Exception
            MsgBox("GetFileVersion rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole program file as text and searches for the literal "7.50.". It copies
    ''' characters from there up to the next Chr(0) and pads the result to 14 characters. If the
    ''' file is missing or the literal is not found, return_version stays a single space.
    ''' </summary>
    Sub GetDosFileVersion(ByVal exe_path As String, ByVal exe_program As String)
        Dim dos_buffer As String
        Dim x As Long
        Dim found_it As Boolean = False
        Dim temp_text
        Dim temp_text2 As String

        Try

            dos_buffer = Nothing
            return_version = " "
            If File.Exists(exe_path & exe_program) Then

                sr2 = New System.IO.StreamReader(exe_path & exe_program)
                temp_text = sr2.ReadToEnd

                'do the read of the DOS program to locate the version literal
                For x = 1 To Len(temp_text) - 6
                    If Mid(temp_text, x, 5) = "7.50." Then
                        return_version = "7.50."
                        ' Moves x past the five matched characters so the copy starts with what
                        ' follows the literal.
                        x = x + 5
                        Do Until Mid(temp_text, x, 1) = Chr(0)
                            return_version = return_version & Mid(temp_text, x, 1)
                            x = x + 1
                        Loop
                        ' A result of 14 or more characters is kept as is; a shorter one is
                        ' padded, so a 9-character result gets 5 spaces.
                        If Len(return_version) >= 14 Then
                            Exit For
                        End If
                        return_version = return_version & Space(14 - Len(return_version))
                        Exit For

                    End If

                Next

                sr2.Close()

            Else

            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("GetDosFileVersion rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Byte-by-byte variant that uses VB file number 3 and a sliding five-character window to look
    ''' for the same literal, then reads up to 10 more bytes, stopping at a zero byte. It shows a
    ''' message naming each file it has processed.
    ''' </summary>
    Sub GetDosFileVersion2(ByVal exe_path As String, ByVal exe_program As String)
        Dim dos_buffer As String
        Dim x As Integer
        Dim found_it As Boolean = False
        Dim temp_text As String
        Dim temp_text2 As String
        Dim char_counter As Integer = 0
        Dim y As Byte

        Try

            dos_buffer = Nothing
            return_version = " "

            If File.Exists(exe_path & exe_program) Then

                FileOpen(3, exe_path & exe_program, OpenMode.Binary)

                ' Fills the window with the first five bytes before the sliding loop begins.
                For x = 1 To 5
                    FileGet(3, y)
                    char_counter = char_counter + 1
                    dos_buffer = dos_buffer & Chr(y)
                Next

                'read the DOS program a byte at a time to locate the version literal
                Do While EOF(3) = False
                    If EOF(3) Then
                        Exit Do
                    End If

                    FileGet(3, y)
                    char_counter = char_counter + 1
                    ' Drops the oldest character so the window stays at five characters once the
                    ' new byte is appended.
                    dos_buffer = Mid(dos_buffer, 2, 4)
                    dos_buffer = dos_buffer & Chr(y)
                    If dos_buffer = "7.50." Then
                        temp_text = Nothing
                        For x = 1 To 10
                            FileGet(3, y)
                            If y = 0 Then
                                Exit For
                            End If
                            temp_text = temp_text & Chr(y)
                        Next
                        return_version = dos_buffer & temp_text
                        Exit Do
                    End If

                Loop

            Else
                Exit Sub
            End If

            FileClose(3)
            MsgBox("processed exe = " & exe_path & exe_program)

            Exit Sub
        Catch ex As Exception
            MsgBox("GetDosFileVersion rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the rows to univers_data_pathfile, which holds whichever path Load_Table set last.
    ''' The file gets a Short count, then 62 zero characters, then each non-empty row right-trimmed
    ''' and fitted to 64 characters. A shorter row gets a Chr(254) marker before the padding; for
    ''' example, a 55-character row becomes the row, Chr(254) and 8 spaces. LSet cuts longer rows
    ''' down to 64 characters.
    ''' </summary>
    Sub Unload_Table()
        Dim x As Integer = 1
        Dim save_buffer As String
        Try


            ' The file is deleted first because a binary open does not truncate, and a shorter
            ' output would otherwise leave old bytes at the end.
            If File.Exists(univers_data_pathfile) Then
                File.Delete(univers_data_pathfile)
            Else

            End If

            FileOpen(1, univers_data_pathfile, OpenMode.Binary, OpenAccess.Write)
            FilePut(1, univers_data_max_tables)
            FilePut(1, StrDup(62, Chr(0)), , False)
            Do Until x > univers_data_max_tables
                If univers_data(x) = Nothing Then
                    x = x + 1
                    Continue Do
                End If

                save_buffer = RTrim(univers_data(x))
                If Len(save_buffer) <> 64 Then
                    save_buffer = LSet(save_buffer & Chr(254), 64)
                End If
                FilePut(1, save_buffer, , False)
                x = x + 1

            Loop


            FileClose(1)

            Exit Sub
        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the list and refills it from univers_data without re-reading the files.
    ''' </summary>
    Sub Repopulate_ListBox()

        Try
            Me.ListBox1.BeginUpdate()
            Me.ListBox1.Items.Clear()
            Me.ListBox1.EndUpdate()

            Call Populate_List_Box()


            Exit Sub
        Catch ex As Exception
            MsgBox("Repopulate_ListBox rtn failed: " & ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Brings Form4 forward with the cursor in its find box.
    ''' </summary>
    Private Sub FindAndReplaceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Form4.Visible = True
            Form4.Activate()
            Form4.cmb_find_what.Focus()


            Exit Sub
        Catch ex As Exception
            MsgBox("FindAndReplaceToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub LabelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            Exit Sub
        Catch ex As Exception
            MsgBox("LabelsToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub VariablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            Exit Sub
        Catch ex As Exception
            MsgBox("VariablesToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub IncludesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            Exit Sub
        Catch ex As Exception
            MsgBox("IncludesToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub TablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            Exit Sub
        Catch ex As Exception
            MsgBox("TablesToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub LevelNamesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            Exit Sub
        Catch ex As Exception
            MsgBox("LevelNamesToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows Form5 at a fixed screen position with its number box cleared and focused.
    ''' </summary>
    Private Sub GoToToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Form5.Visible = True
            Form5.Activate()
            Form5.SetDesktopLocation(240, 440)
            Form5.num_goto.ResetText()
            Form5.num_goto.Focus()

            Exit Sub
        Catch ex As Exception
            MsgBox("GoToToolStripMenuItem_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs once per physical page; only the "d" report draws anything.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try
            Select Case which_to_print
                Case "d" 'run detail report
                    Call Print_Detail(sender, e)
                Case "s"
            End Select

            Exit Sub
        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs at the start of every print job, including each preview render, so a preview followed
    ''' by a print both begin at row 1, page 1.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ud = 1
        print_page_count = 1
        what_page_am_i_on = 1
        do_i_print_this_page = True
    End Sub
    Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        Dim blackPen As Pen
        Dim count As Integer
        Dim prt_buffer As String
        Dim x As Integer
        Dim leftMargin As Single
        Dim topMargin As Single
        Dim yPos As Single
        Dim linesPerPage As Single

        Const boxlength As Integer = 775


        Try
            linesPerPage = 0.0
            yPos = 0.0
            count = 0
            leftMargin = 10
            topMargin = 50
            blackPen = New Pen(Color.Black, 1)

            Do



                ' Cleared on each pass and set again only if rows remain after this page.
                e.HasMorePages = False

                ' Number of lines that fit inside the margins. For example, a margin height of 900
                ' and a line height of 10 give 90 lines, so rows stop when count reaches 87.
                linesPerPage = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)


                Call Print_Top_Header_Detail(e, yPos, count, leftMargin, topMargin, blackPen)

                line = Space(1) & "Line" & Space(2) & "Program" & Space(8) & "Release Version" & Space(5) & "Your Version" & Space(3) & "Different"
                ' Each line's vertical position is the top margin plus count times the font's line
                ' height.
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If

                count += 1


                'Print the border lines.
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + boxlength, yPos)

                End If
                count += 1

                ' Empty slots advance ud without using a printed line.
                Do Until count >= (linesPerPage - 3)
                    If univers_data(ud) <> Nothing Then
                        prt_buffer = Space(14)
                        ' Looks for a ComCode entry whose first character matches the row's. It
                        ' takes up to 14 characters starting at column 33, cut just before any
                        ' ")".
                        For x = 1 To MaxCode
                            If Mid(univers_data(ud), 1, 1) = Mid(ComCode(x), 1, 1) Then
                                prt_buffer = Mid(ComCode(x), 33, 14)
                                If InStr(prt_buffer, ")") = 0 Then
                                    Exit For
                                End If
                                prt_buffer = Mid(prt_buffer, 1, InStr(prt_buffer, ")") - 1)
                            End If
                        Next

                        ' Uses the same numbered layout as the list box, so printed and on-screen
                        ' numbers match.
                        line = " " & RSet(Format(ud, "###0"), 4) & Space(2) & univers_data(ud)
                        yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

                        what_page_to_print()
                        If do_i_print_this_page Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                        End If

                        count += 1
                    End If
                    ud += 1
                    ' After the last row, line is set to Nothing to mark the end of the data for
                    ' the check below.
                    If ud > univers_data_max_tables Then
                        line = Nothing
                        Exit Do
                    End If

                Loop


                'Determine whether the end of the page has been reached.
                If Not line Is Nothing Then
                    e.HasMorePages = True


                Else 'end of file
                    e.HasMorePages = False
                End If


                'Print the border lines.
                count = 80
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + boxlength, yPos)
                End If
                count += 1


                'FOOTER
                line = Space(2) & Mid("Fatal Error File", 40) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_i_print_this_page Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
                End If


                ' Both counters advance for every page laid out, including pages skipped by the
                ' range.
                what_page_am_i_on += 1
                print_page_count += 1

                ' With no range there is one page per call. Past ToPage the job stops. Once the
                ' counter has passed FromPage, the method returns so the next page gets its own
                ' PrintPage event. Otherwise it loops to lay out the next skipped page on the same
                ' sheet.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    Exit Do
                ElseIf PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Do
                ElseIf what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub
                End If


                ' Resets layout values so the next page in the loop starts at the top.
                linesPerPage = 0.0
                yPos = 0.0
                count = 0
                leftMargin = 10
                topMargin = 50

            Loop

            Exit Sub
        Catch ex As Exception
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the draw flag to True when there is no range (FromPage 0) or when FromPage ≤ current
    ''' page ≤ ToPage. For example, with the range 2–3, pages 2 and 3 draw while pages 1 and 4 do
    ''' not.
    ''' </summary>
    Sub what_page_to_print()
        Try

            do_i_print_this_page = True

            If PrintDialog1.PrinterSettings.FromPage = 0 Then
                Exit Sub
            End If

            If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
                If PrintDialog1.PrinterSettings.ToPage >= what_page_am_i_on Then

                Else
                    do_i_print_this_page = False
                End If

            Else

                do_i_print_this_page = False
            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " & ex.ToString & " ABORTING")
        End Try
    End Sub
    ''' <summary>
    ''' The parameters are ByRef, so the advanced count and yPos flow back to Print_Detail. It draws
    ''' the title line, a line with the date, centred user title and time, and a rule, adding 3 to
    ''' count.
    ''' </summary>
    Sub Print_Top_Header_Detail(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, _
                                ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        Dim x As Integer
        Dim output_middle_line As String
        Try

            line = Space(30) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & Form1.rtn.end_copyright_year & Space(8) & "Ver " & Form1.rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            output_middle_line = RTrim(Form1.rtn.z_user_name) & "  Module Version Listing"
            ' Padding on each side that centres the title in 109 columns. The Integer assignment
            ' rounds half to even, so a 40-character title gives 34.5 and then 34. A title over
            ' 109 characters makes x negative, and Space then raises an exception that the handler
            ' shows.
            x = (109 - Len(output_middle_line)) / 2

            'Output the Current Date at the left of the first line.
            line = DateString() & Space(x) & output_middle_line & Space(x) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1


            'Output the Header.

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If

            count += 1

            Exit Sub
        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
