Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports btrnet

Public Class Routines
    Public Structure Univers_String
        Public univers_string_buffer As String
    End Structure
    ''' <summary>
    ''' Base names of data, index and work files. Several are completed where they are used by
    ''' appending z_ver and z_user; with the defaults below, sysparfile becomes "U011NS70.USR" under
    ''' z_data_path.
    ''' </summary>
    Public sketchoutfile As String = "sktchout"
    Public sysparfile As String = "U011NS"
    Public secparfile As String = "U015NS"
    Public fatal_error_file As String = "FATAL.ERR"
    Public dos_ver_file As String = "U925NREV.DAT"
    Public win_ver_file As String = "VERSINFO.TXT"
    Public db_check_file As String = "DBCHECK.TXT"
    Public m020tbl1 As String = "U020NC"
    Public m020ndx1 As String = "U020NA"
    Public m020ndx2 As String = "U020NF"
    Public m020dat1 As String = "U020NL"
    Public m020tbl2 As String = "U020NO"
    Public m020tbl3 As String = "U020NR"
    Public m020dat2 As String = "U020NV"
    Public m040dat As String = "U040NDAT"
    Public m095ndx As String = "U095NX"
    Public m111dat As String = "U111N"
    Public m111ndx As String = "U111NX"
    Public m121dat As String = "U121N"
    Public m121ndx As String = "U121NX"
    Public m133dat As String = "U133N"
    Public m133ndx As String = "U133NX"
    Public m241dat As String = "U241N"
    Public m241ndx As String = "U241NX"
    Public m155dat As String = "U155N"
    Public m155ndx As String = "U155NX"
    Public m139dat As String = "U139N"
    Public m139ndx As String = "U139NX"
    Public m202dat As String = "U202N"
    Public m202ndx As String = "U202NX"
    Public m203dat As String = "U203N"
    Public m203ndx As String = "U203NX"
    Public m401ndx As String = "U401NX"
    Public m471dat As String = "U471N"
    Public m471tot As String = "U471T"
    Public m471ndx As String = "U471NX"
    Public m471tbl3 As String = "UV472TMP"
    Public m471tbl4 As String = "UV472BRK"
    Public m471dat1 As String = "U471SLSR"
    Public m811dat As String = "U811N"
    Public m811ndx As String = "U811NX"
    Public m812dat As String = "U812N"
    Public m812ndx As String = "U812NX"
    Public unvlock As String = "UNVLOCK"
    Public univers_ini As String = "UNIVERS.INI"
    Public system_ini As String = "SYSTEM.INI"
    Public uvb_parm As String = "UVB_PARM"

    Public temp_sales_ratio_data As String = "UVBD471"
    Public temp_sales_ratio_line As String = "UVBL471"
    Public temp_value_table_data As String = "UVBD202"
    Public temp_export_data As String = "UVBD812"
    Public temp_file_050 As String = "UVBT050"
    Public temp_file_095 As String = "UVBT095"
    Public temp_file_111 As String = "UVBT111"
    Public temp_file_121 As String = "UVBT121"
    Public temp_file_133 As String = "UVBT133"
    Public temp_file_241 As String = "UVBT241"
    Public temp_file_139 As String = "UVBT139"
    Public temp_file_401 As String = "UVBT401"
    Public temp_file_rtn As String = "UVBTrtn"
    Public temp_print_file As String = "UVBP"
    Public uvguilnk As String = "UVGUILNK"
    Public addition_file As String = "ADDITION.DAT"
    Public end_copyright_year As String = "2006"
    ''' <summary>
    ''' Set by Determine_Security: security_is_on from its agreement check, and user_dept and
    ''' user_rw from the two bytes of this user's slot in the system parameter file.
    ''' </summary>
    Public security_is_on As Boolean, user_dept, user_rw As Byte
    ''' <summary>
    ''' sys_par_100 is declared 0 to 100 by 0 to 4, but Determine_Security fills rows 1 to 100 and
    ''' columns 1 to 4 from the first 400 bytes of the system parameter file in row order, so file
    ''' byte n lands at row (n - 1) \ 4 + 1, column (n - 1) Mod 4 + 1. z_cbf_param holds the eight
    ''' lines of the common block file; z_1 and z_ver are taken from its first and third lines, and
    ''' z_rpt_version is replaced by the VERSION value from Get_uvguilnk.
    ''' </summary>
    Public sys_par_100(100, 4) As Byte, z_cbf_param(7) As String, z_1 As Integer, z_ver As String = "70", z_user_name As String, z_rpt_version As String = "7.50C"
    ''' <summary>
    ''' z_lsn holds the CLT value as text; it names the common block file and picks the user's slot
    ''' in the system parameter file, and Determine_Security and the table routines convert it with
    ''' CDbl or CInt, so it must be numeric there. z_user starts as ".USR" and is replaced by the
    ''' USER_EXT value.
    ''' </summary>
    Public z_user As String = ".USR", z_exe_path, z_data_path, z_start_in_path, z_lsn, z_security As String
    Public munis_upd_exe As String = "MUNISUPD.EXE"
    Public universp_exe As String = "UniversP.EXE"
    Public exe_format As String = "UVxxxN75.EXE"
    Public selfil_runtime_exe As String = "050"
    Public selfil_online_exe As String = "095"
    Public quick_data_online_exe As String = "111"
    Public quick_print_online_exe As String = "121"
    Public report_generator_online_exe As String = "133"
    Public report_generator_runtime_exe As String = "134"
    Public comparable_sales_online_exe As String = "241"
    Public comparable_sales_runtime_exe As String = "242"
    Public two_factor_comparison_online_exe As String = "139"
    Public value_procedure_runtime_exe As String = "200"
    Public value_procedure_online_exe As String = "201"
    Public cross_tabs_online_exe As String = "401"
    Public sales_ratio_online_exe As String = "471"
    Public sales_ratio_runtime_exe As String = "472"
    Public export_data_exe As String = "812"
    ''' <summary>
    ''' Filled from Get_Calling_Program just before an error message, so the message can name the
    ''' program found on the call stack.
    ''' </summary>
    Private calling_prog As String
    ''' <summary>
    ''' One engine object serves all table routines; its Path is set to the data folder right before
    ''' Start, and its PB lookup is indexed by table name when a call is issued.
    ''' </summary>
    Private Gl_DB As New btrnet.Acc
    ''' <summary>
    ''' Record buffers indexed by table number 1 to 9, the same numbers stored in card_type. DBuf(1)
    ''' holds the base record, whose first three characters also go into the key of its series
    ''' cards. A slot left as Nothing means no record was read for that table, because Btrieve_Call
    ''' writes a slot only when the status is 0.
    ''' </summary>
    Public DBuf(9) As String
    ''' <summary>
    ''' Unmanaged record buffers, one per table number, allocated with that table's BLen bytes on
    ''' the first Btrieve_Call for the slot and released and reset to 0 by Btrieve_Close
    ''' (Btrieve_DG_Direct_Read frees a single one).
    ''' </summary>
    Public BFCB(9) As IntPtr
    'Btrieve Module variables
    Public BStat As Short
    ''' <summary>
    ''' Set once the card file has been read and the engine started; no routine in this class sets
    ''' it back to False, so later calls skip the start-up step.
    ''' </summary>
    Dim b_initialized As Boolean = False
    ''' <summary>
    ''' True while the tables of a scan or read are open; the reading routines reopen the tables and
    ''' take a fresh record count when it is False.
    ''' </summary>
    Dim b_opened As Boolean = False
    ''' <summary>
    ''' Counts the record sets SelFil has returned since the tables were opened; the scan ends once
    ''' it reaches u011_find_nr.
    ''' </summary>
    Dim b_found_count As Integer
    ''' <summary>
    ''' Four-character table names and record lengths, both indexed 1 to 9 and loaded by
    ''' Process_NC_Data.
    ''' </summary>
    Public b_univers_table(9) As String
    Public b_univers_table_len(9) As Short
    ''' <summary>
    ''' Key length and key item per key number 1 to 8, from the card file. A caller's key number n
    ''' selects length b_univers_base_keylen(n) and is passed to the engine as key number n - 1.
    ''' </summary>
    Public b_univers_base_keylen(8), b_univers_base_keyitem(8) As Byte
    Dim b_univers_base_keyattr(8) As Byte
    Dim b_univers_tot_typ As Byte
    ''' <summary>
    ''' b_which_table is not a parameter of Btrieve_Call but chooses which DBuf and BFCB slot that
    ''' call uses, so it must be set to the table being accessed before each call.
    ''' </summary>
    Dim b_which_key, b_which_table As Integer
    ''' <summary>
    ''' Operation, table, lengths and key of the next engine call. They are shared fields so SelFil
    ''' can prepare an operation in one branch and issue it later in the same call.
    ''' </summary>
    Dim BTable, BKey As String
    Dim BKeyLen, BKeyNum, BLen, BOper As Short
    'end of Btrieve Module variables

    'Selfil Module variables
    Private selfil_in_use_flag As Boolean
    Dim MyPath, selfil_file_id, data_path, selfil_pathfile As String
    Private lsn As Integer
    ''' <summary>
    ''' Table numbers of the cards in use. SelFil fills entries 0 to 4 from characters 105 to 109 of
    ''' the selfil line; the other reading routines use entries 0 to 8 as they were left there or
    ''' set by the caller. A zero entry means no table.
    ''' </summary>
    Public card_type(8) As Byte
    ''' <summary>
    ''' Outcome of the criteria test for the current record set, written by Selfil_Criteria_Check
    ''' and cleared by Selfil_Criteria_Compare_Results.
    ''' </summary>
    Dim passes_selfil_criteria As Boolean
    ''' <summary>
    ''' sample_count counts down to the next sampled set; process_series_card tells SelFil that the
    ''' series cards of the current base record have not all been returned yet.
    ''' </summary>
    Dim sample_count As Integer, process_series_card As Boolean
    ''' <summary>
    ''' Series number to look for on the next SelFil call; series 1 is read together with its base
    ''' record, so the search goes on from 2. series_card_hit_count counts the cards found for that
    ''' series.
    ''' </summary>
    Dim next_series_card As Byte, series_card_hit_count As Integer

    ''' <summary>
    ''' Decides whether security applies by checking that two indicators agree: the existence of the
    ''' security parameter file, and both sys_par_100(14, 1) and (14, 2), file bytes 53 and 54,
    ''' being nonzero. ndx starts at -1 when the file exists and 0 when it does not, and drops by
    ''' one when the bytes are set, so it ends at 0 (neither: security off, returns Nothing), -2
    ''' (both: security on, returns Nothing) or -1 (just one: corruption message, returns "Error as
    ''' Corruption"). In that -1 case security_is_on is still set to True.
    ''' </summary>
    Public Function Determine_Security()
        Const Rtn_Name As String = "Determine_Security rtn "
        Dim i, j, ndx As Integer
        Try
            security_is_on = False
            ' Dir returns an empty string when nothing matches, so a nonzero length means the
            ' security parameter file exists.
            If Len(Dir(z_data_path & secparfile & z_ver & z_user, vbNormal)) Then
                ndx = -1
            Else
                ndx = 0
            End If

            ' File number 9 is also used by Process_NC_Data and the PPN routines; each opens and
            ' closes it within one call, so none of them may run while another has it open.
            FileOpen(9, z_data_path & sysparfile & z_ver & z_user, OpenMode.Binary)
            For i = 1 To 100
                For j = 1 To 4
                    ' Row order: for each i the four bytes j = 1 to 4 are read in turn, which
                    ' takes the first 400 bytes of the file.
                    FileGet(9, sys_par_100(i, j))
                Next
            Next

            ' User slots are 200 bytes apart and the two user bytes sit 9 bytes in; for z_lsn "2",
            ' j = ((2 * 50 + 50) * 4) + 9 = 609, so user_dept is file byte 609 and user_rw byte
            ' 610, as Seek counts from 1.
            j = ((CDbl(z_lsn) * 50 + 50) * 4) + 9
            Seek(9, j)
            FileGet(9, user_dept)
            FileGet(9, user_rw)

            FileClose(9)

            If sys_par_100(14, 1) > 0 And sys_par_100(14, 2) > 0 Then
                ndx -= 1
            End If
            If ndx = 0 Then
                Exit Function
            ElseIf ndx = -1 Then
                calling_prog = Get_Calling_Program()
                MsgBox("Security is Corrupt." & Chr(13) & _
                "Aborting." & Chr(13) & _
                "Calling Program=" & calling_prog, MsgBoxStyle.Critical, "Security Rtn")
                Determine_Security = "Error as Corruption"
            End If
            security_is_on = True
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
            "Calling Program=" & calling_prog, MsgBoxStyle.Critical, "Security Rtn")
            Determine_Security = "Error as Exception"
        End Try
    End Function

    ''' <summary>
    ''' Loads eight settings from the UVGUILNK file in start_in_path into the z_ fields, in the
    ''' order VERSION, USER_NAME, USER_EXT, EXE_PATH, DATA_PATH, SECURITY, CLT, UVLINKDIR. It stops
    ''' at the first missing one, so fields read before it keep their new values and later ones keep
    ''' their old ones. Returns Nothing when all are found, "Error in Parameters" after a
    ''' missing-setting message, and "Error as Exception" after an exception.
    ''' </summary>
    Public Function Get_uvguilnk(start_in_path)

        Const Rtn_Name As String = "Get_UVGUILNK rtn "
        Const param_file_name As String = "UVGUILNK"
        Dim temp, error_msg As String

        Try
            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "VERSION")
            ' Comparing a String with Nothing by = treats Nothing as an empty string, so an empty
            ' value is reported as a missing line. When the file itself is absent,
            ' Get_Univers_Parameter_File has already shown its own message and returned Nothing,
            ' so the user sees that message and then this one.
            If temp = Nothing Then
                error_msg = "No VERSION line in UVGUILNK"
                GoTo error_message_area
            End If
            z_rpt_version = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "USER_NAME")
            If temp = Nothing Then
                error_msg = "No USER_NAME line in UVGUILNK"
                GoTo error_message_area
            End If
            z_user_name = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "USER_EXT")
            If temp = Nothing Then
                error_msg = "No USER_EXT line in UVGUILNK"
                GoTo error_message_area
            End If
            z_user = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "EXE_PATH")
            If temp = Nothing Then
                error_msg = "No EXE_PATH line in UVGUILNK"
                GoTo error_message_area
            End If
            z_exe_path = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "DATA_PATH")
            If temp = Nothing Then
                error_msg = "No DATA_PATH line in UVGUILNK"
                GoTo error_message_area
            End If
            z_data_path = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "SECURITY")
            If temp = Nothing Then
                error_msg = "No SECURITY line in UVGUILNK"
                GoTo error_message_area
            End If
            z_security = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "CLT")
            If temp = Nothing Then
                error_msg = "No CLT line in UVGUILNK"
                GoTo error_message_area
            End If
            ' CLT becomes z_lsn, which names the common block file and selects the user's slot in
            ' Determine_Security.
            z_lsn = temp

            temp = Get_Univers_Parameter_File(start_in_path, param_file_name, "UVLINKDIR")
            If temp = Nothing Then
                error_msg = "No UVLINKDIR line in UVGUILNK"
                GoTo error_message_area
            End If
            ' UVLINKDIR becomes z_start_in_path, the folder where Get_Common_Block_File and
            ' Put_Common_Block_File find the common block file.
            z_start_in_path = temp

            Exit Function

error_message_area:
            calling_prog = Get_Calling_Program()
            MsgBox("Error In " & param_file_name & " file:" & Chr(13) & _
                             start_in_path & param_file_name & Chr(13) & _
                             error_msg & Chr(13) & _
                             "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Get_uvguilnk = "Error in Parameters"
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
            "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Get_uvguilnk = "Error as Exception"
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Reads up to eight lines of the common block file, U000N followed by z_lsn in
    ''' z_start_in_path, into z_cbf_param, then sets z_1 from the first line and z_ver from the
    ''' third. For z_lsn "2" the file is z_start_in_path &amp; "\U000N2". Returns Nothing on
    ''' success, "Error" when the file is missing and "Error as Exception" after an exception.
    ''' </summary>
    Public Function Get_Common_Block_File()
        Const Rtn_Name As String = "Get_Common_Block_File rtn "
        Dim param_file_name As String
        Dim strmparm As StreamReader
        Dim i As Integer
        Get_Common_Block_File = Nothing

        param_file_name = z_start_in_path & "\" & "U000N" & z_lsn

        Try
            If File.Exists(param_file_name) = True Then
            Else
                calling_prog = Get_Calling_Program()
                MsgBox("Univers Common Block File " & Chr(13) & _
                Chr(34) & param_file_name & Chr(34) & Chr(13) & _
                " doesnt exist.  ABORTING" & Chr(13) & _
                "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
                Get_Common_Block_File = "Error"
                Exit Function
            End If

            strmparm = New StreamReader(param_file_name)

            For i = 0 To 7
                ' ReadLine returns Nothing past the end of the file, so a file shorter than eight
                ' lines leaves the remaining entries as Nothing instead of failing.
                z_cbf_param(i) = strmparm.ReadLine()
            Next
            strmparm.Close()

            If File.Exists(param_file_name) = True Then
            End If
            ' The implicit conversion of the first line to Integer throws when it is not numeric;
            ' the handler below catches it, and z_ver then keeps its old value because it is
            ' assigned after z_1.
            z_1 = z_cbf_param(0)
            z_ver = z_cbf_param(2)
            Get_Common_Block_File = Nothing
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Get_Common_Block_File = "Error as Exception"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Finds the first stack frame whose text starts with "   at UV" in the call stack captured by
    ''' TraceEventCache and returns the nine characters from "UV" on, plus the following text up to
    ''' and including a dot if one occurs in the next 12 characters. For a frame "   at
    ''' UVXYZ12345.Form1.Go" it takes "UVXYZ1234", then finds the dot at position 2 of
    ''' "5.Form1.Go..." and returns "UVXYZ12345."; with no such frame it returns "Unknown".
    ''' </summary>
    Public Function Get_Calling_Program()
        Dim MyStackTrace As New System.Diagnostics.TraceEventCache()
        Dim callstack As String
        Dim name As String
        name = Nothing
        Try
            callstack = MyStackTrace.Callstack
            Dim length As Integer = callstack.Length
            Dim n As Integer

            n = 1
            name = "Unknown"
            While n <= length - 9
                If Mid(callstack, n, 8) = "   at UV" Then
                    n += 6
                    name = Mid(callstack, n, 9)
                    n += 9
                    Dim rtn_name As String = Mid(callstack, n, 12)
                    Dim i As Integer = InStr(rtn_name, ".")
                    If i > 0 Then
                        name = name & Mid(rtn_name, 1, i)
                    End If
                    Exit While
                Else
                    n += 1
                End If
            End While
            Get_Calling_Program = name
        Catch ex As System.Exception
            MsgBox("Get_Calling_Program rtn failed: " & ex.ToString, MsgBoxStyle.Critical, Nothing)
            Get_Calling_Program = "Unknown"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Writes the eight z_cbf_param entries back, one per line, to the same common block file that
    ''' Get_Common_Block_File reads, replacing any existing file. Entries that are Nothing become
    ''' empty lines, so a read followed by a write keeps the file at eight lines. z_1 and z_ver are
    ''' not written themselves; changes must go into z_cbf_param. Returns Nothing on success and
    ''' "Error as Exception" otherwise.
    ''' </summary>
    Public Function Put_Common_Block_File()
        Const Rtn_Name As String = "Put_Common_Block_File rtn "
        Dim param_file_name As String

        Dim strmparm As StreamWriter
        Dim i As Integer
        Put_Common_Block_File = Nothing

        param_file_name = z_start_in_path & "\" & "U000N" & z_lsn

        Try
            If File.Exists(param_file_name) = True Then
                File.Delete(param_file_name)
            End If

            strmparm = New StreamWriter(param_file_name)

            For i = 0 To 7
                strmparm.WriteLine(z_cbf_param(i))
            Next
            strmparm.Close()

            Put_Common_Block_File = Nothing
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Put_Common_Block_File = "Error as Exception"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Splits a value from 0 to 65535 into two characters, low byte first. remaind is the low byte,
    ''' and lowbin - highbin equals (value - remaind) / 256, the high byte: for 1000, remaind = 232,
    ''' lowbin = 3.90625 and highbin = 0.90625, giving Chr(232) &amp; Chr(3). A negative value or
    ''' one above 65535 overflows CByte, and the function shows a message and returns "Error as
    ''' Exception".
    ''' </summary>
    Public Function Convert_Short_To_2Bytes(short_value)
        Const Rtn_Name As String = "Convert_Short_To_2Bytes rtn "
        Try

            Dim a As Byte
            Dim b As Byte
            Dim lowbin As Single
            Dim highbin As Single
            Dim remaind As Byte
            Dim temp_string As String

            remaind = CByte(CDec(short_value) Mod 256)
            lowbin = CSng(CDec(short_value) / 256)
            highbin = CSng(CDec(remaind) / 256)
            b = CByte(lowbin - highbin)
            a = remaind
            temp_string = Chr(a) & Chr(b)
            Convert_Short_To_2Bytes = temp_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Convert_Short_To_2Bytes = "Error as Exception"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Returns the text with each Chr(0) turned into a space, keeping its length, so a null-padded
    ''' field "AB" &amp; Chr(0) &amp; Chr(0) becomes "AB  ". A DBNull value, an empty string or an
    ''' exception gives a single space instead of an empty result.
    ''' </summary>
    Public Function WipeOut(ByVal TextFields) As String
        Const Rtn_Name As String = "WipeOut rtn "
        Dim L, Count, Blank As Object
        Dim WipeOutStub As String

        Try
            WipeOutStub = Nothing
            Count = Len(TextFields)
            Blank = Chr(0)
            If IsDBNull(TextFields) = True Then
                WipeOutStub = " "
            Else
                For L = 1 To Count
                    If Mid(TextFields, L, 1) = Blank Then
                        WipeOutStub = WipeOutStub & " "
                    Else
                        WipeOutStub = WipeOutStub & Mid(TextFields, L, 1)
                    End If
                Next
            End If
            If Len(WipeOutStub) = 0 Then
                WipeOutStub = " "
            End If
            WipeOut = WipeOutStub
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            WipeOut = " "
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Removes trailing spaces and then appends Chr(0) until the text is lgth characters long: "AB
    ''' " with lgth 5 becomes "AB" and three Chr(0). Text already longer than lgth comes back
    ''' trimmed but not cut. An exception gives " ".
    ''' </summary>
    Public Function Pad_With_Nulls(ByVal txt, ByVal lgth)
        Const Rtn_Name As String = "Pad_With_Nulls rtn "
        Dim i As Integer, out As String
        Try
            out = RTrim(txt)
            i = out.Length
            While i < lgth
                out = out & Chr(0)
                i += 1
            End While
            Pad_With_Nulls = out
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Pad_With_Nulls = " "
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' True when every character is a digit 0 to 9, so a sign, decimal point or space gives False.
    ''' An empty string gives True because the loop does not run; a Nothing argument throws on
    ''' .length, which the handler turns into a message and False.
    ''' </summary>
    Public Function Check_Numeric(ByVal txt)
        Const Rtn_Name As String = "Check_Numeric rtn "
        Dim i As Integer
        Dim boolFlag As Boolean
        Try
            boolFlag = True
            For i = 1 To txt.length
                If Asc(Mid(txt, i, 1)) >= 48 And Asc(Mid(txt, i, 1)) <= 57 Then
                Else
                    boolFlag = False
                    Exit For
                End If
            Next
            Check_Numeric = boolFlag
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Check_Numeric = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Copies each argument, upper-cased, into cmd_line from index 0 on. The array is passed by
    ''' value, but an array is a reference, so the caller sees the entries. If cmd_line is too
    ''' short, the index error is caught and the entries already copied remain.
    ''' </summary>
    Private Sub Parse_Command_Line_Args(ByVal cmd_line, ByVal line_args)
        Const Rtn_Name As String = "ParseCommandLineArgs rtn "
        Dim parm As Object = 0
        Dim s As String
        Try
            For Each s In line_args
                cmd_line(parm) = s.ToUpper
                parm = parm + 1
            Next
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns the value of param_id from a text file in start_in_path, adding a backslash between
    ''' them when the path lacks one. Two line forms are read: fixed columns, where the first 10
    ''' characters upper-cased equal param_id and the value starts at column 11, and ID=value. A
    ''' fixed-column match is kept but the scan goes on, so a later match replaces it; an ID=value
    ''' match ends the scan. A missing file or ID gives Nothing.
    ''' </summary>
    Public Function Get_Univers_Parameter_File(ByVal start_in_path, ByVal param_file_name, ByVal param_id)
        Const Rtn_Name As String = "Get_Univers_Parameter_File rtn "
        Dim reader As StreamReader
        Dim response As String = Nothing
        Dim j As Integer
        Dim temp_param_file_name As String
        j = Len(start_in_path)
        If Mid(start_in_path, j, 1) = "\" Then
            temp_param_file_name = start_in_path & param_file_name
        Else
            temp_param_file_name = start_in_path & "\" & param_file_name
        End If
        Try
            If File.Exists(temp_param_file_name) = True Then
            Else
                calling_prog = Get_Calling_Program()
                MsgBox("Univers Parameter File " & Chr(13) & _
                Chr(34) & temp_param_file_name & Chr(34) & Chr(13) & _
                " doesnt exist.  ABORTING" & Chr(13) & _
        "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
                Exit Function
            End If

            reader = New StreamReader(temp_param_file_name)
            Dim line As String = Nothing

            Do While reader.Peek() >= 0
                line = reader.ReadLine
                ' param_id is compared as given, not upper-cased, so callers pass it in capitals;
                ' as 10 characters are compared, a shorter ID matches in this form only when
                ' padded to 10 characters or when the line is no longer than the ID.
                If Mid(line, 1, 10).ToUpper = param_id Then
                    response = Mid(line, 11)
                End If
                j = InStr(line, "=")
                If j > 0 Then
                    ' The name before = is not trimmed, so "VERSION=7.50C  " gives "7.50C" while
                    ' "VERSION = 7.50C" does not match; the value loses trailing blanks and keeps
                    ' leading ones.
                    If param_id = Left(line, j - 1).ToUpper Then
                        response = RTrim(Mid(line, j + 1))
                        Exit Do
                    End If
                End If
            Loop
            reader.Close()

        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
        End Try
        Get_Univers_Parameter_File = response
    End Function

    ''' <summary>
    ''' Looks up vg_id in vg_file_name under the CAT folder of vg_path. A line matches when its
    ''' first three characters, upper-cased, equal vg_id, and the value is the text from column 7
    ''' without trailing blanks, so the line "X01   12.5" gives "12.5" for vg_id "X01". The first
    ''' match wins; a missing file or ID gives Nothing.
    ''' </summary>
    Public Function Get_VG_File(ByVal vg_path, ByVal vg_file_name, ByVal vg_id)
        Const Rtn_Name As String = "Get_VG_File rtn "
        Dim reader As StreamReader
        Dim response As String = Nothing
        Dim temp_vg_file_name As String
        temp_vg_file_name = vg_path & "\CAT\" & vg_file_name
        Try
            If File.Exists(temp_vg_file_name) = True Then
            Else
                calling_prog = Get_Calling_Program()
                MsgBox("Univers VG File " & Chr(13) & _
                    Chr(34) & temp_vg_file_name & Chr(34) & Chr(13) & _
                    " doesnt exist.  ABORTING" & Chr(13) & _
            "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
                Exit Function
            End If

            reader = New StreamReader(temp_vg_file_name)
            Dim line As String = Nothing
            Do While reader.Peek() >= 0
                line = reader.ReadLine
                If Mid(line, 1, 3).ToUpper = vg_id Then
                    response = RTrim(Mid(line, 7))
                    Exit Do
                End If
            Loop
            reader.Close()

        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
        End Try
        Get_VG_File = response
    End Function

    ''' <summary>
    ''' Takes the first four characters as bytes, least significant first, and reinterprets them as
    ''' an IEEE single, so Chr(0) &amp; Chr(0) &amp; Chr(128) &amp; Chr(63) gives 1.0. Fewer than
    ''' four characters or a character code above 255 raise an exception, and the function then
    ''' returns the text "err", so a caller that applies CSng to the result gets a further
    ''' exception.
    ''' </summary>
    Public Function Convert_String_to_Single(ByVal temp_single_string)
        Const Rtn_Name As String = "Convert_String_to_Single rtn "
        Dim singlebyte(3) As Byte, temp_single As Single, i As Integer
        Try
            For i = 0 To 3
                singlebyte(i) = CByte(Asc(Mid(temp_single_string, i + 1, 1)))
            Next
            temp_single = System.BitConverter.ToSingle(singlebyte, 0)
            Convert_String_to_Single = temp_single
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_String_to_Single = "err"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Inverse of Convert_String_to_Single: 1.0 becomes Chr(0) &amp; Chr(0) &amp; Chr(128) &amp;
    ''' Chr(63). The parameter is untyped, so the GetBytes overload is chosen at run time from the
    ''' argument's type; a Double or Integer gives that type's bytes, of which the first four are
    ''' kept, so callers pass a Single.
    ''' </summary>
    Public Function Convert_Single_to_String(ByVal temp_single)
        Const Rtn_Name As String = "Convert_Single_to_String rtn "
        Dim singlebyte(3) As Byte, i As Integer, temp_single_string As String
        Try
            temp_single_string = Nothing
            singlebyte = System.BitConverter.GetBytes(temp_single)
            For i = 0 To 3
                temp_single_string = temp_single_string & Chr(singlebyte(i))
            Next
            Convert_Single_to_String = temp_single_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_Single_to_String = "err"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Turns a Double into eight characters, least significant byte first, the inverse of
    ''' Convert_String_to_Double; 1.0 gives six Chr(0) followed by Chr(240) &amp; Chr(63). GetBytes
    ''' follows the argument's run-time type, so a Single yields four bytes, the loop runs past them
    ''' and the result is "err".
    ''' </summary>
    Public Function Convert_Double_to_String(ByVal temp_double)
        Const Rtn_Name As String = "Convert_Double_to_String rtn "
        Dim doublebyte(7) As Byte, i As Integer, temp_double_string As String
        Try
            temp_double_string = Nothing
            doublebyte = System.BitConverter.GetBytes(temp_double)
            For i = 0 To 7
                temp_double_string = temp_double_string & Chr(doublebyte(i))
            Next
            Convert_Double_to_String = temp_double_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_Double_to_String = "err"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Reads eight characters as the bytes of a Double, least significant first; shorter input or a
    ''' code above 255 fails and returns "err".
    ''' </summary>
    Public Function Convert_String_to_Double(ByVal temp_double_string)
        Const Rtn_Name As String = "Convert_String_to_Double rtn "
        Dim doublebyte(7) As Byte, temp_double As Double, i As Integer
        Try
            For i = 0 To 7
                doublebyte(i) = CByte(Asc(Mid(temp_double_string, i + 1, 1)))
            Next
            temp_double = System.BitConverter.ToDouble(doublebyte, 0)
            Convert_String_to_Double = temp_double
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_String_to_Double = "err"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Decodes two characters as a signed 16-bit value, low byte first. When the high byte is above
    ''' 127 the value is -32768 plus the low byte plus (high - 128) * 256: Chr(255) &amp; Chr(255)
    ''' gives -32768 + 255 + 32512 = -1, while Chr(232) &amp; Chr(3) takes the other branch and
    ''' gives 232 + 768 = 1000. On failure it returns "err".
    ''' </summary>
    Public Function Convert_String_to_Integer(ByVal temp_integer_string)
        Const Rtn_Name As String = "Convert_String_to_Integer rtn "
        Dim low_bin As Short, high_bin As Short, negative_number As Short = -32768
        Try
            low_bin = CShort(Asc(Mid(temp_integer_string, 1, 1)))
            If Asc(Mid(temp_integer_string, 2, 1)) > 127 Then
                high_bin = CShort(Asc(Mid(temp_integer_string, 2, 1)) - 128)
                low_bin = negative_number + (low_bin + (high_bin * 256))
            Else
                low_bin = low_bin + (Asc(Mid(temp_integer_string, 2, 1)) * 256)
            End If
            Convert_String_to_Integer = low_bin
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_String_to_Integer = "err"
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Encodes a value as two characters, low byte first, using the two's complement form for
    ''' negatives so that Convert_String_to_Integer reads back values from -32768 to 32767. For 1000
    ''' the high byte is 1000 \ 256 = 3 and the low byte 1000 - 768 = 232. Values above 65535
    ''' overflow CByte and return "err".
    ''' </summary>
    Public Function Convert_Integer_to_String(ByVal temp_integer)
        Const Rtn_Name As String = "Convert_Integer_to_String rtn "
        Dim low_bin As Byte, high_bin As Byte, negative_number As Short = -32768
        Dim return_string As String
        Try
            return_string = " "
            If temp_integer = 0 Then
                return_string = Chr(0) & Chr(0)
            ElseIf temp_integer > 0 Then
                high_bin = CByte(temp_integer \ 256)
                low_bin = CByte(temp_integer - (high_bin * 256))
                return_string = Chr(low_bin) & Chr(high_bin)
            Else
                ' With temp_integer2 = -temp_integer, the low byte is 256 minus the low byte of
                ' temp_integer2 and the high byte 255 minus its high byte: for -1000, 1000 = 3 *
                ' 256 + 232, so low = 24 and high = 252. Multiples of 256 need both adjustments:
                ' for -256, high_bin drops from 1 to 0, making low_bin_neg 256 - 256 = 0, and the
                ' high byte rises from 254 to 255.
                Dim temp_integer2 As Integer
                temp_integer2 = CInt(temp_integer * -1)
                high_bin = CByte(temp_integer2 \ 256)
                If (temp_integer Mod 256) = 0 Then
                    high_bin = high_bin - 1
                End If

                Dim low_bin_neg As Integer
                low_bin_neg = high_bin * 256
                low_bin_neg = temp_integer2 - low_bin_neg
                low_bin_neg = 256 - low_bin_neg
                high_bin = CByte(255 - (temp_integer2 \ 256))
                If (temp_integer Mod 256) = 0 Then
                    high_bin = high_bin + 1
                End If
                return_string = Chr(CShort(low_bin_neg)) & Chr(high_bin)
            End If
            Convert_Integer_to_String = return_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_Integer_to_String = "err"
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reads four characters as a 32-bit integer, least significant byte first; the PPN routines
    ''' pass three stored bytes plus Chr(0). Returns "err" on failure.
    ''' </summary>
    Public Function Convert_String_to_True_Integer(ByVal temp_integer_string)
        Const Rtn_Name As String = "Convert_String_to_True_Integer rtn "
        Dim integerbyte(3) As Byte, temp_integer As Integer, i As Integer
        Try
            For i = 0 To 3
                integerbyte(i) = CByte(Asc(Mid(temp_integer_string, i + 1, 1)))
            Next
            temp_integer = System.BitConverter.ToInt32(integerbyte, 0)
            Convert_String_to_True_Integer = temp_integer
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_String_to_True_Integer = "err"
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Turns an Integer into four characters, least significant byte first; 300 gives Chr(44) &amp;
    ''' Chr(1) &amp; Chr(0) &amp; Chr(0). GetBytes follows the argument's run-time type, so a Short
    ''' yields two bytes, the loop runs past them and the result is "err"; callers pass an Integer.
    ''' </summary>
    Public Function Convert_True_Integer_to_String(ByVal temp_integer)
        Const Rtn_Name As String = "Convert_True_Integer_to_String rtn "
        Dim Integerbyte(3) As Byte, i As Integer, temp_Integer_string As String
        Try
            temp_Integer_string = Nothing
            Integerbyte = System.BitConverter.GetBytes(temp_integer)
            For i = 0 To 3
                temp_Integer_string = temp_Integer_string & Chr(Integerbyte(i))
            Next
            Convert_True_Integer_to_String = temp_Integer_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_True_Integer_to_String = "err"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Writes each character code as two hex digits, adding a leading zero below 16, so "A" &amp;
    ''' Chr(10) gives "410A". After an exception it returns the two-character text "er".
    ''' </summary>
    Public Function Convert_String_to_Hex(ByVal temp_string)
        Const Rtn_Name As String = "Convert_String_to_Hex rtn "
        Dim i As Integer, temp_hex_string, hex_string As String
        Try
            hex_string = Nothing
            For i = 1 To Len(temp_string)
                temp_hex_string = Hex(Asc(Mid(temp_string, i, 1)))
                If Len(temp_hex_string) = 1 Then
                    temp_hex_string = "0" & temp_hex_string
                End If
                hex_string = hex_string & temp_hex_string
            Next
            Convert_String_to_Hex = hex_string
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.OkOnly, Nothing)
            Convert_String_to_Hex = "er"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Reads Parm from Section of an INI-style file. It looks for the first line that, trimmed and
    ''' upper-cased, equals "[SECTION]", then reads trimmed lines until the next line starting with
    ''' "[" or the end of the file, and takes the first whose text before = matches Parm ignoring
    ''' case and trailing blanks. The value has blanks removed on both sides, so "  Mode = fast  "
    ''' gives "fast". A missing file, section or key returns Nothing.
    ''' </summary>
    Public Function GetIniFileParm(ByVal IniFile As String, ByVal Section As String, ByVal Parm As String)
        Const Rtn_Name As String = "Get_Univers_Parameter_File rtn "
        Dim reader As System.IO.StreamReader
        Dim Response As String = Nothing
        Dim I As Integer

        Try
            Section = "[" & UCase$(Trim$(Section)) & "]"
            Parm = UCase$(Trim$(Parm))
            If File.Exists(IniFile) = True Then
            Else
                calling_prog = Get_Calling_Program()
                MsgBox("Univers Parameter File " & Chr(13) & _
                    Chr(34) & IniFile & Chr(34) & Chr(13) & _
                    " doesnt exist.  ABORTING" & Chr(13) & _
                    "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
                Exit Function
            End If

            reader = New StreamReader(IniFile)
            Dim line As String = Nothing

            Do While reader.Peek() >= 0
                line = reader.ReadLine
                If Section = UCase$(Trim$(line)) Then
                    Exit Do
                End If
            Loop

            ' Reaching the end here means either the section was not found or its header was the
            ' last line; both give Nothing.
            If reader.Peek() < 0 Then
                Response = Nothing
                reader.Close()
                GoTo DoneArea
            End If

            line = Nothing
            Do While reader.Peek() >= 0
                line = reader.ReadLine
                line = Trim$(line)
                If Mid$(line, 1, 1) = "[" Then ' hit another section without finding parameter
                    Response = Nothing
                    reader.Close()
                    GoTo DoneArea
                End If

                I = InStr(line, "=")
                If I <> 0 Then
                    If Parm = UCase$(RTrim$(Mid$(line, 1, I - 1))) Then
                        reader.Close()
                        Response = LTrim$(Mid$(line, I + 1))
                        GoTo DoneArea
                    End If
                End If
            Loop

            Response = Nothing
            reader.Close()
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & Chr(13) & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
        End Try
DoneArea:
        GetIniFileParm = Response
    End Function

    ''' <summary>
    ''' Returns the next record set of a selection scan, one set per call: a base record in DBuf(1)
    ''' with its series cards, tested against the criteria of temp_selfil_line and, if those pass,
    ''' of temp_chain_selfil_line. The first call starts the engine, opens the tables named in
    ''' characters 105 to 109 of the selfil line and positions on u011_low_value with key
    ''' u011_key_nr. The scan ends with DBuf cleared and EOFile = -1 at end of file, after
    ''' u011_find_nr sets, or when the key passes u011_high_value; a later call then reopens and
    ''' restarts from the low value.
    ''' </summary>
    Public Sub SelFil(ByRef Abort As Object, ByRef ErStat As Object, ByRef ErMsg As Object, ByRef EOFile As Object, ByRef Eoc As Object, ByRef temp_selfil_line As Object, ByRef temp_chain_selfil_line As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef u011_high_value As Object, ByRef u011_find_nr As Object, ByRef u011_sample_rate As Object, ByRef b_max_base_rcds As Object, ByRef b_processed_count As Object, ByRef nf_size As Object, ByRef nf_pos As Object, ByRef nf_type As Object)
        Dim i As Integer
        Try
            ' Counts base-record reads during this call, including those rejected by the criteria
            ' or by sampling before one set is returned.
            b_processed_count = 0
' Rejected sets come back to this label, which reads the next set without returning to the caller.
Handle_Series_Cards:
            If b_initialized = False Then
                Abort = 0
                EOFile = 0
                Eoc = 0
                MyPath = CurDir()
                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Abort = -1
                    Exit Sub
                End If
                sample_count = 1
                b_initialized = True

            End If

            If b_opened = False Then
                ' sample_count starts at 1, so the first set that passes the criteria is returned
                ' even when a sample rate is set.
                sample_count = 1   'do only one card
                Abort = 0
                EOFile = 0
                Eoc = 0
                ' Characters 105 to 109 hold five table numbers; entries 1 to 4 are the
                ' series-card tables read with each base record, and every nonzero entry is opened
                ' below.
                card_type(0) = CByte(Asc(Mid(temp_selfil_line, 105, 1)))
                card_type(1) = CByte(Asc(Mid(temp_selfil_line, 106, 1)))
                card_type(2) = CByte(Asc(Mid(temp_selfil_line, 107, 1)))
                card_type(3) = CByte(Asc(Mid(temp_selfil_line, 108, 1)))
                card_type(4) = CByte(Asc(Mid(temp_selfil_line, 109, 1)))

                For i = 0 To 4
                    If card_type(i) Then
                        BStat = Gl_DB.Open(b_univers_table(card_type(i)))
                        If BStat Then
                            MsgBox("Failed Btrieve Open of " & b_univers_table(card_type(i)))
                            Abort = -1
                            Exit Sub
                        End If
                    End If
                Next

                ' The base table is table 1; u011_key_nr selects the key length and is passed to
                ' the engine as key number u011_key_nr - 1.
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1
                b_found_count = 0
                ' The STAT call fills DBuf(1) with file statistics. Bytes 7 to 9 give the record
                ' count, weighted 1, 256 and 65536, so bytes 10 02 01 (hex) give 16 + 512 + 65536 =
                ' 66064.
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                b_max_base_rcds = Asc(Mid(DBuf(1), 7, 1))
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 8, 1)) * 256)
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 9, 1)) * 65536)
                ' A find count of 0 means no limit and is replaced by the total record count, so
                ' the b_found_count test cannot end the scan before the whole table has been
                ' returned.
                If u011_find_nr = 0 Then
                    u011_find_nr = b_max_base_rcds
                End If
                BLen = b_univers_table_len(b_which_table)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                ' This positioned read to the first key at or above u011_low_value is not issued
                ' here; the shared call after the If issues it, just as it issues the read-next of
                ' later calls.
                BOper = btrnet.Cnst.OC.GETGREATEROREQUAL
                b_opened = True
                process_series_card = True
                next_series_card = 2    'start with next card (2 or 0)
            Else
                'make sure that any series cards are processed before 
                'doing a read/next or read/previous on the base card
                'here we do the next series card if there is one

                If process_series_card Then
                    ' With Chr(0) at character 123 of the selfil line the series cards are read;
                    ' any other value makes each set a base record alone.
                    If Asc(Mid(temp_selfil_line, 123, 1)) = 0 Then
                        ' Btrieve_Call leaves a slot untouched when a read fails, so without
                        ' clearing DBuf(2) to DBuf(9) the cards of the previous series would still
                        ' look present. DBuf(1) is kept because its first three characters go into
                        ' the series-card key.
                        For i = 2 To 9
                            DBuf(i) = Nothing
                        Next
                        For i = 1 To 4
                            If card_type(i) Then
                                BOper = btrnet.Cnst.OC.GETEQUAL
                                BTable = b_univers_table(card_type(i))
                                BLen = b_univers_table_len(card_type(i))
                                ' Six-character series-card key: Chr(1), the first three
                                ' characters of the base record, the series number and the table
                                ' number. A base record starting "ABC" gives Chr(1) & "ABC" &
                                ' Chr(2) & Chr(5) for series 2 of table 5.
                                BKey = Chr(1) & Mid(DBuf(1), 1, 3) & Chr(next_series_card) & Chr(card_type(i))
                                BKeyLen = 6
                                BKeyNum = 0
                                b_which_table = card_type(i)
                                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                            End If
                        Next

                        series_card_hit_count = 0
                        For i = 1 To 4
                            If card_type(i) Then
                                ' A missing card skips the count for that table; the GoTo simply
                                ' moves to the next loop pass.
                                If DBuf(card_type(i)) = Nothing Then
                                    GoTo no_get_next
                                Else
                                    series_card_hit_count += 1
                                End If
                            End If
no_get_next:
                        Next

                        ' If a card of this series exists, the same base record goes back out with
                        ' the new series cards, skipping the base read and going straight to the
                        ' criteria test; otherwise the group is finished and the base read moves
                        ' to the next record.
                        If series_card_hit_count > 0 Then
                            next_series_card += 1
                            GoTo bypass_base
                        End If

                        'end of this group of series cards
                        process_series_card = False
                    Else
                        process_series_card = False
                    End If
                End If

                ' Reads the next base record in the order of the current key; process_series_card
                ' and next_series_card are reset so the new record's series 2 is tried on the next
                ' call.
                BOper = btrnet.Cnst.OC.GETNEXT
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1

                process_series_card = True
                next_series_card = 2    'start with next card (2 or 0)

            End If
            ' Clearing every slot before the read makes a failed read leave DBuf(1) as Nothing
            ' instead of the previous record.
            For i = 0 To 9
                DBuf(i) = Nothing
            Next
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
            b_processed_count = b_processed_count + 1
            ' Ends the scan at end of file (status 9), once b_found_count has reached
            ' u011_find_nr, or when BKey after the call sorts above u011_high_value as text.
            ' b_found_count counts sets returned before this read, so with u011_find_nr = 5 the
            ' sixth call's read ends the scan.
            If BStat = 9 Or b_found_count >= u011_find_nr Or BKey > u011_high_value Then
                For i = 0 To 9
                    DBuf(i) = Nothing
                Next
                Btrieve_Close(Abort, EOFile)
                Exit Sub
            End If

            ' Series 1 cards are read with their base record; a card that is not found leaves its
            ' slot as Nothing.
            If Asc(Mid(temp_selfil_line, 123, 1)) = 0 Then
                For i = 1 To 4
                    If card_type(i) Then
                        BOper = btrnet.Cnst.OC.GETEQUAL
                        BTable = b_univers_table(card_type(i))
                        BLen = b_univers_table_len(card_type(i))
                        BKey = Chr(1) & Mid(DBuf(1), 1, 3) & Chr(1) & Chr(card_type(i))
                        BKeyLen = 6
                        BKeyNum = 0
                        b_which_table = card_type(i)
                        Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                        If BStat Then
                        End If
                    End If
                Next
            Else
                process_series_card = False
            End If
bypass_base:
            ' Character 136 is the first character of the first criteria block; Chr(0) there means
            ' no criteria.
            If Mid(temp_selfil_line, 136, 1) = Chr(0) Then
                GoTo criteria_check_not_needed
            Else
                Selfil_Criteria_Check(Abort, temp_selfil_line, nf_size, nf_pos, nf_type)
                If Abort = -1 Then
                    Exit Sub
                End If
                If passes_selfil_criteria Then
                    ' The chain line's criteria are tested only after the selfil line passes, and
                    ' both must pass.
                    If Mid(temp_chain_selfil_line, 136, 1) = Chr(0) Then
                        GoTo criteria_check_not_needed
                    Else
                        Selfil_Criteria_Check(Abort, temp_chain_selfil_line, nf_size, nf_pos, nf_type)
                        If Abort = -1 Then
                            Exit Sub
                        End If
                        If passes_selfil_criteria Then
                        Else
                            process_series_card = False
                            GoTo Handle_Series_Cards
                        End If
                    End If
                Else
                    ' A rejected set drops the rest of its series group and goes back to read the
                    ' next base record within this same call.
                    process_series_card = False
                    GoTo Handle_Series_Cards
                End If
            End If
criteria_check_not_needed:
            ' With a sample rate above 1, one in u011_sample_rate passing sets is returned:
            ' sample_count starts at 1, so with rate 3 the 1st, 4th and 7th passing sets are
            ' returned, and a dropped set also drops the rest of its series group.
            If u011_sample_rate > 1 Then
                sample_count -= 1
                If sample_count = 0 Then
                    sample_count = u011_sample_rate
                Else
                    process_series_card = False
                    GoTo Handle_Series_Cards
                End If
            End If
normal_scan_exit:
            ' Counts the returned set toward u011_find_nr; the next call checks the count after
            ' its base read.
            If u011_find_nr > 0 Then
                b_found_count = b_found_count + 1
            End If
        Catch ex As System.Exception
            MsgBox("Selfil rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Issues one engine operation on table BTable and moves the record between DBuf(b_which_table)
    ''' and unmanaged memory. The table's BFCB buffer is allocated with BLen bytes the first time
    ''' that slot is used. For the Btrieve operation codes 2, 3 and 4 (insert, update, delete) the
    ''' call gets a fresh buffer copied from DBuf(b_which_table) instead. After status 0,
    ''' DBuf(b_which_table) is refreshed with BLen characters from the buffer except after insert
    ''' and update; a nonzero status leaves DBuf unchanged.
    ''' </summary>
    Public Sub Btrieve_Call(ByRef BOper, ByRef BTable, ByRef BLen, ByRef BKey, ByRef BKeyLen, ByRef BKeyNum)
        Dim bfcb_temp As IntPtr
        Try
            If BFCB(b_which_table) = 0 Then
                BFCB(b_which_table) = Marshal.AllocHGlobal(BLen)
            End If
            bfcb_temp = BFCB(b_which_table)

            If BOper = 3 Or BOper = 2 Or BOper = 4 Then
                bfcb_temp = Btrieve.Engine.StringToHGlobal(DBuf(b_which_table))
            End If
            BStat = Gl_DB.BTRCALL(BOper, Gl_DB.PB(BTable), bfcb_temp, BLen, BKey, BKeyLen, BKeyNum)

            Select Case BStat
                Case 0
                    If BOper = 3 Or BOper = 2 Then
                    Else
                        DBuf(b_which_table) = Btrieve.Engine.PtrToString(bfcb_temp, BLen)
                    End If
                ' Statuses 9, 8, 4 and 1 pass without a message so the callers can test BStat
                ' themselves; 9 and 4 are the ones the reading routines act on.
                Case 9
                Case 8
                Case 4
                    ' read failed
                Case 1
                Case Else
                    MsgBox("bstat=" & CStr(BStat))
            End Select
        Catch ex As System.Exception
            MsgBox("Btrieve_Call rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Ends an open session: closes each table named by a nonzero card_type entry 0 to 8, frees
    ''' every allocated BFCB buffer and resets it to 0 so the next Btrieve_Call allocates again,
    ''' then sets EOFile = -1 and b_opened = False. It does nothing when b_opened is False. If a
    ''' close fails it shows a message, sets Abort = -1 and returns with buffers allocated and
    ''' b_opened still True.
    ''' </summary>
    Public Sub Btrieve_Close(ByRef Abort As Object, ByRef EOFile As Object)
        Dim bfcb_temp As IntPtr
        Try
            If b_opened Then
            Else
                Exit Sub
            End If

            Dim i As Integer
            For i = 0 To 8
                If card_type(i) Then
                    BStat = Gl_DB.Close(b_univers_table(card_type(i)))
                    If BStat Then
                        MsgBox("Failed Btrieve Close of " & b_univers_table(card_type(i)))
                        Abort = -1
                        Exit Sub
                    End If
                End If
            Next

            ' The shared b_which_table serves as the loop variable and is left at 10, so
            ' b_which_table must be set again before the next Btrieve_Call.
            For b_which_table = 1 To 9
                If BFCB(b_which_table) = 0 Then
                Else
                    bfcb_temp = BFCB(b_which_table)
                    Marshal.FreeHGlobal(bfcb_temp)
                    BFCB(b_which_table) = 0
                End If
            Next
            EOFile = -1
            b_opened = False
        Catch ex As System.Exception
            MsgBox("Btrieve_Close rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Calls the engine's Reset and keeps the status in BStat; b_initialized and b_opened are not
    ''' changed.
    ''' </summary>
    Public Sub Btrieve_Reset()
        Try
            BStat = Gl_DB.Reset()
        Catch ex As System.Exception
            MsgBox("Btrieve_Reset rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes DBuf(1) back to the base table with an update and, when character 123 of the selfil
    ''' line is Chr(0), writes the series card of series b_series_card for each nonzero card_type
    ''' entry 1 to 8. The base update uses whatever BKey holds from the previous call;
    ''' u011_low_value is not used. b_series_card_present becomes True when at least one series
    ''' update returns status 0. Nothing happens unless the tables are open.
    ''' </summary>
    Public Sub Btrieve_Update(ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef temp_selfil_line As Object, ByRef b_series_card As Object, ByRef b_series_card_present As Object)
        Dim i As Integer
        Try
            If Not b_opened Then
                Exit Sub
            End If
            BOper = btrnet.Cnst.OC.UPDATE
            b_which_table = 1
            b_which_key = u011_key_nr
            BTable = b_univers_table(b_which_table)
            BLen = b_univers_table_len(b_which_table)
            BKeyLen = b_univers_base_keylen(b_which_key)
            BKeyNum = b_which_key - 1

            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

            b_series_card_present = False
            If Asc(Mid(temp_selfil_line, 123, 1)) = 0 Then
                For i = 1 To 8
                    If card_type(i) Then
                        BOper = btrnet.Cnst.OC.UPDATE
                        BTable = b_univers_table(card_type(i))
                        BLen = b_univers_table_len(card_type(i))
                        ' Same six-character key layout as the series reads in SelFil, built from
                        ' the base record now in DBuf(1).
                        BKey = Chr(1) & Mid(DBuf(1), 1, 3) & Chr(CByte(b_series_card)) & Chr(card_type(i))
                        BKeyLen = 6
                        BKeyNum = 0
                        b_which_table = card_type(i)
                        Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                        If BStat = 0 Then
                            b_series_card_present = True
                        End If
                    End If
                Next
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_Update rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the engine if needed, opens all nine tables whatever card_type holds, marks the
    ''' session open and issues a statistics call on each table, so DBuf(i) receives table i's
    ''' statistics when its call returns 0; a failed call leaves DBuf(i) as it was. Table 1 gets a
    ''' key of Chr(0) characters as long as key 2, the others one as long as key 1. If an open
    ''' fails, the tables opened before it stay open and b_opened stays False.
    ''' </summary>
    Public Sub Btrieve_Stat()
        Dim i As Integer
        Try
            If b_initialized Then
            Else
                MyPath = CurDir()
                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Exit Sub
                End If
                b_initialized = True
            End If

            For i = 1 To 9
                BStat = Gl_DB.Open(b_univers_table(i))
                If BStat Then
                    MsgBox("Failed Btrieve Open of " & b_univers_table(i))
                    Exit Sub
                End If
            Next
            b_opened = True

            For i = 1 To 9
                b_which_table = i
                BTable = b_univers_table(i)
                BLen = b_univers_table_len(i)
                If i = 1 Then
                    BKeyLen = b_univers_base_keylen(2)
                    BKey = StrDup(b_univers_base_keylen(2), Chr(0))
                Else
                    BKeyLen = b_univers_base_keylen(1)
                    BKey = StrDup(b_univers_base_keylen(1), Chr(0))
                End If

                BKeyNum = -1
                b_found_count = 0
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
            Next

        Catch ex As System.Exception
            MsgBox("Btrieve_Stat rtn failed: " & ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Closes every one of the nine tables that is open (has a position block), whoever opened it.
    ''' The buffers stay allocated, and Btrieve_Call reuses a nonzero entry as it is.
    ''' </summary>
    Public Sub Btrieve_Stat_Close()
        Dim i As Integer

        Try
            If b_initialized Then
            Else
                Exit Sub
            End If

            For i = 1 To 9
                ' Tables without an entry in Gl_DB.PB are skipped without a message.
                If Not Gl_DB.PB.ContainsKey(b_univers_table(i)) Then
                Else
                    BStat = Gl_DB.Close(b_univers_table(i))
                    If BStat Then
                        MsgBox("Failed Btrieve Close of " & b_univers_table(i))
                        Exit Sub
                    End If
                End If
            Next

            b_opened = False

        Catch ex As System.Exception
            MsgBox("Btrieve_Stat_Close rtn failed: " & ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Adds a record. With import_field2_card = 1 it creates a base record from DBuf(1): the number
    ''' after Get_Last_PPN is stored in the record twice, and the stored counter advances only when
    ''' the insert returns status 0. Any other value inserts the series card in
    ''' DBuf(import_field2_card) after stamping its six-character key and copying the base record's
    ''' four number bytes into it, so DBuf(1) must still hold the base record. ppn_addr(n) is the
    ''' position of those four bytes in table n's record.
    ''' </summary>
    Public Sub Btrieve_Insert(ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef temp_selfil_line As Object, ByRef b_series_card As Object, ByRef b_series_card_present As Object, ByRef import_field2_card As Object, ByVal b_ppn_addr1 As Object, ByVal b_ppn_addr2 As Object, ByVal b_ppn_addr3 As Object, ByVal b_ppn_addr4 As Object, ByVal b_ppn_addr5 As Object, ByVal b_ppn_addr6 As Object, ByVal b_ppn_addr7 As Object, ByVal b_ppn_addr8 As Object, ByVal b_ppn_addr9 As Object)
        Dim ppn_addr(9) As Short
        Try
            If Not b_opened Then
                Exit Sub
            End If
            ppn_addr(1) = CShort(b_ppn_addr1)
            ppn_addr(2) = CShort(b_ppn_addr2)
            ppn_addr(3) = CShort(b_ppn_addr3)
            ppn_addr(4) = CShort(b_ppn_addr4)
            ppn_addr(5) = CShort(b_ppn_addr5)
            ppn_addr(6) = CShort(b_ppn_addr6)
            ppn_addr(7) = CShort(b_ppn_addr7)
            ppn_addr(8) = CShort(b_ppn_addr8)
            ppn_addr(9) = CShort(b_ppn_addr9)

            b_series_card_present = False
            Dim bppn_temp_string As String
            Dim bppn_temp As Integer
            If import_field2_card = 1 Then
                bppn_temp = Get_Last_PPN()
                Dim new_ppn As Integer
                new_ppn = bppn_temp + 1
                bppn_temp_string = Convert_True_Integer_to_String(new_ppn)
                Dim temp_ppn_string As String
                ' The first three characters take the low three bytes most significant first,
                ' while ppn_addr(1) gets all four least significant first. For 300, stored as
                ' Chr(44) & Chr(1) & Chr(0) & Chr(0), the record starts Chr(0) & Chr(1) & Chr(44);
                ' in that order the three bytes compare byte by byte the same way as the numbers,
                ' up to 16777215.
                temp_ppn_string = Mid(bppn_temp_string, 3, 1)
                temp_ppn_string = temp_ppn_string & Mid(bppn_temp_string, 2, 1)
                temp_ppn_string = temp_ppn_string & Mid(bppn_temp_string, 1, 1)
                ' The Mid statement overwrites characters in place and never lengthens the string,
                ' so DBuf(1) must already hold a full record.
                Mid(DBuf(1), 1, 3) = temp_ppn_string
                Mid(DBuf(1), ppn_addr(1), 4) = bppn_temp_string
                BOper = btrnet.Cnst.OC.INSERT
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKeyNum = b_which_key - 1
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                If BStat = 0 Then
                    Update_Last_PPN(new_ppn)
                End If

            Else
                BOper = btrnet.Cnst.OC.INSERT
                BTable = b_univers_table(import_field2_card)
                BLen = b_univers_table_len(import_field2_card)
                BKey = Chr(1) & Mid(DBuf(1), 1, 3) & Chr(CByte(b_series_card)) & Chr(import_field2_card)
                ' Both Mid statements overwrite in place, so DBuf(import_field2_card) must already
                ' hold a record reaching past the key and the number position.
                Mid(DBuf(import_field2_card), 1, 6) = BKey
                Mid(DBuf(import_field2_card), ppn_addr(import_field2_card), 4) = Mid(DBuf(1), ppn_addr(1), 4)
                BKeyLen = 6
                BKeyNum = 0
                b_which_table = import_field2_card
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                If BStat = 0 Then
                    b_series_card_present = True
                End If
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_Insert rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a series card for table import_field2_card that holds its key and zeros: the buffer
    ''' is set to BLen Chr(0) characters and the first six become Chr(1), str_ppn, the series number
    ''' and the table number. str_ppn must be three characters for the key to match the fixed
    ''' BKeyLen of 6. b_series_card_present reports whether the insert returned status 0.
    ''' </summary>
    Public Sub Btrieve_Special_Insert(ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef temp_selfil_line As Object, ByRef b_series_card As Object, ByRef b_series_card_present As Object, ByRef import_field2_card As Object, ByVal b_ppn_addr1 As Object, ByVal b_ppn_addr2 As Object, ByVal b_ppn_addr3 As Object, ByVal b_ppn_addr4 As Object, ByVal b_ppn_addr5 As Object, ByVal b_ppn_addr6 As Object, ByVal b_ppn_addr7 As Object, ByVal b_ppn_addr8 As Object, ByVal b_ppn_addr9 As Object, ByVal str_ppn As Object)
        Dim ppn_addr(9) As Short
        Try
            If Not b_opened Then
                Exit Sub
            End If
            ppn_addr(1) = CShort(b_ppn_addr1)
            ppn_addr(2) = CShort(b_ppn_addr2)
            ppn_addr(3) = CShort(b_ppn_addr3)
            ppn_addr(4) = CShort(b_ppn_addr4)
            ppn_addr(5) = CShort(b_ppn_addr5)
            ppn_addr(6) = CShort(b_ppn_addr6)
            ppn_addr(7) = CShort(b_ppn_addr7)
            ppn_addr(8) = CShort(b_ppn_addr8)
            ppn_addr(9) = CShort(b_ppn_addr9)

            b_series_card_present = False
            BOper = btrnet.Cnst.OC.INSERT
            BTable = b_univers_table(import_field2_card)
            BLen = b_univers_table_len(import_field2_card)
            DBuf(import_field2_card) = StrDup(BLen, Chr(0))
            BKey = Chr(1) & str_ppn & Chr(CByte(b_series_card)) & Chr(import_field2_card)
            Mid(DBuf(import_field2_card), 1, 6) = BKey
            BKeyLen = 6
            BKeyNum = 0
            b_which_table = import_field2_card
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
            If BStat = 0 Then
                b_series_card_present = True
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_Special_Insert rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one base record with the caller's operation code and key number, then the series cards
    ''' numbered b_series_card for each nonzero card_type entry 1 to 8. On the first call after
    ''' opening it opens the card_type tables and returns the base table's record count in
    ''' b_max_base_rcds. Status 9 closes the session and sets EOFile = -1; status 4 sets
    ''' record_not_found and skips the series cards; b_series_card_present tells whether a series
    ''' card was found.
    ''' </summary>
    Public Sub Btrieve_Normal_Read(ByRef op_code As Object, ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef b_max_base_rcds As Object, ByRef record_not_found As Object, ByRef b_series_card As Object, ByRef b_series_card_present As Object)
        Dim i As Integer
        Try
            If b_initialized Then
            Else
                Abort = 0
                EOFile = 0
                MyPath = CurDir()

                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Abort = -1
                    Exit Sub
                End If
                b_initialized = True
            End If

            If b_opened = False Then
                ' card_type must be filled by the caller before the first read, since here it only
                ' selects which tables to open; SelFil is the routine that fills it from a selfil
                ' line.
                For i = 0 To 8
                    If card_type(i) Then
                        BStat = Gl_DB.Open(b_univers_table(card_type(i)))
                        If BStat Then
                            MsgBox("Failed Btrieve Open of " & b_univers_table(card_type(i)))
                            Abort = -1
                            Exit Sub
                        End If
                    End If
                Next
                b_opened = True
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1
                b_found_count = 0
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

                b_max_base_rcds = Asc(Mid(DBuf(1), 7, 1))
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 8, 1)) * 256)
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 9, 1)) * 65536)
            End If

            BOper = op_code
            b_which_table = 1
            b_which_key = u011_key_nr
            BTable = b_univers_table(b_which_table)
            BLen = b_univers_table_len(b_which_table)
            BKeyLen = b_univers_base_keylen(b_which_key)
            BKey = Mid(u011_low_value, 1, BKeyLen)
            BKeyNum = b_which_key - 1

            ' Clearing every slot first means a series table without a card for this record ends
            ' with Nothing in its DBuf slot.
            For i = 0 To 9
                DBuf(i) = Nothing
            Next
            record_not_found = False
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

            If BStat = 9 Then
                For i = 0 To 9
                    DBuf(i) = Nothing
                Next
                Btrieve_Close(Abort, EOFile)
                Exit Sub
            ElseIf BStat = 4 Then
                record_not_found = True
                Exit Sub
            End If
            b_series_card_present = False
            For i = 1 To 8
                If card_type(i) Then
                    BOper = btrnet.Cnst.OC.GETEQUAL
                    BTable = b_univers_table(card_type(i))
                    BLen = b_univers_table_len(card_type(i))
                    BKey = Chr(1) & Mid(DBuf(1), 1, 3) & Chr(CByte(b_series_card)) & Chr(card_type(i))
                    BKeyLen = 6
                    BKeyNum = 0

                    b_which_table = card_type(i)
                    Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)
                    If BStat = 0 Then
                        b_series_card_present = True
                    End If
                End If
            Next

        Catch ex As System.Exception
            MsgBox("Btrieve_Normal_Read rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Works like Btrieve_Normal_Read, but reads only the one table b_which_card and no related
    ''' cards, and sets b_max_base_rcds whenever it comes in as 0.
    ''' </summary>
    Public Sub Btrieve_Direct_Read(ByRef op_code As Object, ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef b_max_base_rcds As Object, ByRef record_not_found As Object, ByRef b_which_card As Object)
        Dim i As Integer
        Try
            If b_initialized Then
            Else
                Abort = 0
                EOFile = 0
                MyPath = CurDir()
                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Abort = -1
                    Exit Sub
                End If
                b_initialized = True
            End If

            If b_opened = False Then
                For i = 0 To 8
                    If card_type(i) Then
                        BStat = Gl_DB.Open(b_univers_table(card_type(i)))
                        If BStat Then
                            MsgBox("Failed Btrieve Open of " & b_univers_table(card_type(i)))
                            Abort = -1
                            Exit Sub
                        End If
                    End If
                Next
                b_opened = True
            End If
            ' The base count is taken also when the tables were opened elsewhere (the statistics).
            If b_max_base_rcds = 0 Then
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1
                b_found_count = 0
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

                b_max_base_rcds = Asc(Mid(DBuf(1), 7, 1))
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 8, 1)) * 256)
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 9, 1)) * 65536)
            End If

            BOper = op_code
            ' The record goes into DBuf(b_which_card). Table 1 uses the caller's key number; any
            ' other table uses key number 0 with a six-character series-card key, which
            ' u011_low_value must then hold, built as Chr(1), three base-record characters, the
            ' series number and the table number.
            b_which_table = b_which_card
            b_which_key = u011_key_nr
            BTable = b_univers_table(b_which_table)
            BLen = b_univers_table_len(b_which_table)
            If b_which_card = 1 Then
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKeyNum = b_which_key - 1
            Else
                BKeyLen = 6
                BKeyNum = 0

            End If
            BKey = Mid(u011_low_value, 1, BKeyLen)

            For i = 0 To 9
                DBuf(i) = Nothing
            Next
            record_not_found = False
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

            ' Status 9 closes the open tables and sets EOFile = -1 through Btrieve_Close.
            If BStat = 9 Then
                For i = 0 To 9
                    DBuf(i) = Nothing
                Next
                Btrieve_Close(Abort, EOFile)
                Exit Sub
            ElseIf BStat = 4 Then
                record_not_found = True
                Exit Sub
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_Direct_Read rtn failed: " & ex.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Same as Btrieve_Direct_Read except that the record count is taken only when this routine
    ''' opens the tables, and end of file is handled locally: status 9 clears DBuf(b_which_card),
    ''' frees that table's unmanaged buffer and sets EOFile = -1, while the tables stay open and
    ''' b_opened stays True, so the caller can go on reading other tables.
    ''' </summary>
    Public Sub Btrieve_DG_Direct_Read(ByRef op_code As Object, ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef b_max_base_rcds As Object, ByRef record_not_found As Object, ByRef b_which_card As Object)
        Dim i As Integer
        Dim bfcb_temp As IntPtr
        Try
            If b_initialized Then
            Else
                Abort = 0
                EOFile = 0
                MyPath = CurDir()
                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Abort = -1
                    Exit Sub
                End If
                b_initialized = True
            End If

            If b_opened = False Then
                For i = 0 To 8
                    If card_type(i) Then
                        BStat = Gl_DB.Open(b_univers_table(card_type(i)))
                        If BStat Then
                            MsgBox("Failed Btrieve Open of " & b_univers_table(card_type(i)))
                            Abort = -1
                            Exit Sub
                        End If
                    End If
                Next
                b_opened = True
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1
                b_found_count = 0
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

                b_max_base_rcds = Asc(Mid(DBuf(1), 7, 1))
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 8, 1)) * 256)
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 9, 1)) * 65536)
            End If

            BOper = op_code
            b_which_table = b_which_card
            b_which_key = u011_key_nr
            BTable = b_univers_table(b_which_table)
            BLen = b_univers_table_len(b_which_table)
            If b_which_card = 1 Then
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKeyNum = b_which_key - 1
            Else
                BKeyLen = 6
                BKeyNum = 0

            End If
            BKey = Mid(u011_low_value, 1, BKeyLen)

            For i = 0 To 9
                DBuf(i) = Nothing
            Next
            record_not_found = False
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

            If BStat = 9 Then
                DBuf(b_which_card) = Nothing
                If BFCB(b_which_card) = 0 Then
                Else
                    bfcb_temp = BFCB(b_which_card)
                    Marshal.FreeHGlobal(bfcb_temp)
                    ' b_which_table was set to b_which_card above, so this resets the slot just
                    ' freed, and the next Btrieve_Call on that table allocates a new buffer.
                    BFCB(b_which_table) = 0
                End If
                EOFile = -1
                Exit Sub
            ElseIf BStat = 4 Then
                record_not_found = True
                Exit Sub
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_DG_Direct_Read rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares and issues the caller's operation on table b_which_card like Btrieve_Direct_Read,
    ''' but without clearing DBuf first: for codes 2, 3 and 4 Btrieve_Call builds its buffer from
    ''' DBuf(b_which_card), so the record read before must still be there. BKey is the first BKeyLen
    ''' characters of u011_low_value, six for series tables. Status 9 closes the session and status
    ''' 4 sets record_not_found.
    ''' </summary>
    Public Sub Btrieve_Delete(ByRef op_code As Object, ByRef Abort As Object, ByRef EOFile As Object, ByRef u011_key_nr As Object, ByRef u011_low_value As Object, ByRef b_max_base_rcds As Object, ByRef record_not_found As Object, ByRef b_which_card As Object)
        Dim i As Integer
        Try
            If b_initialized Then
            Else
                Abort = 0
                EOFile = 0
                MyPath = CurDir()
                data_path = z_data_path
                If data_path.EndsWith("\") Then
                Else
                    data_path = data_path & "\"
                End If
                lsn = CInt(z_lsn)
                Process_NC_Data()
                Gl_DB.Path = data_path
                BStat = Gl_DB.Start
                If BStat Then
                    MsgBox("Failed Btrieve Start")
                    Abort = -1
                    Exit Sub
                End If
                b_initialized = True
            End If

            If b_opened = False Then
                For i = 0 To 8
                    If card_type(i) Then
                        BStat = Gl_DB.Open(b_univers_table(card_type(i)))
                        If BStat Then
                            MsgBox("Failed Btrieve Open of " & b_univers_table(card_type(i)))
                            Abort = -1
                            Exit Sub
                        End If
                    End If
                Next
                b_opened = True
                b_which_table = 1
                b_which_key = u011_key_nr
                BTable = b_univers_table(b_which_table)
                BLen = b_univers_table_len(b_which_table)
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKey = Mid(u011_low_value, 1, BKeyLen)
                BKeyNum = b_which_key - 1
                b_found_count = 0
                BOper = btrnet.Cnst.OC.STAT
                Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

                b_max_base_rcds = Asc(Mid(DBuf(1), 7, 1))
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 8, 1)) * 256)
                b_max_base_rcds = b_max_base_rcds + (Asc(Mid(DBuf(1), 9, 1)) * 65536)
            End If

            BOper = op_code
            b_which_table = b_which_card
            b_which_key = u011_key_nr
            BTable = b_univers_table(b_which_table)
            BLen = b_univers_table_len(b_which_table)
            If b_which_card = 1 Then
                BKeyLen = b_univers_base_keylen(b_which_key)
                BKeyNum = b_which_key - 1
            Else
                BKeyLen = 6
                BKeyNum = 0

            End If
            BKey = Mid(u011_low_value, 1, BKeyLen)
            record_not_found = False
            Btrieve_Call(BOper, BTable, BLen, BKey, BKeyLen, BKeyNum)

            If BStat = 9 Then
                For i = 0 To 9
                    DBuf(i) = Nothing
                Next
                Btrieve_Close(Abort, EOFile)
                Exit Sub
            ElseIf BStat = 4 Then
                record_not_found = True
                Exit Sub
            End If

        Catch ex As System.Exception
            MsgBox("Btrieve_Delete rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Tests the records in DBuf against up to five 33-character criteria blocks at characters 136,
    ''' 169, 202, 235 and 268 of the selfil line and leaves the outcome in passes_selfil_criteria.
    ''' In a block, character 1 is the table number, 2 the field number, 3 the comparison code for
    ''' Selfil_Criteria_Compare_Results, 4 the flags, and 5 to 33 a comma-separated value list ended
    ''' by Chr(0). nf_pos, nf_size and nf_type are indexed by table - 1 and field - 1. A block
    ''' starting with Chr(0) ends the check with the result so far.
    ''' </summary>
    Public Sub Selfil_Criteria_Check(ByRef Abort As Object, _
                                     ByRef temp_selfil_line As Object, _
                                     ByRef nf_size As Object, _
                                     ByRef nf_pos As Object, _
                                     ByRef nf_type As Object)
        Dim i, j, number_of_parameters, delimiter_count As Integer
        Dim temp_string_table(14), temp_string_table_passed(14) As String
        Dim crit_line, temp_string As String
        Dim cop_code, supCod As Byte
        Dim gtCode, eqCode As Boolean

        Dim res_dbl, temp_dbl As Double, res_sngl, temp_sngl As Single
        Dim res_int, temp_int As Int16, res_byte, temp_byte As Byte
        Dim res_str, temp_str, field_str As String
        Try
            For j = 0 To 4
                temp_string = Mid(temp_selfil_line, 136 + (j * 33), 33)

                If Mid(temp_string, 1, 1) = Chr(0) Or temp_string = Nothing Then
                    Exit Sub
                End If
                ' The block names a table with no record loaded: the check stops with Abort = -1,
                ' which SelFil passes back to its caller.
                If DBuf(Asc(Mid(temp_string, 1, 1))) = Nothing Then
                    MsgBox("Your search criteria specifies a card" & _
                           "(" & Asc(Mid(temp_string, 1, 1)) & ")" & _
                           " but no data for that card is present." & _
                           "  Check your Selfil selection criteria and " & _
                           "rerun your job", _
                           MsgBoxStyle.Critical, _
                           "Selfil_Criteria_Check error")
                    Abort = -1
                    Exit Sub
                End If

                ' The list length is the distance to the first Chr(0) within the 29 characters,
                ' and the appended Chr(0) covers a list that fills them all; "10,20" followed by
                ' nulls gives crit_line "10,20".
                crit_line = Mid(temp_string, 5, InStr(Mid(temp_string, 5, 29) & Chr(0), Chr(0)) - 1)
                Selfil_Criteria_Break_Out(crit_line, number_of_parameters, temp_string_table, temp_string_table_passed)
                ' number_of_parameters is the comma count, so values run from index 0 to it:
                ' "10,20" gives 1 and two values. Each value is tested alone with
                ' passes_selfil_criteria reset to True first, because
                ' Selfil_Criteria_Compare_Results can set it only to False.
                For i = 0 To number_of_parameters
                    passes_selfil_criteria = True
                    temp_str = temp_string_table(i)
                    ' nf_type picks the comparison: 1 compares text, 2 a two-byte integer, 3 a
                    ' single, 4 a double, 5 and 7 the code of the field's first character; 0, 6
                    ' and 8 make no comparison and leave the value passing. Any other type fails
                    ' the whole check at once.
                    Select Case nf_type(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1) 'what type of data
                        Case 0  'is this a spaces card
                        Case 1  'alphanumeric
                            res_str = temp_str
                            field_str = Mid(DBuf(Asc(Mid(temp_string, 1, 1))), nf_pos(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1), nf_size(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1))
                            ' Text fields are cut at the first Chr(0), so a field holding "AB" and
                            ' null padding equals the value AB.
                            field_str = Mid(field_str, 1, InStr(field_str & Chr(0), Chr(0)) - 1)
                            If field_str = res_str Then
                                eqCode = True
                                gtCode = False
                            Else
                                eqCode = False
                                If field_str > res_str Then
                                    gtCode = True
                                Else
                                    gtCode = False
                                End If
                            End If
                            Call Selfil_Criteria_Compare_Results(temp_string, eqCode, gtCode)
                        Case 2  'integer
                            ' A list value that is not a number throws here, and the handler then
                            ' ends the check with a message.
                            res_int = CShort(temp_str)
                            temp_str = Mid(DBuf(Asc(Mid(temp_string, 1, 1))), nf_pos(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1), nf_size(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1))
                            temp_int = CShort(Convert_String_to_Integer(temp_str))
                            If temp_int = res_int Then
                                eqCode = True
                                gtCode = False
                            Else
                                eqCode = False
                                If temp_int > res_int Then
                                    gtCode = True
                                Else
                                    gtCode = False
                                End If
                            End If
                            Call Selfil_Criteria_Compare_Results(temp_string, eqCode, gtCode)
                        Case 3  'single
                            res_sngl = CSng(temp_str)
                            temp_str = Mid(DBuf(Asc(Mid(temp_string, 1, 1))), nf_pos(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1), nf_size(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1))
                            temp_sngl = CSng(Convert_String_to_Single(temp_str))
                            If temp_sngl = res_sngl Then
                                eqCode = True
                                gtCode = False
                            Else
                                eqCode = False
                                If temp_sngl > res_sngl Then
                                    gtCode = True
                                Else
                                    gtCode = False
                                End If
                            End If
                            Call Selfil_Criteria_Compare_Results(temp_string, eqCode, gtCode)
                        Case 4  'double
                            res_dbl = CDbl(temp_str)
                            temp_str = Mid(DBuf(Asc(Mid(temp_string, 1, 1))), nf_pos(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1), nf_size(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1))
                            temp_dbl = CDbl(Convert_String_to_Double(temp_str))
                            If temp_dbl = res_dbl Then
                                eqCode = True
                                gtCode = False
                            Else
                                eqCode = False
                                If temp_dbl > res_dbl Then
                                    gtCode = True
                                Else
                                    gtCode = False
                                End If
                            End If
                            Call Selfil_Criteria_Compare_Results(temp_string, eqCode, gtCode)
                        Case 5, 7
                            res_byte = CByte(temp_str)
                            temp_str = Mid(DBuf(Asc(Mid(temp_string, 1, 1))), nf_pos(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1), nf_size(Asc(Mid(temp_string, 1, 1)) - 1, Asc(Mid(temp_string, 2, 1)) - 1))
                            temp_byte = CByte(Asc(temp_str))
                            If temp_byte = res_byte Then
                                eqCode = True
                                gtCode = False
                            Else
                                eqCode = False
                                If temp_byte > res_byte Then
                                    gtCode = True
                                Else
                                    gtCode = False
                                End If
                            End If
                            Call Selfil_Criteria_Compare_Results(temp_string, eqCode, gtCode)
                        Case 6  'exception code
                        Case 8  'suppress code
                        Case Else
                            passes_selfil_criteria = False
                            Exit Sub
                    End Select
                    If passes_selfil_criteria Then
                        temp_string_table_passed(i) = "y"
                    Else
                        temp_string_table_passed(i) = "n"
                    End If
                Next

                delimiter_count = 0
                For i = 0 To number_of_parameters
                    If temp_string_table_passed(i) = "y" Then
                        delimiter_count = delimiter_count + 1
                    End If
                Next


                ' This is bit 8 of the flags character. With it clear, the block passes when any
                ' one of its values matched; with it set, only when every value matched.
                supCod = CByte(Asc(Mid(temp_string, 4, 1)) And 8)
                If supCod = 0 Then  '0 don't suppress
                    If delimiter_count > 0 Then
                        passes_selfil_criteria = True
                    Else
                        passes_selfil_criteria = False
                    End If
                End If
                If supCod = 8 Then ' 8 means suppress line
                    ' The pass count must exceed the comma count: with "10,20",
                    ' number_of_parameters is 1, so both values have to pass.
                    If delimiter_count > number_of_parameters Then
                        passes_selfil_criteria = True
                    Else
                        passes_selfil_criteria = False
                    End If
                End If

                ' A failing block ends the check unless its connector (the low three bits of the
                ' flags) is 2 (Or); in that case the next block decides. A passing block with
                ' connector 2 ends the check with a pass; any other passing block leaves the result
                ' to the next block, so a failing block with connector 2 followed by a passing block
                ' gives a pass.
                If Not passes_selfil_criteria Then
                    cop_code = CByte(Asc(Mid(temp_string, 4, 1)) And 7)
                    If cop_code <> 2 Then
                        Exit For
                    End If
                ElseIf CByte(Asc(Mid(temp_string, 4, 1)) And 7) = 2 Then
                    Exit For
                End If

            Next
        Catch ex As System.Exception
            MsgBox("Selfil_Criteria_Check rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Splits whole_string on commas into temp_string_table(0 to 14), returns the comma count in
    ''' delimiter_count and clears both tables first. Double quotes are dropped wherever they appear
    ''' and a comma inside quotes still splits, so the text "AB",C with its quotes gives AB and C
    ''' with a count of 1. Empty values between commas stay Nothing. More than 14 commas run past
    ''' the table; the index error is caught and shown in a message.
    ''' </summary>
    Public Sub Selfil_Criteria_Break_Out(ByRef whole_string As Object, _
                                         ByRef delimiter_count As Object, _
                                         ByRef temp_string_table() As Object, _
                                         ByRef temp_string_table_passed() As Object)
        Dim g, widx, temp_string_ndx, temp_string_len As Integer

        Try
            delimiter_count = 0
            For g = 0 To 14
                temp_string_table(g) = Nothing
                temp_string_table_passed(g) = Nothing
            Next

            temp_string_len = Len(whole_string)
            widx = 1
            For temp_string_ndx = 1 To temp_string_len
                If Mid(whole_string, temp_string_ndx, 1) = Chr(34) Then
                ElseIf Mid(whole_string, temp_string_ndx, 1) = "," Then
                    delimiter_count = delimiter_count + 1
                    widx = 1
                Else
                    ' widx = 1 marks the first character of a value, which replaces the Nothing
                    ' left by the clearing; later characters are appended.
                    If widx = 1 Then
                        temp_string_table(delimiter_count) = Mid(whole_string, temp_string_ndx, 1)
                    Else
                        temp_string_table(delimiter_count) = temp_string_table(delimiter_count) & Mid(whole_string, temp_string_ndx, 1)
                    End If
                    widx = widx + 1
                End If
            Next
        Catch ex As System.Exception
            MsgBox("Selfil_Criteria_Break_Out rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Applies comparison code 1 to 6 (=, &lt;&gt;, &gt;, &lt;, &gt;=, &lt;=) from character 3 of
    ''' the block to the equal and greater flags of one field-against-value comparison; code 4
    ''' (&lt;), for example, fails when the field is equal or greater. It sets
    ''' passes_selfil_criteria to False and never to True, and an unknown code fails.
    ''' </summary>
    Public Sub Selfil_Criteria_Compare_Results(ByRef current_search_info As Object, ByRef equal_condition As Object, ByRef greater_than_condition As Object)
        Try
            Select Case Asc(Mid(current_search_info, 3, 1))
                Case 1  '=
                    If equal_condition = False Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case 2  '<>
                    If equal_condition = True Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case 3  '>
                    If greater_than_condition = False Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case 4  '<
                    If equal_condition = True Or greater_than_condition = True Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case 5  '>=
                    If equal_condition = False And greater_than_condition = False Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case 6  '<=
                    If greater_than_condition = True Then
                        passes_selfil_criteria = False
                        Exit Sub
                    End If
                Case Else
                    passes_selfil_criteria = False
            End Select

        Catch ex As System.Exception
            MsgBox("Selfil_Criteria_Compare_Results rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the binary card file m020tbl1 &amp; z_ver &amp; z_user from the data folder. Layout:
    ''' 16 skipped bytes, eight key item bytes, eight key length bytes, eight key attribute bytes,
    ''' one total-type byte and 7 skipped bytes, 48 bytes in all; then nine 16-byte table entries,
    ''' each a two-byte record length, 10 skipped bytes and a 4-character table name, so reading
    ''' ends at byte 192. A missing file shows a message and leaves data_path as Nothing, which the
    ''' caller then gives to Gl_DB.Path.
    ''' </summary>
    Public Sub Process_NC_Data()
        Dim k As Integer
        Try
            data_path = z_data_path
            If data_path.EndsWith("\") Then
            Else
                data_path = data_path & "\"
            End If

            Dim univers_cardfile As String
            Dim whole_path_cardfile As String
            univers_cardfile = m020tbl1 & z_ver & z_user
            whole_path_cardfile = data_path & univers_cardfile
            If File.Exists(whole_path_cardfile) Then
            Else
                MsgBox("NC file " & Chr(13) & _
                       Chr(34) & whole_path_cardfile & Chr(34) & Chr(13) & _
                       " doesnt exist.  ABORTING")
                data_path = Nothing
                Exit Sub
            End If

            FileOpen(9, whole_path_cardfile, OpenMode.Binary)
            Dim Temp_String As String
            ' FileGet fills a String with as many characters as it already holds, so the Space(n)
            ' assignments set how many bytes are read or skipped.
            Temp_String = Space(16)
            FileGet(9, Temp_String, , False)
            For k = 1 To 8
                FileGet(9, b_univers_base_keyitem(k))
            Next
            For k = 1 To 8
                FileGet(9, b_univers_base_keylen(k))
            Next
            For k = 1 To 8
                FileGet(9, b_univers_base_keyattr(k))
            Next
            FileGet(9, b_univers_tot_typ)
            Temp_String = Space(7)
            FileGet(9, Temp_String, , False)

            For k = 1 To 9
                FileGet(9, b_univers_table_len(k))
                Temp_String = Space(10)
                FileGet(9, Temp_String, , False)
                b_univers_table(k) = Space(4)
                FileGet(9, b_univers_table(k), , False)
            Next
            FileClose(9)

        Catch ex As System.Exception
            MsgBox("Process_NC_Data rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last assigned number, kept as three bytes, most significant first, at bytes 45
    ''' to 47 of the system parameter file, the bytes Determine_Security reads into sys_par_100(12,
    ''' 1 to 3). They are reversed and padded with Chr(0) for Convert_String_to_True_Integer: stored
    ''' Chr(0) &amp; Chr(1) &amp; Chr(44) becomes Chr(44) &amp; Chr(1) &amp; Chr(0) &amp; Chr(0),
    ''' which is 300. On failure it returns the text "Error as Exception".
    ''' </summary>
    Public Function Get_Last_PPN()
        Const Rtn_Name As String = "Get_Last_PPN rtn "
        Dim get_ppn_string As String, get_ppn_integer As Integer
        Try
            FileOpen(9, z_data_path & sysparfile & z_ver & z_user, OpenMode.Binary)
            Seek(9, 45)
            get_ppn_string = Space(3)
            FileGet(9, get_ppn_string, , False)
            FileClose(9)
            Dim get_ppn_string_temp As String
            get_ppn_string_temp = Mid(get_ppn_string, 3, 1)
            get_ppn_string_temp = get_ppn_string_temp & Mid(get_ppn_string, 2, 1)
            get_ppn_string_temp = get_ppn_string_temp & Mid(get_ppn_string, 1, 1)
            get_ppn_string_temp = get_ppn_string_temp & Chr(0)
            get_ppn_integer = CInt(Convert_String_to_True_Integer(get_ppn_string_temp))
            Get_Last_PPN = get_ppn_integer
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Get_Last_PPN = "Error as Exception"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Stores last_ppn in the same three bytes, most significant first, so Get_Last_PPN reads it
    ''' back; the highest byte of the integer is not written, so the round trip holds for 0 to
    ''' 16777215.
    ''' </summary>
    Public Sub Update_Last_PPN(ByVal last_ppn)
        Const Rtn_Name As String = "Update_Last_PPN rtn "
        Dim update_ppn_string, update_ppn_string_temp As String
        Try
            update_ppn_string = Convert_True_Integer_to_String(last_ppn)
            update_ppn_string_temp = Mid(update_ppn_string, 3, 1)
            update_ppn_string_temp = update_ppn_string_temp & Mid(update_ppn_string, 2, 1)
            update_ppn_string_temp = update_ppn_string_temp & Mid(update_ppn_string, 1, 1)
            FileOpen(9, z_data_path & sysparfile & z_ver & z_user, OpenMode.Binary)
            Seek(9, 45)
            FilePut(9, update_ppn_string_temp, , False)
            FileClose(9)
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads a second three-byte number the same way from bytes 41 to 43 of the system parameter
    ''' file, the bytes held in sys_par_100(11, 1 to 3).
    ''' </summary>
    Public Function Get_Max_PPN()
        Const Rtn_Name As String = "Get_Max_PPN rtn "
        Dim get_ppn_string As String, get_ppn_integer As Integer
        Try
            FileOpen(9, z_data_path & sysparfile & z_ver & z_user, OpenMode.Binary)
            Seek(9, 41)
            get_ppn_string = Space(3)
            FileGet(9, get_ppn_string, , False)
            FileClose(9)
            Dim get_ppn_string_temp As String
            get_ppn_string_temp = Mid(get_ppn_string, 3, 1)
            get_ppn_string_temp = get_ppn_string_temp & Mid(get_ppn_string, 2, 1)
            get_ppn_string_temp = get_ppn_string_temp & Mid(get_ppn_string, 1, 1)
            get_ppn_string_temp = get_ppn_string_temp & Chr(0)
            get_ppn_integer = CInt(Convert_String_to_True_Integer(get_ppn_string_temp))
            Get_Max_PPN = get_ppn_integer
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Get_Max_PPN = "Error as Exception"
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Copies string_in, replacing each character equal to from_char with to_char, or dropping it
    ''' when to_char is Chr(0): ("A-B-C", "-", Chr(0)) gives "ABC" and ("A-B-C", "-", "+") gives
    ''' "A+B+C". from_char is compared with one character at a time, so a longer from_char never
    ''' matches. An empty input returns Nothing.
    ''' </summary>
    Public Function Replace_String(ByVal string_in, ByVal from_char, ByVal to_char)
        Const Rtn_Name As String = "Replace_String rtn "
        Dim k, string_length As Integer, string_out As String
        Try
            string_out = Nothing
            string_length = Len(string_in)
            For k = 1 To string_length
                If Mid(string_in, k, 1) = from_char Then
                    If to_char = Chr(0) Then
                        GoTo drop_char
                    Else
                        string_out = string_out & to_char
                        GoTo drop_char
                    End If
                End If
                string_out = string_out & Mid(string_in, k, 1)
drop_char:
            Next
            Replace_String = string_out
        Catch ex As System.Exception
            calling_prog = Get_Calling_Program()
            MsgBox(Rtn_Name & "failed: " & ex.ToString & Chr(13) & _
           "Calling Program=" & calling_prog, MsgBoxStyle.Critical, Nothing)
            Replace_String = "Error as Exception"
            Exit Function
        End Try
    End Function

End Class
