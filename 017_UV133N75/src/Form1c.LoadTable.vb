' Starts a report generator form and loads the table index it lists. The constructor runs a chain
' of checks through Univers.Routines, and any failure sets data_path to Nothing so that Form1_Load
' closes the application. Form1_Load calls Load_Table, which claims the index file by writing this
' station's number into its first field. Load_Table then reads the table lines, the nc card data,
' the factor names (Process_Factor_Names) and the formats (Process_Factor_Formats).
' Populate_List_Box turns the stored lines into list entries. Quitting releases this station's
' entry in the sysparfile and clears the lock, but only if this station took it.
Imports System.IO
Imports System.Security.Permissions
Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    Private rtn As New Univers.Routines
    ''' <summary>
    ''' The nf_ arrays hold one row for each run of 256 na entries, with nine rows (0 to 8) and
    ''' columns 0 to 255, all filled by Process_Factor_Names.
    ''' </summary>
    Dim nf_pos(8, 255) As Int16
    Dim nf_level_seg(8, 255) As Int16
    Dim nf_cat_levels(8, 255) As Byte
    Dim nf_name(8, 255) As String
    Dim nf_format(8, 255) As Byte
    Dim nf_size(8, 255) As Byte
    Dim nf_type(8, 255) As Byte
    ''' <summary>
    ''' Filled from index 1 by Process_Factor_Formats, so index 0 stays empty.
    ''' </summary>
    Dim nr_format(255) As String
    ''' <summary>
    ''' Indexed by the three-digit table number read from the index file, so slot 0 never gets a
    ''' table line.
    ''' </summary>
    Dim univers_index_line(999) As String
    ''' <summary>
    ''' One entry per card (0 to 8), read in order from the nc file by Load_Table.
    ''' </summary>
    Dim nc_card_name(8) As String
    Dim nc_max_card_factors(8) As Byte
    Dim cmdline(1) As Object
    Dim using_card(10) As Boolean

    Dim print_page_count_2 As Integer = 1
    Dim display_program_name As String = "Report Generator"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        Try

            ' Each check below counts as passed only when it returns Nothing. Any other result
            ' sets data_path to Nothing, and Form1_Load reads that as the signal to exit.
            MyPath = CurDir()
            return_value = CType(rtn.Get_uvguilnk(MyPath), String)
            If return_value = Nothing Then
            Else
                data_path = Nothing
                Exit Sub
            End If
            return_value = CType(rtn.Get_Common_Block_File, String)
            If return_value = Nothing Then
            Else
                data_path = Nothing
                Exit Sub
            End If

            If rtn.z_1 >= 0 Then
                MsgBox("You cant run this Application from the DOS Prompt")
                data_path = Nothing
                Exit Sub
            End If
            return_value = CType(rtn.Determine_Security, String)
            If return_value = Nothing Then
            Else
                data_path = Nothing
                Exit Sub
            End If

            ' A trailing backslash is added so that each file id below can be joined straight onto
            ' the path.
            data_path = rtn.z_data_path

            If data_path.EndsWith("\") Then
            Else
                data_path = data_path & "\"
            End If
            univers_index_user_name = rtn.z_user_name
            ' Each file id is a prefix from rtn followed by z_ver and z_user, so every version and
            ' user gets its own files.
            selfil_file_id = rtn.m095ndx & rtn.z_ver & rtn.z_user
            nc_file_id = rtn.m020tbl1 & rtn.z_ver & rtn.z_user
            univers_index_file_id = rtn.m133ndx & rtn.z_ver & rtn.z_user
            u011_file_id = rtn.sysparfile & rtn.z_ver & rtn.z_user
            selfil_in_use_flag = False
            univers_index_pathfile = data_path & univers_index_file_id
            exe_path = rtn.z_exe_path

            lsn = rtn.z_lsn
            ' Station 0 is refused because 0 in the index lock field means free, so a lock taken
            ' by station 0 could not be told apart from no lock.
            If lsn = 0 Then
                MsgBox("Can't find Logical Station Number." & vbCr & MyPath & vbCr & "Aborting.", 16)
                data_path = Nothing
                Exit Sub
            End If

        Catch ex As Exception

            MsgBox("Form1 New rtn failed: " & ex.ToString)

        End Try
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If data_path = Nothing Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            ' This flag is set only when another station holds the index. In that case the lock
            ' must not be cleared, so the exit skips Unlock_univers_index_Index.
            univers_index_in_use_flag = False
            Load_Table()
            If univers_index_in_use_flag Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If
            ' Load_Table clears data_path when an nc, na, nf or nr file is missing. The index is
            ' already locked by then, so it must be unlocked before exiting.
            If data_path = Nothing Then
                Unlock_univers_index_Index()
                Application.Exit()
                Me.Close()
                Exit Sub
            End If


            Populate_List_Box()


            SetDesktopLocation(0, 0)

            Me.txt_add_table_nr.Visible = False
            txt_add_table_description.Visible = False
            Label5.Visible = False
            Label6.Visible = False
            add_in_progress = False
            ListBox1.SetSelected(0, True)

        Catch ex As Exception

            MsgBox("Form1_Load rtn failed: " & ex.ToString)

        End Try
    End Sub

    Public Sub Load_Table()
        Dim first_unfilled_name As Integer = 1
        Try

            ' The lock is claimed in two steps: write this station's number at byte 1, then close,
            ' reopen and read it back. If another station wrote in between, the read-back differs
            ' and the load stops. CByte raises an exception caught below when lsn is above 255.
            FileOpen(1, univers_index_pathfile, OpenMode.Binary)
            FileGet(1, univers_index_index_lock)
            If univers_index_index_lock = 0 Then
                Seek(1, 1)
                univers_index_index_lock = CByte(lsn)
                FilePut(1, univers_index_index_lock)
                FileClose(1)
                FileOpen(1, univers_index_pathfile, OpenMode.Binary)
                FileGet(1, univers_index_index_lock)
                If univers_index_index_lock = lsn Then
                Else
                    FileClose(1)
                    MsgBox("Cant lock Report Generator file.  In use by " & univers_index_index_lock & ".  Cannot proceed.", MsgBoxStyle.Critical, "File in use")
                    univers_index_in_use_flag = True
                    Exit Sub
                End If
            Else
                FileClose(1)
                MsgBox("Report Generator File in use by station nr " & univers_index_index_lock & ".  Cannot proceed until user has closed file.", MsgBoxStyle.Critical, "File in use")
                univers_index_in_use_flag = True
                Exit Sub
            End If

            ' The header is the lock field, the table count and 79 characters that are kept as
            ' they are.
            FileGet(1, univers_index_max_tables)
            univers_index_first_buffer = Space(79)
            FileGet(1, univers_index_first_buffer)


            univers_index_line(0) = Space(82)
            ' Reading stops after the table count is reached or at end of file. Each record is a
            ' lock field, a three-digit number and 78 characters. The text is stored at the slot
            ' given by its number, so "012" goes to slot 12 whatever its place in the file. A
            ' number that is not numeric fails in CInt and ends the load in the Catch.
            While Not (EOF(1) Or first_unfilled_name > univers_index_max_tables)
                FileGet(1, univers_index_lock)
                univers_index_nr = Space(3)
                FileGet(1, univers_index_nr)
                ul = CInt(univers_index_nr)
                bypass_buffer = Space(78)
                FileGet(1, bypass_buffer)
                univers_index_line(ul) = bypass_buffer
                first_unfilled_name += 1
            End While
            FileClose(1)

            If data_path.EndsWith("\") Then
                nc_pathfile = data_path & nc_file_id
            Else
                nc_pathfile = data_path & "\" & nc_file_id
            End If

            If File.Exists(nc_pathfile) Then
            Else
                MsgBox("NC file " & vbCr & """" & nc_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If
            FileOpen(1, nc_pathfile, OpenMode.Binary)
            ' Each card record that follows is 16 bytes: 9 skipped characters, one factor-count
            ' byte, 2 skipped characters and a 4-character name.
            bypass_buffer = Space(48)   'bypass first 12 records
            FileGet(1, bypass_buffer)
            ' The counter is reused here as a card index from 0 to 8.
            For first_unfilled_name = 0 To 8
                bypass_buffer = Space(9)
                FileGet(1, bypass_buffer)
                FileGet(1, nc_max_card_factors(first_unfilled_name))
                bypass_buffer = Space(2)
                FileGet(1, bypass_buffer)
                nc_card_name(first_unfilled_name) = Space(4)
                FileGet(1, nc_card_name(first_unfilled_name))
            Next
            FileClose(1)


            Process_Factor_Names()
            Process_Factor_Formats()
        Catch ex As Exception

            FileClose(1)
            MsgBox("Load_Table rtn failed: " & ex.ToString)

        End Try
    End Sub

    Public Sub Process_Factor_Names()
        Dim nf_buf_2 As String
        Dim segment_lock As Short
        Dim file_number As Integer
        Dim record_count As Integer
        Try
            na_file_id = rtn.m020ndx1 & rtn.z_ver & rtn.z_user

            If data_path.EndsWith("\") Then
                na_pathfile = data_path & na_file_id
            Else
                na_pathfile = data_path & "\" & na_file_id
            End If

            If File.Exists(na_pathfile) Then
            Else
                MsgBox("Na file " & vbCr & """" & na_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If
            ' Unlike the other files, this name is fixed and does not carry the version or user.
            nf_file_id = "u020nf70.usr"
            If data_path.EndsWith("\") Then
                nf_pathfile = data_path & nf_file_id
            Else
                nf_pathfile = data_path & "\" & nf_file_id
            End If

            If File.Exists(nf_pathfile) Then
            Else
                MsgBox("NF file " & vbCr & """" & nf_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If
            FileOpen(1, na_pathfile, OpenMode.Binary)
            FileOpen(2, nf_pathfile, OpenMode.Binary)
            nf_buf_2 = Space(128)
            ' The na file has a 128-character header and then one Short per entry. A nonzero value
            ' is a record number in the nf file, counting from 1.
            FileGet(1, nf_buf_2)
            file_number = 0
            record_count = 0
            Do Until EOF(1)
                FileGet(1, segment_lock)
                ' A zero entry leaves its array slot empty but still uses up a position, so slots
                ' stay in line with entry order.
                If segment_lock = 0 Then
                Else
                    nf_buf_2 = Space(2)
                    ' The nf records are 33 bytes: 2 skipped, type 1, size 1, pos 2, level_seg 2,
                    ' cat_levels 1, format 1, 3 skipped and a 20-character name. Record 3
                    ' therefore starts at byte (2 * 33) + 1 = 67. The explicit position only needs
                    ' setting here, because the field reads that follow continue from it.
                    FileGet(2, nf_buf_2, ((segment_lock - 1) * 33) + 1)
                    FileGet(2, nf_type(file_number, record_count))
                    FileGet(2, nf_size(file_number, record_count))
                    FileGet(2, nf_pos(file_number, record_count))
                    FileGet(2, nf_level_seg(file_number, record_count))
                    FileGet(2, nf_cat_levels(file_number, record_count))
                    FileGet(2, nf_format(file_number, record_count))
                    nf_buf_2 = Space(3)
                    FileGet(2, nf_buf_2)
                    nf_buf_2 = Space(20)
                    FileGet(2, nf_buf_2)
                    nf_name(file_number, record_count) = StrConv(rtn.WipeOut(nf_buf_2), vbProperCase)
                End If
                record_count += 1
                ' Every 256 entries start a new row. For example, entry 300 (counting from 0)
                ' lands in row 1, column 44. More than 2304 entries go past the arrays and end in
                ' the Catch.
                If record_count = 256 Then
                    record_count = 0
                    file_number += 1
                End If
            Loop
            FileClose(1)
            FileClose(2)

        Catch ex As Exception
            FileClose(1)
            FileClose(2)
            MsgBox("error in Process_Factor_Names rtn " & ex.ToString)
        End Try
    End Sub
    Public Sub Process_Factor_Formats()
        Dim nr_buf_2 As String
        Dim nr_max As Short
        Dim record_count As Integer
        Try
            nr_file_id = rtn.m020tbl3 & rtn.z_ver & rtn.z_user
            If data_path.EndsWith("\") Then
                nr_pathfile = data_path & nr_file_id
            Else
                nr_pathfile = data_path & "\" & nr_file_id
            End If
            If File.Exists(nr_pathfile) Then
            Else
                MsgBox("Nr file " & vbCr & """" & nr_pathfile & """" & vbCr & " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If
            FileOpen(1, nr_pathfile, OpenMode.Binary)
            ' The header is a Short count followed by 30 characters. Then up to that many
            ' 32-character formats are read, each cleaned by rtn.WipeOut.
            FileGet(1, nr_max)
            nr_buf_2 = Space(30)
            FileGet(1, nr_buf_2)
            record_count = 1
            Do While Not (record_count > nr_max Or EOF(1))
                nr_buf_2 = Space(32)
                FileGet(1, nr_buf_2)
                nr_buf_2 = rtn.WipeOut(nr_buf_2)
                nr_format(record_count) = nr_buf_2
                record_count += 1
            Loop
            FileClose(1)

        Catch ex As Exception
            FileClose(1)
            MsgBox("error in Process_Factor_Formats rtn " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_List_Box()
        Dim day_low As Integer
        Dim day_high As Integer
        Try
            ListBox1.BeginUpdate()
            ' The clear gets its own BeginUpdate/EndUpdate pair before the refill.
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()

            ListBox1.BeginUpdate()

            ' Empty slots are skipped, so the list is in table-number order. Each entry is a
            ' space, the three-digit number, six spaces, characters 1 to 39 of the line, two
            ' spaces and the date as mm/dd/yyyy.
            For ul = 1 To 999
                If univers_index_line(ul) = Nothing Then
                Else
                    ' The date is packed into characters 41 and 42. Year is 1900 plus low\2. Month
                    ' is the low bit of low times 8, plus high\32. Day is high mod 32. Example: low
                    ' 101 and high 70 give year 1950, month 8 + 2 = 10, day 6. A year 128 or more
                    ' before this one was stored from 2028 on, when the 7 bits of the year started
                    ' again.
                    day_low = Asc(Mid(univers_index_line(ul), 41, 1))
                    day_high = Asc(Mid(univers_index_line(ul), 42, 1))
                    ' Int on the division gives whole years. For example, day_low 101 gives 50.
                    univers_index_date_yr = (1900 + Int(day_low / 2))
                    If univers_index_date_yr + 128 <= CInt(Mid$(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
                    univers_index_date_mo = ((day_low Mod 2) * 8) + Int(day_high / 32)
                    univers_index_date_da = day_high Mod 32

                    ListBox1.Items.Add(" " & Format(ul, "000").ToString & _
                                        "      " & _
                                        rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)) & _
                                        "  " & _
                                        Format(univers_index_date_mo, "00") & "/" & _
                                        Format(univers_index_date_da, "00") & "/" & _
                                        univers_index_date_yr)

                End If

            Next
            ListBox1.EndUpdate()

        Catch ex As Exception

            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)

        End Try
    End Sub


    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            ' An add still open is cancelled first so its message appears before the form closes.
            If add_in_progress Then
                Add_Canceled()
            End If

            Release_Selfil_Entry_In_UV011()
            ' Parameter 1 of the common block is set to "000" and written back before exit.
            rtn.z_cbf_param(1) = "000"
            return_value = CType(rtn.Put_Common_Block_File(), String)
            ' The lock belongs to another station, so it is left alone.
            If univers_index_in_use_flag Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            ' The path is empty only if the constructor stopped before setting it, and then there
            ' is no index lock to clear.
            If univers_index_pathfile = Nothing Then
            Else
                Unlock_univers_index_Index()
            End If
            Application.Exit()
            Me.Close()
        Catch ex As Exception

            MsgBox("Button_Quit rtn failed: " & ex.ToString)

        End Try
    End Sub

    Public Sub Release_Selfil_Entry_In_UV011()
        Dim loop_ctr As Integer
        Dim lock As Byte
        Try
            u011_pathfile = data_path & u011_file_id
            If File.Exists(u011_pathfile) Then
            Else
                Exit Sub
            End If
            FileOpen(3, u011_pathfile, OpenMode.Binary)
            ' Each station's entry starts at ((lsn * 50) + 50) * 4 + 1. For example, station 1
            ' starts at byte 401.
            Seek(3, ((lsn * 50) + 50) * 4 + 1)
            'writes 8 NULLS then 4 bytes fields. then 108 more bytes to get to next LSN
            For loop_ctr = 1 To 8
                FilePut(3, Chr(0))
            Next
            ' These reads move past the 4-byte field without changing it.
            For loop_ctr = 1 To 4
                FileGet(3, lock)
            Next
            For loop_ctr = 1 To 108
                FilePut(3, Chr(0))
            Next
            FileClose(3)
        Catch ex As Exception

            MsgBox("Release_Selfil_Entry_In_UV011 rtn failed: " & ex.ToString)

        End Try
    End Sub

    Public Sub Unlock_univers_index_Index()
        Try

            FileOpen(1, univers_index_pathfile, OpenMode.Binary)
            FileGet(1, univers_index_index_lock)
            univers_index_index_lock = 0
            ' Byte 1 is where Load_Table wrote this station's number, and writing 0 there marks
            ' the index as free.
            Seek(1, 1)
            FilePut(1, univers_index_index_lock)
            FileClose(1)

        Catch ex As Exception
            MsgBox("Unlock_univers_index_Index rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the three modes is cleared on its own with its own message, so any mix of them can
    ''' be cancelled in one call.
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
            ' Only the low four bits of each value are compared. For example, user_rw 35 gives 3,
            ' and a requirement of 20 gives 4, so 3 < 4 and the add is refused.
            If rtn.user_rw Mod 16 < rtn.sys_par_100(25, 2) Mod 16 Then
                MsgBox("You have insufficient rights." & vbCr & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                Exit Sub
            End If
        End If
        txt_add_table_nr.Visible = True
        txt_add_table_description.Visible = True
        Label5.Visible = True
        Label6.Visible = True
        txt_add_table_nr.Focus()
        add_in_progress = True
        ' With AcceptsReturn set, Enter goes to the text boxes instead of the form, and the two
        ' flags below start each add with no Enter recorded.
        txt_add_table_nr.AcceptsReturn = True
        txt_add_table_description.AcceptsReturn = True
        pressed_enter_in_nr_box = False
        pressed_enter_in_description_box = False
    End Sub
End Class
