' Runs a database check from a form and writes a fixed-layout report. The Start handler reads item
' numbers from the system ini file and archives any previous report by appending it to
' DbCheckArchive.log. It then opens a new report through the shared writer sw, which Get_Top_Half
' and Get_Bottom_Half write into before the handler appends the summary counters and closes it.
' The counter arrays and PPN fields are form-level state that is read when that summary is
' written, and Quit or a failed ini read hands control back to Form7 and closes this form.
Option Strict Off
Option Explicit On

Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    Friend WithEvents Lbl_InvalidRecordAddr1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN10 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN9 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_WrongPPN1 As System.Windows.Forms.Label

    Public temp_selfil_line As String
    Public b_max_base_rcds As Integer
    Public u011_key_nr As Short
    Dim Gl_DB As btrnet.Acc = New btrnet.Acc
    Public which_card As Short
    Public which_factor As Integer
    Dim start_abort As Boolean
    Dim PPNItem As Integer
    Dim MaxSubCardItem As Integer
    Dim MaxLandCardItem As Integer
    Dim MaxResBldgCardItem As Integer
    Dim MaxResObyCardItem As Integer
    Dim MaxComBldgCardItem As Integer
    Dim MaxComObyCardItem As Integer
    Dim LCIItem As Integer
    Dim LastPPNUsed As Long
    Dim MaxPPN As Long
    Dim temp_export_field As String
    Dim ResParcel As Long
    Dim ComParcel As Long
    ''' <summary>
    ''' The report prints element 1 in the last (MaxSub) column and elements 2 to 6 in the Land
    ''' through ComOby columns, so element 0 is never printed.
    ''' </summary>
    Dim InvalidSubCardCount(6) As Long
    ''' <summary>
    ''' Each of these three arrays holds elements 0 to 10, and the report prints elements 1 to 10
    ''' under card columns 1 to 10+, so element 0 never appears.
    ''' </summary>
    Dim RecordNotFound(10) As Long
    Dim InvalidRecordAddr(10) As Long
    Dim WrongPPN(10) As Long
    Dim InvalidLCI As Long
    Dim StartPPN As Long
    Dim EndPPN As Long
    Dim LCI As String
    Dim PPN As String
    Dim max_cycle As Integer = 100
    ''' <summary>
    ''' Button_Start_Click opens this writer and closes it at the end, and Get_Top_Half writes into
    ''' it, so that method must run only after the writer has been created.
    ''' </summary>
    Dim sw As System.IO.StreamWriter
    ''' <summary>
    ''' Every body line of the report starts with this many spaces through Space(indent).
    ''' </summary>
    Dim indent As Integer = 6

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form8_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Pins the form to the top-left corner of the desktop, the same spot Process_Quit
            ' gives Form7.
            Me.SetDesktopLocation(0, 0)
        Catch ex As Exception
            MsgBox("Form8 Load rtn failed: " & ex.ToString)
            Exit Sub
        End Try
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim a As Integer = 1

        Try
            Call Process_Quit()
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Shared exit path for the Quit button and for an aborted start. Form7 is repositioned, shown
    ''' and focused before this form closes, so the user lands back on Form7, and the Visible check
    ''' skips Close when this form is already hidden.
    ''' </summary>
    Public Sub Process_Quit()
        Try
            Form7.SetDesktopLocation(0, 0)
            Form7.Visible = True
            Form7.Activate()
            If Me.Visible Then Me.Close()

        Catch ex As Exception
            MsgBox("Process_Quit rtn failed: " & ex.ToString)
            Exit Sub
        End Try
    End Sub


    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Dim archive_file As String = "DbCheckArchive.log"
        Try
            ' The same text is copied into the report header below, so the label and the report
            ' show one start time.
            Lbl_Start.Text = Now
            Call Get_Ini_Values()
            ' A missing ini item aborts before the button is disabled, the check flag is set or
            ' any file is touched, so the previous report stays where it is.
            If start_abort Then
                Call Process_Quit()
                Exit Sub
            End If
            Button_Start.Enabled = False
            Form1.DbCheckFlag = True

            ' An existing report is appended, after a separator line carrying the current time, to
            ' DbCheckArchive.log in the same data folder and then deleted, so each run starts a
            ' fresh report while earlier runs accumulate in the archive.
            If (System.IO.File.Exists(Form1.data_path & Form1.rtn.db_check_file)) Then
                Dim header As String = "===== The following section was added " & Now() & " =====" & System.Environment.NewLine
                System.IO.File.AppendAllText(Form1.data_path & archive_file, header)
                ' The reader and the archive writer are both closed before Delete, which needs the
                ' report file released.
                Dim sr As New System.IO.StreamReader(Form1.data_path & Form1.rtn.db_check_file)
                Dim sw1 As New System.IO.StreamWriter(Form1.data_path & archive_file, True)
                Dim in_line As String = sr.ReadLine()
                Do While in_line IsNot Nothing
                    sw1.WriteLine(in_line)
                    in_line = sr.ReadLine()
                Loop
                sr.Close()
                sw1.Close()
                System.IO.File.Delete(Form1.data_path & Form1.rtn.db_check_file)
            End If

            ' Opened without the append flag, so the report file is created new for this run.
            sw = New System.IO.StreamWriter(Form1.data_path & Form1.rtn.db_check_file)
            sw.WriteLine("***Start DBCheck")
            sw.WriteLine(Space(indent) & "Start Time = " & Lbl_Start.Text)

            ' The top half runs first because it writes the PPN lines into the report and resets
            ' the progress labels before the bottom half.
            Call Get_Top_Half()
            Call Get_Bottom_Half()
            Lbl_Finish.Text = Now

            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "Residential Parcels = " & ResParcel)
            sw.WriteLine(Space(indent) & " Commercial Parcels = " & ComParcel)
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "                     Land  ResBldg   ResOby  ComBldg   ComOby   MaxSub")
            sw.WriteLine(Space(indent) & "                    -----  -------   ------  -------   ------   ------")
            ' Columns are printed in the order 2, 3, 4, 5, 6, 1 to match the header above. Each
            ' value is formatted with ####0 and right-aligned to five characters by RSet, e.g. 42
            ' becomes three spaces then 42, while a value longer than five characters keeps only
            ' its leftmost five.
            sw.WriteLine(Space(indent) & "Invalid Card Counts " & RSet(Format(InvalidSubCardCount(2), "####0"), 5) & Space(4) & RSet(Format(InvalidSubCardCount(3), "####0"), 5) _
                       & Space(4) & RSet(Format(InvalidSubCardCount(4), "####0"), 5) & Space(4) & RSet(Format(InvalidSubCardCount(5), "####0"), 5) _
                       & Space(4) & RSet(Format(InvalidSubCardCount(6), "####0"), 5) & Space(4) & RSet(Format(InvalidSubCardCount(1), "####0"), 5))
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "Invalid LCI         " & RSet(Format(InvalidLCI, "####0"), 5))
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "                    -------------------------- CARD ---------------------------")
            sw.WriteLine(Space(indent) & "                      1     2     3     4     5     6     7     8     9    10+")
            sw.WriteLine(Space(indent) & "                    ----- ----- ----- ----- ----- ----- ----- ----- ----- -----")
            ' Ten five-character columns separated by one space line up under the CARD header,
            ' with the last column labelled 10+.
            sw.WriteLine(Space(indent) & "Record Not Found    " & RSet(Format(RecordNotFound(1), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(2), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(3), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(4), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(5), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(6), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(7), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(8), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(9), "####0"), 5) _
                       & Space(1) & RSet(Format(RecordNotFound(10), "####0"), 5))
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "Invalid Record Addr " & RSet(Format(InvalidRecordAddr(1), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(2), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(3), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(4), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(5), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(6), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(7), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(8), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(9), "####0"), 5) _
                       & Space(1) & RSet(Format(InvalidRecordAddr(10), "####0"), 5))
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "Wrong PPN           " & RSet(Format(WrongPPN(1), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(2), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(3), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(4), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(5), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(6), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(7), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(8), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(9), "####0"), 5) _
                       & Space(1) & RSet(Format(WrongPPN(10), "####0"), 5))
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "Stop Time = " & Lbl_Finish.Text)
            sw.WriteLine("***Stop DBCheck")
            sw.WriteLine("")

            ' Closing flushes everything written to the report file.
            sw.Close()

        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Reads item numbers from the CARD_1 section of the system ini file in the folder given by
    ''' Form1.rtn.z_exe_path, and sets start_abort when a required one is missing. A zero result
    ''' counts as not found: PPN alone falls back to item 1, while the six card maxima and LCI each
    ''' raise a message. Every item is checked before returning, so the user sees all missing names
    ''' in one run.
    ''' </summary>
    Sub Get_Ini_Values()
        Dim system_def_path As String
        Dim system_def_file As String
        Dim ini_file_path As String

        Try
            start_abort = False

            system_def_path = Form1.rtn.z_exe_path
            ' Adds a trailing backslash only when the folder name lacks one, so the ini file name
            ' can be joined directly.
            If system_def_path.EndsWith("\") Then
            Else
                system_def_path = system_def_path & "\"
            End If

            system_def_file = Form1.rtn.system_ini

            ini_file_path = system_def_path & system_def_file

            PPNItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "PPN")
            If PPNItem = 0 Then
                PPNItem = 1
            End If
            MaxSubCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_SUB_CARD")
            If MaxSubCardItem = 0 Then
                MsgBox("MAX SUB CARD item number not found in system initialization file")
                start_abort = True
            End If
            MaxLandCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_LAND_CARD")
            If MaxLandCardItem = 0 Then
                MsgBox("MAX LAND item number not found in system initialization file")
                start_abort = True
            End If
            MaxResBldgCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_RES_CARD")
            If MaxResBldgCardItem = 0 Then
                MsgBox("MAX RES BLDG item number not found in system initialization file")
                start_abort = True
            End If
            MaxResObyCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_OBY_CARD")
            If MaxResObyCardItem = 0 Then
                MsgBox("MAX RES OBY item number not found in system initialization file")
                start_abort = True
            End If
            MaxComBldgCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_CBLD_CARD")
            If MaxComBldgCardItem = 0 Then
                MsgBox("MAX COM BLDG item number not found in system initialization file")
                start_abort = True
            End If
            MaxComObyCardItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "MAX_COBY_CARD")
            If MaxComObyCardItem = 0 Then
                MsgBox("MAX COM OBY item number not found in system initialization file")
                start_abort = True
            End If
            LCIItem = Form1.rtn.GetIniFileParm(ini_file_path, "CARD_1", "LCI")
            If LCIItem = 0 Then
                MsgBox("LCI item number not found in system initialization file")
                start_abort = True
            End If


        Catch ex As Exception
            MsgBox("Get_Ini_Values rtn failed: " & ex.ToString)
            ' An exception also aborts the start, since the item numbers may be only partly set.
            start_abort = True
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Fills the PPN summary labels and writes them to the open report. Get_First and Get_Last are
    ''' called with key 1, card 1 and factor 1 and read back through temp_export_field, whose value
    ''' is shown as the first and last PPN used and stored in StartPPN and EndPPN.
    ''' </summary>
    Sub Get_Top_Half()
        Try
            MaxPPN = Form1.rtn.Get_Max_PPN
            Lbl_Max_PPN.Text = MaxPPN
            LastPPNUsed = Form1.rtn.Get_Last_PPN
            ' With Option Strict Off, the string from CStr is turned back into a number before 1
            ' is added, so a last PPN of 500 shows as 501.
            Lbl_Next_PPN.Text = CStr(LastPPNUsed) + 1

            u011_key_nr = 1
            ' Fills the shared 305-character line with null characters before the Get_First call.
            temp_selfil_line = StrDup(305, Chr(0))
            which_card = 1
            which_factor = 1

            Call Get_First()
            Lbl_First_PPN_Used.Text = temp_export_field
            ' Implicit conversion from the text in temp_export_field; text that is not a number
            ' throws and ends in the catch below.
            StartPPN = temp_export_field
            Lbl_Max_Base_Rcds.Text = b_max_base_rcds


            ' Card and factor are set again so Get_Last starts from the same settings as
            ' Get_First, whatever that call left in them.
            which_card = 1
            which_factor = 1
            Call Get_Last()
            Lbl_Last_PPN_Used.Text = temp_export_field

            sw.WriteLine(Space(indent) & "First PPN Used = " & Lbl_First_PPN_Used.Text)
            sw.WriteLine(Space(indent) & " Last PPN Used = " & Lbl_Last_PPN_Used.Text)
            sw.WriteLine(Space(indent) & "      Next PPN = " & Lbl_Next_PPN.Text)
            sw.WriteLine(Space(indent) & "       Max PPN = " & Lbl_Max_PPN.Text)
            EndPPN = temp_export_field
            ' The progress and parcel labels start at zero before Button_Start_Click goes on to
            ' Get_Bottom_Half. An exception in this method is only shown in a message, and the
            ' Start handler still continues.
            Lbl_Processing_PPN.Text = "0"
            Lbl_Res_Parcels.Text = "0"
            Lbl_Com_Parcels.Text = "0"

        Catch ex As Exception
            MsgBox("Get_Top_Half rtn failed: " & ex.ToString)
            Exit Sub
        End Try

    End Sub
End Class
