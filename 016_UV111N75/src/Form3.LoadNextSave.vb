' Runs a record form that shows entries one at a time and lets the user fetch the next, save or
' quit. On load it copies Form1's chosen selection line and writes the low and high key values,
' find number and key number into fixed positions of that copy. It then reads per-card key
' settings from the system ini file and fills a panel for each non-empty row of Form2's table.
' Next and Quit ask before discarding edits flagged by something_changed, and Save and Next both
' stop while flash_error is set. Save sends the patched line to Btrieve_Update, and Quit calls
' Btrieve_Close only when Abort and EOFile are both zero, then hands control back to Form1.
Imports System
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports btrnet

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Dim Gl_DB As New Acc

    'ADDED FOR USE OF TWO SEQUENCED CARDS 


    Dim Panel1_Label1, Panel1_Label2, Panel1_Label3, Panel1_Label4, Panel1_Label5, Panel1_Label6, Panel1_Label7 As New Label
    Dim Panel1_Label8, Panel1_Label9, Panel1_Label10, Panel1_Label11, Panel1_Label12, Panel1_Label13, Panel1_Label14 As New Label
    Dim Panel1_Label15, Panel1_Label16, Panel1_Label17, Panel1_Label18, Panel1_Label19, Panel1_Label20, Panel1_Label21 As New Label
    Dim Panel1_Label22, Panel1_Label23, Panel1_Label24, Panel1_Label25, Panel1_Label26, Panel1_Label27, Panel1_Label28 As New Label
    Dim Panel1_Label29, Panel1_Label30, Panel1_Label31, Panel1_Label32, Panel1_Label33, Panel1_Label34, Panel1_Label35 As New Label
    Dim Panel1_Label36, Panel1_Label37, Panel1_Label38 As New Label

    ''' <summary>
    ''' One slot per card, CARD_1 to CARD_9 in the ini file. Each holds a 1-based field number read
    ''' by Setup_Keys, and zero means that card has no such setting.
    ''' </summary>
    Public ppn_2(8) As Byte
    Public series_card(8) As Byte
    Public sequence_number(8) As Byte


#Region " Windows Form Designer "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Thirty-eight text boxes, the same count as the 1 to 38 range that Form3_Load walks over
    ''' Form2.ud.
    ''' </summary>
    Friend WithEvents Panel1_Textbox1 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox2 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox3 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox4 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox5 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox6 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox7 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox8 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox9 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox10 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox11 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox12 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox13 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox14 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox15 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox16 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox17 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox18 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox19 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox20 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox21 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox22 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox23 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox24 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox25 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox26 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox27 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox28 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox29 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox30 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox31 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox32 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox33 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox34 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox35 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox36 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox37 As New System.Windows.Forms.TextBox
    Friend WithEvents Panel1_Textbox38 As New System.Windows.Forms.TextBox
#End Region

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.SetDesktopLocation(0, 0)
            ' Each load starts with no pending edits, because Quit and Next consult this flag
            ' before discarding changes.
            something_changed = False
            Form1.Validate_Using_Cards()

            ' Strings are immutable, so the Mid patches below change only this copy and not
            ' Form1's stored line.
            temp_selfil_line = Form1.selfil_line(u011_current_selfil)

            If u011_chain_selfil = -1 Then
                ' With u011_chain_selfil at -1 there is no chained line to fetch. The variable
                ' then holds 305 Chr(0) characters rather than indexing selfil_line with -1.
                temp_chain_selfil_line = StrDup(305, Chr(0))
            Else
                temp_chain_selfil_line = Form1.selfil_line(u011_chain_selfil)
            End If

            ' The Mid statement overwrites without changing length. Characters 45 to 74 take the
            ' low value and 75 to 104 the high value. A 10-character low value replaces only 45 to
            ' 54 and leaves 55 to 74 as they were.
            Mid(temp_selfil_line, 45, 30) = u011_low_value
            Mid(temp_selfil_line, 75, 30) = u011_high_value
            ' Two-byte fields at 301-302 and 43-44 take the find number and the key number. This
            ' is the same line that Save later passes to Btrieve_Update.
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(u011_find_nr)        'select on find_nr if present        
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(u011_key_nr)         'pick up the key from the selfil

            Setup_Keys()

            Form2.Load_Table()

            ' The counter is a field on Form2 rather than a local, so its value is visible to
            ' other code while Populate_Panel runs. Rows whose card type is 0 get no panel.
            For Form2.ud = 1 To 38
                If Form2.ud_card_type(Form2.ud) <> 0 Then
                    Populate_Panel()
                End If
            Next Form2.ud


            Me.Label1.Text = Form2.ud_heading1
            Me.Label2.Text = Form2.ud_heading2

            ' Captions come from field positions 0, 1, 2, 18, 25, 30, 37 and 68 of the first row
            ' of nf_name, converted to proper case.
            Me.Label3.Text = StrConv(Form1.nf_name(0, 0), VbStrConv.ProperCase)
            Me.Label4.Text = StrConv(Form1.nf_name(0, 1), VbStrConv.ProperCase)
            Me.Label5.Text = StrConv(Form1.nf_name(0, 2), VbStrConv.ProperCase)
            Me.Label6.Text = StrConv(Form1.nf_name(0, 18), VbStrConv.ProperCase)
            Me.Label7.Text = StrConv(Form1.nf_name(0, 25), VbStrConv.ProperCase)
            Me.Label8.Text = StrConv(Form1.nf_name(0, 30), VbStrConv.ProperCase)
            Me.Label9.Text = StrConv(Form1.nf_name(0, 37), VbStrConv.ProperCase)
            Me.Label10.Text = StrConv(Form1.nf_name(0, 68), VbStrConv.ProperCase)

            ' This is reset only after every step above has completed without throwing.
            first_get_next = False

        Catch ex As Exception
            MsgBox("Form3_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the three arrays from the PPN_2, SERIES_CARD and SEQUENCE_NUMBER entries of each card
    ''' section. Each nonzero value is checked against Form1.nf_type for that card at index value
    ''' minus 1: PPN_2 must find type 9, the other two type 2. The first mismatch returns at once,
    ''' so every later entry stays zero. For example, a bad PPN_2 on CARD_3 leaves ppn_2 for CARD_4
    ''' to CARD_9, and all of series_card and sequence_number, at 0.
    ''' </summary>
    Private Sub Setup_Keys()
        Try

            Dim i_line As Integer
            Dim x As Byte

            ' Zeroing first means an early return leaves unread cards at 0 rather than values from
            ' an earlier load.
            For i_line = 0 To 8
                ppn_2(i_line) = 0
                series_card(i_line) = 0
                sequence_number(i_line) = 0
            Next i_line

            For i_line = 0 To 8
                x = Form1.rtn.GetIniFileParm(Form1.rtn.z_exe_path & Form1.rtn.system_ini, "CARD_" & Format(i_line + 1, "0"), "PPN_2")
                If x <> 0 Then
                    ppn_2(i_line) = x
                    'IS THIS THE KEY NEEDED FOR THE NF SEQUENCING CARD?
                    If Form1.nf_type(i_line, x - 1) <> 9 Then
                        Exit Sub
                    End If
                End If
            Next

            For i_line = 0 To 8
                x = Form1.rtn.GetIniFileParm(Form1.rtn.z_exe_path & Form1.rtn.system_ini, "CARD_" & Format(i_line + 1, "0"), "SERIES_CARD")
                If x <> 0 Then
                    series_card(i_line) = x
                    'IS THIS THE KEY NEEDED FOR THE NF SEQUENCING CARD?
                    If Form1.nf_type(i_line, x - 1) <> 2 Then
                        Exit Sub
                    End If
                End If
            Next

            For i_line = 0 To 8
                x = Form1.rtn.GetIniFileParm(Form1.rtn.z_exe_path & Form1.rtn.system_ini, "CARD_" & Format(i_line + 1, "0"), "SEQUENCE_NUMBER")
                If x <> 0 Then
                    sequence_number(i_line) = x
                    'IS THIS THE KEY NEEDED FOR THE NF SEQUENCING CARD?
                    If Form1.nf_type(i_line, x - 1) <> 2 Then
                        Exit Sub
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("Form3_Setup_Keys rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The prompt appears only when Save is visible and something_changed is set. Answering No
    ''' leaves the form open with the edits intact.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            Dim response As MsgBoxResult
            'We are here in this source that means that the use is asking for quit
            If Button_Save.Visible = True Then
                If something_changed = True Then
                    response = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Quit without Saving?")
                    If response = MsgBoxResult.No Then
                        MsgBox("Now you can click Save and then Quit")
                        Exit Sub
                    Else
                        MsgBox("All changes lost")
                    End If
                End If
            End If

            ' Brings Form1 back with its list refilled and the entry stored in return_ul
            ' reselected.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()
            Form1.ListBox1.SelectedIndex = Form1.return_ul

            ' The file is closed only when neither Abort nor EOFile is set.
            If Abort = 0 And EOFile = 0 Then
                Form1.rtn.Btrieve_Close(Abort, EOFile)
            End If

            Me.Visible = False
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Returns at once when the button is disabled, which it is for as long as the fetch below is
    ''' in progress.
    ''' </summary>
    Private Sub Button_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Next.Click
        Try
            If Button_Next.Enabled = False Then
                Exit Sub
            End If

            'if something changed we will not click NEXT, but suggest the user to SAVE before
            If Button_Save.Visible = True Then
                If something_changed = True Then
                    Dim Response As MsgBoxResult
                    Response = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Next without Saving?")
                    If Response = MsgBoxResult.No Then
                        MsgBox("Now you can click Save and then Next")
                        Exit Sub
                    Else
                        MsgBox("All changes lost")
                        ' Accepting the loss clears the flag, so the fetched record starts with no
                        ' pending edits.
                        something_changed = False
                    End If
                End If
            End If

            ' Once EOFile is nonzero, no further fetch is attempted from this form.
            If EOFile <> 0 Then
                MsgBox("You have already reached end of file")
                Exit Sub
            End If

            If flash_error Then
                Exit Sub
            End If

            ' b_series_card is set to 1 before every fetch.
            b_series_card = 1
            ' Both buttons stay disabled across Process_Get and the DoEvents that follows. Clicks
            ' handled during DoEvents therefore meet the Enabled check at the top of this method.
            Button_Next.Enabled = False
            Button_Save.Enabled = False
            Process_Get()
            My.Application.DoEvents()
            Button_Next.Enabled = True
            Button_Save.Enabled = True
        Catch ex As Exception
            MsgBox("Button_Next_Click rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Three guards run before writing: the rights check, flash_error, and the update flag in the
    ''' selection line. Only the low four bits of the rights are compared. A user_rw of 35 gives 3
    ''' and a required 20 gives 4, so 3 &lt; 4 cancels the save. And evaluates both sides even when
    ''' security is off.
    ''' </summary>
    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        Try
            Dim UV_Flag As Byte
            'If the user has insufficient rights then he cannot DELETE (on any file), nor can he delete a line on a list that is AddDel
            'nor can he ADD an entry to a list that is addonly or addel.

            If Form1.rtn.security_is_on And
                Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(24, 2) Mod 16 Then
                MsgBox("You have insufficient rights." & Chr(13) & "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                Exit Sub
            End If

            If flash_error = True Then
                Exit Sub
            End If

            'CANT UPDATE A READ ONLY

            UV_Flag = Asc(Mid(temp_selfil_line, 303, 1))
            ' Character 303 of the line, just after the find number at 301-302, holds the update
            ' flag. A zero byte there refuses the save.
            If UV_Flag = 0 Then
                MsgBox("You are attempting a Save with a Read/Only Selfil." & Chr(13) & "Try using another Selfil.  Save not successful.")
                Exit Sub
            End If

            ' Uses the key number and low value that Form3_Load patched into the line.
            ' something_changed is cleared only after this call returns without throwing.
            Form1.rtn.Btrieve_Update(Abort, EOFile, u011_key_nr, u011_low_value, temp_selfil_line, 1, b_series_card_present)
            MsgBox(Form1.display_program_name & " Saved")

            something_changed = False

        Catch ex As Exception
            MsgBox("Button_Save_Click rtn failed: " & ex.ToString)
        End Try

    End Sub
End Class
