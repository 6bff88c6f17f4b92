Option Explicit On

Partial Public Class Form4      'this file contains most of the General Subs and Functions for this Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chr(12) is the form feed character.
    ''' </summary>
    Dim FORMFEED As Char = Chr(12)     'vbFormFeed   'Use this character to feed the lines to the next page.

    Dim progress_bar_max_set As Boolean = False    'This flag is set so we won't set the Progress Bar max value more than once everytime this Form comes up, because this causes both a LOT of processing time that is not necessary, and it causes the Progress Bar to lose its current setting, which will look bad - the Progress Bar will start all over from the beginning when we come back to the progress display page. ALSO, the Progress Bar, after we leave this Form, comes back to this Form, so we can just reset this flag and tell the Calc_Setup the Progress Bars current value, so we can start back, using the current units as the start point - the Progress bar does not have to start again from 1 and repeat the previous percent for that percent - waste of processing time.

    Public Sub New()
        InitializeComponent()
        Try
        Catch ex As Exception
            MsgBox("Form1 New rtn failed: " & ex.ToString)
        End Try
    End Sub

#Region "Print Screen ------------------------------------------------------------------------------------------------------------"
    Dim file_ready As Boolean = False       'flag indicating that the file is open and ready for flushing
    Dim file_id_ext As Short = 0       'we want the most recent value just before the Save Comm command is sent to the Comm Module, and then add 2 to the value which will be assigned to this variable. Allowing numbers from 0 to 32765.
    Private Sub Button_Start_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Start.MouseDown
        Try
            ' Only the right button previews. A left press reaches the Click handler, which clears
            ' the flag, so doing_preview never carries over from the previous press.
            If e.Button = MouseButtons.Right Then
                doing_preview = True
                Process_Start_Button()
            End If
        Catch ex As Exception
            MsgBox("Button_Start_MouseDown rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub Button_Start_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Try
            doing_preview = False
            Process_Start_Button()
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
    Dim disp_line(24) As String      'the 25 lines which represent each line on the screen 1-25
    Dim what_page_am_i_on As Short = 1    'need to reset this value at the beginning of each report or as we chain to the new Selfil
    Dim do_i_print_this_page As Boolean = True

#End Region      '-------------------------------------------------------------------------------------------------------------- Print-the-screen Variables and Sub

#Region "Process the Browse for UPFW -----------------------------------------------------------------------------------------"
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            'Merely hide this form, then show the Form1 again, And refresh the Form1 List Box display
            Form1.SetDesktopLocation(0, 0)
            ' Form1 is shown and refreshed before this form hides, so there is always a visible
            ' window when this one closes.
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()

            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Populate Selfil Info ------------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Indexes 0 to 999 give room for 1000 selfil lines.
    ''' </summary>
    Dim selfil_line(999) As String
    Dim selfil_card_type(4) As Byte
    Dim selfil_set_nr(12) As Byte
    Dim selfil_card_nr(12) As Byte    'must handle 13 cards, since the first item stored in the selfils access key can be 13 for LOTS
    Dim selfil_srch_card_type(4) As Byte
    Dim selfil_srch_item_nr(4), selfil_srch_condition(4), selfil_srch_relation(4) As Byte
    Dim selfil_srch_string(4) As String
    Dim disp_selfil_srch_line(4) As String

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetDesktopLocation(0, 0)
            Form1.univers_index_in_use_flag = False 'since we come from Form1, this should always work, unless the user has selected EXIT from Form3, which sets this flag events do not change the flag - when no Univers Index path & file are currently in use.

            ' Comparing a String with = Nothing is also true for an empty string, so an empty path
            ' skips the unlock as well.
            If Form1.univers_index_pathfile = Nothing Then    'Form1.Unlock_univers_Index will generate an error, so since there is nothing to unlock on the univers Index, we can just continue ().
            Else               'the user must have pressed Ctrl-L to load a new file, and we now have to remove the lock before trying to do the File lock on another index - they are both done in this common file-lock routine.
                Form1.Unlock_univers_Index()
            End If

            'Updates must have been written in Form1 rtn Unlock_univers_Index above
            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil) 'it will return back the selected selfil index, or the next empty selfil index to Form1 when it calls this Form
            ' A sample rate below 2 (0 or 1) means every record is taken, so the rate box is left
            ' empty.
            If Form1.u011_sample_rate < 2 Then rb_sample_rate_all.Checked = True : txt_sample_rate_2_32767.Text = Nothing Else rb_sample_rate_2_32767.Checked = True : txt_sample_rate_2_32767.Text = Form1.u011_sample_rate
            ' A chain value of -1 means no chaining. A line of 305 NULs then stands in for the
            ' chained selfil.
            If Form1.u011_chain_selfil = -1 Then rb_chain_to_table_none.Checked = True : txt_chain_to_table_entry.Text = Nothing : temp_chain_selfil_line = StrDup(305, Chr(0)) Else rb_chain_to_table_chain.Checked = True : txt_chain_to_table_entry.Text = Form1.u011_chain_selfil : temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)
            ' The Mid statement overwrites in place and never changes the line's length. It writes
            ' at most 30 characters, so a shorter value leaves the old characters after it
            ' untouched. Low value is 45-74, high value 75-104, find count 301-302 and key number
            ' 43-44.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value
            ' Populate_Selfil_Info reads 301 as the low byte and 302 as the high byte, so the two
            ' characters written here must come in that order.
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr)
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr)

            ' temp_selfil_line must be patched by the Mid statements above before this runs,
            ' because everything shown is read back out of that line.
            Populate_Selfil_Info()             'put the selfil_info into local variables
            ' The flag was cleared at the start of Load, so only something set during the unlock
            ' or the populate steps makes the program exit here.
            If Form1.univers_index_in_use_flag Then
                Application.Exit()             'Since the user does not want to use the current Univers Index file, Exit the program (Error or MsgBox Exit Button was selected to perform an Exit.)
                Me.Close()                     'this probably is not necessary
                Exit Sub                       'the user wants to EXIT if the Active Univers Index was not selected (SELCERR happend)
            End If

            ' Format "000" pads the index, e.g. 7 becomes "007". The first 40 characters of the
            ' record are shown as its name in proper case.
            gb_selfil_selection.Text = "Selfil Selection = " & Format(Form1.u011_current_selfil, "000") & " " & StrConv(Mid(Form1.selfil_line(Form1.u011_current_selfil), 1, 40), VbStrConv.ProperCase)
            Form2.Update_UD_Items_From_Table()                      'this routine fill use the following 4 arrays created by Form1_Load: so lets just update them again, since we might not have come through Form1_Load, depending on the which form we just came from.
            Populate_cbo_srch_card_type(1)
            Populate_cbo_srch_card_type(2)
            Populate_cbo_srch_card_type(3)
            Populate_cbo_srch_item_nr(1)
            Populate_cbo_srch_item_nr(2)
            Populate_cbo_srch_item_nr(3)
            Populate_Rest_Of_Form()

        Catch ex As Exception
            MsgBox("Form4_Load rtn failed: " & ex.ToString)
        End Try

    End Sub

    Public Sub Populate_Selfil_Info()      'This called from a number of places in this module and Module1
        Populate_gb_ct()
        Populate_gb_cn()
        Populate_lb_selfil_access_key()     'If there are 13 items in the access key, this program only shows the first 12 items. Program does handle the 13th item in the access key.

        selfil_low_value = Mid(temp_selfil_line, 45, 30)
        ' A NUL in the first character means no low bound, shown as "Low Value". Otherwise the
        ' text ends at the first NUL, e.g. "ABC" then NULs gives InStr 4 and shows "ABC". With
        ' no NUL within the 30 characters, all 30 are shown.
        If Mid(selfil_low_value, 1, 1) = Chr(0) Then txt_selfil_low_value.Text = "Low Value" Else txt_selfil_low_value.Text = Strings.Left(selfil_low_value, InStr(selfil_low_value & Chr(0), Chr(0)) - 1)
        selfil_high_value = Mid(temp_selfil_line, 75, 30)    'Display only the characters before the first NULL character found using VBs INSTR Fn
        ' Chr(255) in the first character marks an open upper bound, shown as "High Value".
        If Mid(selfil_high_value, 1, 1) = Chr(255) Then txt_selfil_high_value.Text = "High Value" Else txt_selfil_high_value.Text = Strings.Left(selfil_high_value, InStr(selfil_high_value & Chr(0), Chr(0)) - 1)

        selfil_nr_of_finds = Asc(Mid(temp_selfil_line, 301, 1))   'nr of finds LOW byte is next
        ' Worked example: bytes 16 and 2 give 16 + 2 * 256 = 528. The high byte must stay below
        ' 128 for the total to fit in a Short.
        selfil_nr_of_finds = selfil_nr_of_finds + (Asc(Mid(temp_selfil_line, 302, 1)) * 256) 'times 256 for the High Byte
        ' A find count of 0 means no limit.
        If selfil_nr_of_finds = 0 Then txt_selfil_nr_of_finds.Text = "All" Else txt_selfil_nr_of_finds.Text = selfil_nr_of_finds

        selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
        ' Any nonzero flag counts as read/write, not only 1.
        If selfil_read_write_flag = 0 Then rb_rw_read_only.Checked = True Else rb_rw_read_write.Checked = True

        Populate_selfil_srch_info()   'put the selfil_srch_info into local variables
    End Sub
    Public Sub Populate_gb_ct()
        Try
            'The current selfil is in the temp_selfil_line
            cb_ct1.Checked = False : cb_ct2.Checked = False : cb_ct3.Checked = False : cb_ct4.Checked = False : cb_ct5.Checked = False : cb_ct6.Checked = False : cb_ct7.Checked = False : cb_ct8.Checked = False : cb_ct9.Checked = False

            ' Bytes 105-109 hold up to five card types. Only values 1-9 tick a box, so 0 or
            ' anything above 9 ticks nothing.
            selfil_card_type(0) = Asc(Mid(temp_selfil_line, 105, 1))
            Dim ct As Integer = Asc(Mid(temp_selfil_line, 105, 1)) : Call check_ct(ct)
            selfil_card_type(1) = Asc(Mid(temp_selfil_line, 106, 1))
            ct = Asc(Mid(temp_selfil_line, 106, 1)) : Call check_ct(ct)
            selfil_card_type(2) = Asc(Mid(temp_selfil_line, 107, 1))
            ct = Asc(Mid(temp_selfil_line, 107, 1)) : Call check_ct(ct)
            selfil_card_type(3) = Asc(Mid(temp_selfil_line, 108, 1))
            ct = Asc(Mid(temp_selfil_line, 108, 1)) : Call check_ct(ct)
            selfil_card_type(4) = Asc(Mid(temp_selfil_line, 109, 1))
            ct = Asc(Mid(temp_selfil_line, 109, 1)) : Call check_ct(ct)
        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' ct has no type, so it arrives as Object and is compared after conversion.
    ''' </summary>
    Public Sub check_ct(ByVal ct)       'ByVal to insure that the subject variable that is passed to this SUB remains unchanged on the return from this SUB, since it is used by other SUBs
        If ct = 1 Then cb_ct1.Checked = True
        If ct = 2 Then cb_ct2.Checked = True
        If ct = 3 Then cb_ct3.Checked = True
        If ct = 4 Then cb_ct4.Checked = True
        If ct = 5 Then cb_ct5.Checked = True
        If ct = 6 Then cb_ct6.Checked = True
        If ct = 7 Then cb_ct7.Checked = True
        If ct = 8 Then cb_ct8.Checked = True
        If ct = 9 Then cb_ct9.Checked = True
    End Sub
#End Region

#Region "Report Variables ----------------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Cp, Cl and Cdes are sized from this value when the form is built, each with NOCOM + 1 = 7
    ''' entries. Changing NOCOM afterwards does not resize them.
    ''' </summary>
    Dim NOCOM As Object = 6
    Dim CrdNum(3) As Object
    Dim ItmNum(3) As Object
    Dim ItmNam(3) As String
    Dim Typ(3) As Object
    Dim MaxLvl(3) As Object
    Dim CtPos(3) As Object
    Dim Brks(2, 7) As String
    Dim Cp(NOCOM) As Object
    Dim Cl(NOCOM) As Object
    Dim Cdes(NOCOM) As String
    Dim RT(7) As String
    Dim Data(3) As String
    Dim Datf(3) As Object
    Dim TpTr(7) As String
    Dim Swj11(3) As Object
    Dim Footnote(6) As String
    Dim Freq(6, 5) As Object
    Dim Rfreq(6) As Object
    Dim Cfreq(5) As Object
    Dim Std(3) As Double
    Dim Sum3(6, 5) As Double
    Dim RowSum3(6) As Double
    Dim ColSum3(5) As Double
    Dim NoStat(3) As Object
    Dim Stdf(3) As Object
    Dim Sum(3) As Double
    Dim Ss(3) As Double
    Dim Mean(3) As Double
#End Region

End Class
