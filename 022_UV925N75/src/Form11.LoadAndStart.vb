' Runs a database repair pass. On load it sets card_type from the filled buffer slots, calls
' Btrieve_Close and opens a check log that the other handlers write to. Start reads the settings
' again and then runs each enabled repair step in a fixed order. Quit writes a stop marker, closes
' the log and brings Form7 back. Process_Quit uses the log writer that the load handler opens.
Option Strict Off
Option Explicit On

Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    Dim Gl_DB As New btrnet.Acc
    Dim Files_Missing(5) As Long
    Dim UpdatedSubCardCount(6) As Long
    Dim Missing(10) As Long
    Dim Deleted(10) As Long
    Dim BFileEnd(10) As Integer
    Dim PPN_Delete(50) As Long
    Dim SeriesCard(50) As Long
    Dim PPN_Key(50) As String
    Dim LBuf(9) As String
    Dim RecordCount(10) As Long
    Dim PPN2Count(10) As Long
    Dim SeriesCardCount(10) As Long
    Dim SeqNoCount(10) As Long
    Dim PPN2Item(50) As Object
    Dim PPN2Pos(50) As Object
    Dim SeriesCardItem(50) As Object
    Dim SeriesCardPos(50) As Object
    Dim max_cycle As Integer = 100
    Dim ODBC_PrintLine(50) As Object
    Dim indent As Integer = 6

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try
            Me.SetDesktopLocation(0, 0)
            For i = 1 To 9
                ' Slot i goes to card_type(i - 1). For example, slot 3 sets card_type(2) = 3.
                ' Slots with no buffer (a zero pointer) leave their entry unchanged.
                If Form1.rtn.BFCB(i).GetHashCode <> 0 Then
                    Form1.rtn.card_type(i - 1) = CByte(i)
                End If
            Next i
            Form1.rtn.Btrieve_Close(0, 0)
            ' Appends to an existing log so earlier runs stay in it; otherwise the file is
            ' created.
            If My.Computer.FileSystem.FileExists(Form1.data_path & Form1.rtn.db_check_file) Then
                sw = New System.IO.StreamWriter(Form1.data_path & Form1.rtn.db_check_file, True)
            Else
                sw = New System.IO.StreamWriter(Form1.data_path & Form1.rtn.db_check_file)
            End If
            ' The blank line and start marker separate this run from earlier entries in the same
            ' log.
            sw.WriteLine("")
            sw.WriteLine("***Start Repair DB")

            Call Get_Ini_Values()
            ' If start_abort is set after the settings read, the form quits at once and writes the
            ' stop marker to the log it just opened.
            If start_abort Then
                Process_Quit()
                Exit Sub
            End If
            ' This is only reached when loading gets this far. Button_Start_Click returns at once
            ' while SectionBusy is True.
            SectionBusy = False
        Catch ex As Exception
            MsgBox("Form11 Load rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim i As Integer = 1
        Try
            Call Process_Quit()
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Process_Quit()
        Try
            sw.WriteLine("***Stop Repair DB")
            sw.WriteLine("")
            sw.Flush()
            sw.Close()
            Form7.SetDesktopLocation(0, 0)
            Form7.Visible = True
            Form7.Activate()
            ' The Visible check matters because Process_Quit can run from the load handler, before
            ' the form is shown.
            If Me.Visible Then Me.Close()
        Catch ex As Exception
            MsgBox("Process_Quit rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Try
            If SectionBusy Then
                Exit Sub
            End If
            ' Start is disabled here and is not enabled again in this handler.
            Button_Start.Enabled = False
            Doing_Delete = False
            fatal_error_msg = False

            ' Settings are read again on each Start, and an abort quits just as it does on load.
            Call Get_Ini_Values()
            If start_abort Then
                Call Process_Quit()
                Exit Sub
            End If
            ' Steps run in this order, each only if its button is enabled, so the buttons choose
            ' which steps run.
            If Button_Do1.Enabled Then
                Call Update_Last_PPN()
            End If
            If Button_Do2.Enabled Then
                Call Update_Sub_Card_Counts()
            End If
            If Button_Do3.Enabled Then
                Call Create_Missing_Cards()
            End If
            If Button_Do4.Enabled Then
                Call Delete_Ghost_Records()
            End If
            If Button_Do5.Enabled Then
                Call ODBC_Keys()
            End If
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
