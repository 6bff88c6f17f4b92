' Builds the data folder and file names from values supplied by the Routines helper at
' construction, then, on Load, takes a station lock on the index file, reads its table lines and
' nine card entries, and calls three readers that fill the shared Friend arrays with factor names,
' formats and level names. A cleared data_path is the common failure signal: the constructor and
' every reader set it to Nothing, and Form1_Load checks it to release the lock and exit. File
' numbers 1 and 2 are shared by the readers, which run one after another and close their handles
' on the normal path before returning.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.IO.File
Imports Univers
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Public ReadOnly Property Filename() As String
        Get
            Return univers_import_external_pathfile
        End Get
    End Property

    Public Property InitialDirectory() As String
        Get
            ' Falls back to the process's current directory the first time it is read; setting
            ' Nothing makes the next read fall back again.
            If (Me.defaultPath Is Nothing) Then
                Me.defaultPath = My.Computer.FileSystem.CurrentDirectory
            End If
            Return Me.defaultPath
        End Get
        Set(ByVal Value As String)
            Me.defaultPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Bounds of 8 give indices 0 to 8, matching the nine card entries Load_Table reads; the nl
    ''' arrays are 99 segments by 99 levels, filled by Process_Level_Names.
    ''' </summary>
    Friend nc_card_name(8) As String, nc_max_card_factors(8) As Byte, nl_value(98, 98) As Short, nl_name(98, 98) As String
    Dim coff() As String
    Dim cmdline(1) As Object
    Dim rsp As String
    Friend rtn As New Routines
    ''' <summary>
    ''' First index is a block of 256 factor slots and second index is the slot within it, so 9
    ''' blocks of 256 entries; Process_Factor_Names fills them in file order.
    ''' </summary>
    Friend nf_pos(8, 255) As Short, nf_level_seg(8, 255) As Short, nf_cat_levels(8, 255) As Byte, nf_name(8, 255) As String, nf_format(8, 255) As Byte, nf_size(8, 255) As Byte, nf_type(8, 255) As Byte
    ''' <summary>
    ''' Process_Factor_Formats fills indices 1 up to the count stored in the file; index 0 is left
    ''' unset.
    ''' </summary>
    Friend nr_format(255) As String
    ''' <summary>
    ''' Indexed by the three-character table number read from each index record, so table numbers 0
    ''' to 999 fit.
    ''' </summary>
    Friend univers_index_line(999) As String
    Friend using_card(10) As Boolean
    Dim print_page_count_2 As Integer = 1
    Dim line_no As Integer
    Dim display_program_name As String = "Static Index"
    Friend selfil_line(999) As String
    Dim selfil_file_size As Integer      'number of entries in an index file
    Dim selfil_max_sets As Integer       'max number of datasets in file
    Dim selfil_max_cards As Integer      'max number of cardsets within a dataset within a file
    Dim selfil_max_items As Integer      'max number of factors/haeders within a card within a dataset within a file
    Dim selfil_max_srch As Integer       'max number of criteria statements within the search array
    Dim selfil_card_type(4) As Byte      'contains card codes of last card read
    Dim selfil_set_nr(12) As Byte        'contains the relative set numbers of the last card read
    Dim selfil_card_nr(12) As Byte       'contains alpha card sequence within a set
    Dim selfil_for_file As Byte          'UV files for which this index is valid
    Friend selfil_srch_card_type(4) As Byte 'contains card types associated with item names
    Friend selfil_srch_item_nr(4) As Byte   'contains factor/header/logical numbers
    Friend selfil_srch_condition(4) As Byte 'contains conditions which must be met
    Friend selfil_srch_relation(4) As Byte  'contains relationships between search conditions
    Friend selfil_srch_string(4) As String  'contains the values of the selection data
    Dim selfil_number_of_searchs As Byte 'number of selection statements
    Dim selfil_number_of_lines As Integer
    Dim selfil_progname As String
    Dim linetoedit As String
    Dim option_FF As Byte
    Dim universe_name As String
    Dim error_mesg As String
    Dim disp_selfil_srch_line(4) As String

#End Region

    ''' <summary>
    ''' Runs the Routines checks in order; any return_value other than Nothing counts as failure,
    ''' clears data_path and stops, which Form1_Load then treats as a reason to exit.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            MyPath = CurDir()
            return_value = rtn.Get_uvguilnk(MyPath)
            If return_value = Nothing Then
            Else
                data_path = Nothing
                Exit Sub
            End If

            return_value = rtn.Get_Common_Block_File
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

            return_value = rtn.Determine_Security
            If return_value = Nothing Then
            Else
                data_path = Nothing
                Exit Sub
            End If

            data_path = rtn.z_data_path
            ' The trailing separator lets univers_index_pathfile be formed by plain concatenation
            ' below.
            If data_path.EndsWith("\") Then
            Else
                data_path = data_path + "\"
            End If

            univers_index_user_name = rtn.z_user_name
            ' Each file id joins a base name with the version and user suffixes, so each version
            ' and user pair resolves to its own set of files.
            selfil_file_id = rtn.m095ndx + rtn.z_ver + rtn.z_user

            nc_file_id = rtn.m020tbl1 + rtn.z_ver + rtn.z_user

            univers_index_file_id = rtn.m155ndx + rtn.z_ver + rtn.z_user
            u011_file_id = rtn.sysparfile + rtn.z_ver + rtn.z_user
            selfil_in_use_flag = False
            univers_index_pathfile = data_path + univers_index_file_id
            exe_path = rtn.z_exe_path
            lsn = rtn.z_lsn
            ' A station number of 0 is rejected because a lock field of 0 means the index file is
            ' free, so such a station could not be told apart from no holder.
            If lsn = 0 Then
                MsgBox("Can't find Logical Station Number." & Chr(13) & _
                    MyPath & Chr(13) & "Aborting.", MsgBoxStyle.Critical)
                data_path = Nothing
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Form1 New rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Nothing here means the constructor failed before any lock was taken, so the form
            ' just exits.
            If data_path = Nothing Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            univers_index_in_use_flag = False
            Load_Table()
            ' Load_Table clears data_path on a missing file or an exception, possibly after this
            ' station has written its lock, so the lock is released before exiting; when another
            ' station holds the file, only the in-use flag is set and its lock is left alone.
            If data_path = Nothing Then
                Release_Index_Lock()
            End If
            If univers_index_in_use_flag = True Or data_path = Nothing Then

                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            Populate_List_Box()
            Me.SetDesktopLocation(0, 0)
            Me.txt_add_table_nr.Visible = False
            Me.txt_add_table_description.Visible = False
            Me.Label5.Visible = False
            Me.Label6.Visible = False
            add_in_progress = False
            copy_in_progress = False
            rename_in_progress = False
            ' Selecting the first entry only when the list is non-empty avoids an out-of-range
            ' selection on an empty index.
            If Me.ListBox1.Items.Count > 0 Then
                Me.ListBox1.SetSelected(0, True)
            End If
        Catch ex As Exception
            MsgBox("Form1_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The index file holds a lock field, a table count and a 417-byte block, followed by records
    ''' each made of a per-record lock, a three-character table number and 416 bytes of line data.
    ''' </summary>
    Public Sub Load_Table()
        Dim nr As Integer, idx As Integer = 1

        Try
            ' A missing index file is created with a free lock, zero tables and a zero-filled
            ' 417-byte block, so the read below always finds a header.
            If System.IO.File.Exists(univers_index_pathfile) = True Then
            Else
                FileOpen(1, univers_index_pathfile, OpenMode.Binary)
                univers_index_index_lock = 0
                FilePut(1, univers_index_index_lock)
                univers_index_max_tables = 0
                FilePut(1, univers_index_max_tables)
                univers_index_first_buffer = StrDup(417, Chr(0))
                FilePut(1, univers_index_first_buffer, , False)
                FileClose(1)
            End If

            FileOpen(1, univers_index_pathfile, OpenMode.Binary)
            FileGet(1, univers_index_index_lock)

            ' Lock protocol: when the field is free this station writes its lsn, closes, reopens
            ' and reads the field again; a different value means another station wrote in between,
            ' so this one backs off without touching the file.
            If univers_index_index_lock = 0 Then
                ' The read above advanced past the lock field, so the position is returned to byte
                ' 1 to overwrite it in place.
                Seek(1, 1)
                univers_index_index_lock = lsn
                FilePut(1, univers_index_index_lock)
                FileClose(1)

                ' Reopening starts again at byte 1, and on success the handle stays open so the
                ' following reads continue straight after the lock field.
                FileOpen(1, univers_index_pathfile, OpenMode.Binary)
                FileGet(1, univers_index_index_lock)

                If univers_index_index_lock = lsn Then
                Else
                    FileClose(1)
                    MsgBox("Cant lock Static Index file.  In use by " & univers_index_index_lock & _
                        ".  Cannot proceed.", MsgBoxStyle.Critical, "File in use")
                    univers_index_in_use_flag = True
                    Exit Sub
                End If
            Else
                FileClose(1)
                MsgBox("Static Index File in use by station nr " & univers_index_index_lock & _
                    ".  Cannot proceed until user has closed file.", MsgBoxStyle.Critical, "File in use")
                univers_index_in_use_flag = True
                Exit Sub
            End If

            FileGet(1, univers_index_max_tables)
            univers_index_first_buffer = Space(417)
            FileGet(1, univers_index_first_buffer, , False)

            univers_index_line(0) = Space(420)
            ' Reads at most univers_index_max_tables records, stopping early at end of file; idx
            ' starts at 1 so a count of 0 reads nothing.
            While Not (EOF(1) Or idx > univers_index_max_tables)
                FileGet(1, univers_index_lock)
                univers_index_nr = Space(3)
                FileGet(1, univers_index_nr, , False)
                ' The three-character number is converted to an index, so "012" stores its data in
                ' univers_index_line(12); a repeated number overwrites the earlier line, and a
                ' non-numeric value throws into the Catch below.
                ul = univers_index_nr
                bypass_buffer = Space(416)
                FileGet(1, bypass_buffer, , False)
                univers_index_line(ul) = bypass_buffer
                idx = idx + 1
            End While

            FileClose(1)

            If data_path.EndsWith("\") Then
                nc_pathfile = data_path & nc_file_id
            Else
                nc_pathfile = data_path & "\" & nc_file_id
            End If
            If IO.File.Exists(nc_pathfile) Then
            Else
                MsgBox("NC file " & Chr(13) & """" & nc_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            ' After a 48-byte header, each of the nine card entries spans 16 bytes: 9 skipped, a
            ' one-byte factor limit, 2 skipped and a 4-character card name, stored at indices 0 to
            ' 8.
            FileOpen(1, nc_pathfile, OpenMode.Binary)
            bypass_buffer = Space(48)
            FileGet(1, bypass_buffer, , False)
            nr = 0
            Do
                bypass_buffer = Space(9)
                FileGet(1, bypass_buffer, , False)
                FileGet(1, nc_max_card_factors(nr))
                bypass_buffer = Space(2)
                FileGet(1, bypass_buffer, , False)
                nc_card_name(nr) = Space(4)
                FileGet(1, nc_card_name(nr), , False)
                nr = nr + 1
            Loop Until nr >= 9

            FileClose(1)

            ' Each reader checks its own files, so all three run even if an earlier one cleared
            ' data_path; Form1_Load sees the cleared value afterward.
            Process_Factor_Names()
            Process_Factor_Formats()
            Process_Level_Names()

        Catch ex As Exception
            MsgBox("Load_Table rtn failed: " & ex.ToString)
            ' Clearing data_path makes Form1_Load release this station's lock; file 1 may still be
            ' open at this point.
            Me.data_path = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes file number 1 and clears the index lock if it is held by this station.
    ''' </summary>
    Private Sub Release_Index_Lock()
        ' Closing first covers the case where an exception left file 1 open before the lock is
        ' read again.
        FileClose(1)
        FileOpen(1, univers_index_pathfile, OpenMode.Binary)
        FileGet(1, univers_index_index_lock)
        If univers_index_index_lock = lsn Then
            Seek(1, 1)
            univers_index_index_lock = 0
            FilePut(1, univers_index_index_lock)
        End If
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Reads a pointer file of two-byte record numbers after a 128-byte header; each nonzero
    ''' pointer selects a 33-byte record in the second file whose fields fill the nf arrays for that
    ''' slot.
    ''' </summary>
    Public Sub Process_Factor_Names()
        Try
            na_file_id = rtn.m020ndx1 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                na_pathfile = data_path & na_file_id
            Else
                na_pathfile = data_path & "\" & na_file_id
            End If
            If IO.File.Exists(na_pathfile) Then
            Else
                MsgBox("Na file " & Chr(13) & """" & na_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            ' Unlike the other files, this name has no version or user suffix, so every version
            ' and user pair opens the same file.
            nf_file_id = "u020nf70.usr"
            If data_path.EndsWith("\") Then
                nf_pathfile = data_path & nf_file_id
            Else
                nf_pathfile = data_path & "\" & nf_file_id
            End If
            If IO.File.Exists(nf_pathfile) Then
            Else
                MsgBox("NF file " & Chr(13) & """" & nf_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, na_pathfile, OpenMode.Binary)
            FileOpen(2, nf_pathfile, OpenMode.Binary)

            Dim cnt3 As Integer, cnt4 As Integer
            Dim bypass_buffer As String
            bypass_buffer = Space(128)
            FileGet(1, bypass_buffer, , False)
            cnt3 = 0
            cnt4 = 0

            Dim seek_posn As Short
            While Not EOF(1)
                FileGet(1, seek_posn)
                If seek_posn = 0 Then
                Else
                    bypass_buffer = Space(2)
                    ' In binary mode the position argument is a byte offset, so pointer 5 reads
                    ' from byte (5 - 1) * 33 + 1 = 133; the record is 2 skipped, type, size, two
                    ' Shorts, two Bytes, 3 skipped and a 20-character name, 33 bytes in all.
                    FileGet(2, bypass_buffer, (seek_posn - 1) * 33 + 1, False)
                    FileGet(2, nf_type(cnt4, cnt3))
                    FileGet(2, nf_size(cnt4, cnt3))
                    FileGet(2, nf_pos(cnt4, cnt3))
                    FileGet(2, nf_level_seg(cnt4, cnt3))
                    FileGet(2, nf_cat_levels(cnt4, cnt3))
                    FileGet(2, nf_format(cnt4, cnt3))
                    bypass_buffer = Space(3)
                    FileGet(2, bypass_buffer, , False)
                    bypass_buffer = Space(20)
                    FileGet(2, bypass_buffer, , False)
                    nf_name(cnt4, cnt3) = StrConv(rtn.WipeOut(bypass_buffer), VbStrConv.ProperCase)
                End If
                ' The pointer's position decides the slot: the 300th pointer (index 299) lands in
                ' block 1, slot 43; a zero pointer still uses up a slot, leaving it unchanged, and
                ' more than 2304 pointers run past the arrays and raise an exception that the
                ' Catch reports.
                cnt3 = cnt3 + 1
                If cnt3 = 256 Then
                    cnt3 = 0
                    cnt4 = cnt4 + 1
                End If

            End While
            FileClose(1)
            FileClose(2)

        Catch ex As Exception
            MsgBox("error in Process_Factor_Names rtn " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each segment's range comes from consecutive Shorts in the level file, so one segment's end
    ''' pointer is the next one's start; levels from start up to end minus one are read from 14-byte
    ''' records of a Short value and a 12-character name.
    ''' </summary>
    Public Sub Process_Level_Names()
        Try
            Dim start_posn As Short, last_posn As Short
            Dim cntr As Integer, cnt4 As Integer
            Dim bypass_buffer As String
            nl_file_id = rtn.m020dat1 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nl_pathfile = data_path & nl_file_id
            Else
                nl_pathfile = data_path & "\" & nl_file_id
            End If
            If IO.File.Exists(nl_pathfile) Then
            Else
                MsgBox("NL file " & Chr(13) & """" & nl_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            nv_file_id = rtn.m020dat2 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nv_pathfile = data_path & nv_file_id
            Else
                nv_pathfile = data_path & "\" & nv_file_id
            End If
            If IO.File.Exists(nv_pathfile) Then
            Else
                MsgBox("NV file " & Chr(13) & """" & nv_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, nl_pathfile, OpenMode.Binary)  ' Level name file
            FileOpen(2, nv_pathfile, OpenMode.Binary)  ' Factor value/name file

            cntr = 0
            Do
                cnt4 = 0
                Do
                    ' Clearing first keeps values from an earlier load out of segments or levels
                    ' this load does not reach; Nothing gives 0 for the Short values.
                    nl_name(cntr, cnt4) = Nothing
                    nl_value(cntr, cnt4) = Nothing
                    cnt4 = cnt4 + 1
                Loop Until cnt4 > 98
                cntr = cntr + 1
            Loop Until cntr > 98

            cnt4 = 0
            cntr = 0
            While Not EOF(1)
                ' Segment 0 reads its start at byte 3 and its end at byte 5, segment 1 its start
                ' at byte 5, and so on.
                Seek(1, ((cntr + 1) * 2) + 1)
                FileGet(1, start_posn)
                FileGet(1, last_posn)
                While start_posn <> last_posn
                    If EOF(2) = True Then
                        Exit While
                    End If
                    If start_posn = 0 Then
                    Else
                        ' Record 10 starts at byte (10 - 1) * 14 + 1 = 127.
                        Seek(2, ((start_posn - 1) * 14) + 1)
                        FileGet(2, nl_value(cntr, cnt4))
                        bypass_buffer = Space(12)
                        FileGet(2, bypass_buffer, , False)
                        nl_name(cntr, cnt4) = rtn.WipeOut(bypass_buffer)
                    End If
                    cnt4 = cnt4 + 1
                    If cnt4 > 98 Then
                        MsgBox("can only load 99 level names per segment(" & cntr + 1 & ")")
                        ' Moving to the end record makes the sentinel check below read the record
                        ' at the segment's end pointer.
                        Seek(2, ((last_posn - 1) * 14) + 1)
                        Exit While
                    End If
                    start_posn = start_posn + 1
                End While
                bypass_buffer = Space(14)
                ' After each segment the next 14-byte record is read; a name field of "Undefined"
                ' padded to 12 characters ends the whole load, otherwise the next segment starts
                ' at level 0.
                FileGet(2, bypass_buffer, , False)

                If Mid(bypass_buffer, 3, 12) = "Undefined   " Then
                    Exit While
                Else
                    cnt4 = 0
                    cntr = cntr + 1
                    If cntr > 98 Then
                        MsgBox("can only load 99 segments")
                        Exit While
                    End If
                End If

            End While
            FileClose(1)
            FileClose(2)

        Catch ex As Exception
            MsgBox("error in Process_Level_Names rtn " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' After a two-byte count and 30 skipped bytes, each 32-byte record fills one format entry, so
    ''' record k starts at byte 33 + (k - 1) * 32; a count above 255 runs past nr_format and the
    ''' Catch reports it.
    ''' </summary>
    Public Sub Process_Factor_Formats()
        Try
            Dim cnt1 As Short, cnt2 As Integer
            Dim bypass_buffer As String
            nr_file_id = rtn.m020tbl3 + rtn.z_ver + rtn.z_user
            If data_path.EndsWith("\") Then
                nr_pathfile = data_path & nr_file_id
            Else
                nr_pathfile = data_path & "\" & nr_file_id
            End If
            If IO.File.Exists(nr_pathfile) Then
            Else
                MsgBox("Nr file " & Chr(13) & """" & nr_pathfile & _
                    """" & Chr(13) & " doesnt exist.  ABORTING")
                Me.data_path = Nothing
                Exit Sub
            End If

            FileOpen(1, nr_pathfile, OpenMode.Binary)
            FileGet(1, cnt1)
            bypass_buffer = Space(30)
            FileGet(1, bypass_buffer, , False)
            cnt2 = 1
            While (cnt2 <= cnt1 And Not EOF(1))
                bypass_buffer = Space(32)
                FileGet(1, bypass_buffer, , False)
                bypass_buffer = rtn.WipeOut(bypass_buffer)
                nr_format(cnt2) = bypass_buffer
                cnt2 = cnt2 + 1
            End While
            FileClose(1)
        Catch ex As Exception
            MsgBox("error in Process_Factor_Formats rtn " & ex.ToString)
        End Try
    End Sub

End Class
