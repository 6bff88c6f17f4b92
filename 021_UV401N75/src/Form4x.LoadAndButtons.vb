' Loads one selfil record from Form1 into a working copy, overlays it with Form1's current low and
' high values, find count and key number, then decodes fixed character positions of that copy into
' this form's controls. Form1_Load sets this up, and Populate_Selfil_Info with its helpers does
' the decoding. If the index-in-use flag is set again during that decoding, the load calls
' Application.Exit and closes the form. The Start button calls Process_Start_Button in preview
' mode on a right mouse-down and in normal mode on a click, while Quit hands control back to
' Form1.
Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

#Region " define variables "
    Dim disp_line(24) As String
    Dim FORMFEED As Char = Chr(12)

    Dim what_page_am_i_on As Integer = 1
    Dim do_i_print_this_page As Boolean = True

    Dim file_id_ext As Integer = 0
    Dim file_ready As Boolean = False

    ''' <summary>
    ''' Holds 1000 lines, indices 0 to 999.
    ''' </summary>
    Dim selfil_line(999) As String
    ''' <summary>
    ''' Five bytes taken from record positions 105 to 109 by Populate_gb_ct.
    ''' </summary>
    Dim selfil_card_type(4) As Byte
    Dim selfil_set_nr(12) As Byte
    Dim selfil_card_nr(12) As Byte
    Dim selfil_srch_card_type(4) As Byte
    Dim selfil_srch_item_nr(4) As Byte
    Dim selfil_srch_condition(4) As Byte
    Dim selfil_srch_relation(4) As Byte
    Dim selfil_srch_string(4) As String
    Dim disp_selfil_srch_line(4) As String
    Dim progress_bar_max_set As Boolean = False
#End Region

#Region " define types "
    ' For Report R

    Dim NOCOM As Object = 6
    Dim CrdNum(3) As Object
    Dim ItmNum(3) As Object
    Dim ItmNam(3) As String
    Dim Typ(3) As Object
    Dim MaxLvl(3) As Object
    Dim CtPos(3) As Object
    Dim Brks(2, 7) As String
    ''' <summary>
    ''' NOCOM is initialised on an earlier line, so these arrays get bounds 0 to 6, seven elements.
    ''' </summary>
    Dim Cp(NOCOM) As Object
    Dim Cl(NOCOM) As Object
    Dim Cdes(NOCOM) As String
    Dim RT(7) As String
    Dim Data(3) As String
    Dim Datf(3) As Object
    Dim TpTr(7) As String
    Dim Swj11(3) As Object
    Dim Footnote(6) As String
    ''' <summary>
    ''' Seven rows by six columns; Rfreq, Cfreq, Sum3, RowSum3 and ColSum3 use the same row and
    ''' column extents.
    ''' </summary>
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

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Try


        Catch ex As Exception
            MsgBox("Form1 New rtn failed: " & ex.ToString)
        End Try

    End Sub 'New

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.SetDesktopLocation(0, 0)

            ' Cleared before Populate_Selfil_Info so the check after it sees only a flag set
            ' during this load.
            Form1.univers_index_in_use_flag = False

            ' For a String, "= Nothing" is also true for an empty string, so the index is unlocked
            ' only when a non-empty path is set.
            If Form1.univers_index_pathfile = Nothing Then

            Else
                Form1.Unlock_univers_Index()
            End If

            ' Temp selfil
            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil)

            ' A rate of 0 or 1 is shown as "all"; only 2 and above fills the text box.
            If Form1.u011_sample_rate < 2 Then
                rb_sample_rate_all.Checked = True
                txt_sample_rate_2_32767.Text = Nothing
            Else
                rb_sample_rate_2_32767.Checked = True
                txt_sample_rate_2_32767.Text = Form1.u011_sample_rate
            End If

            ' -1 means no chain; the working chain line then becomes 305 characters of Chr(0).
            If Form1.u011_chain_selfil = -1 Then
                rb_chain_to_table_none.Checked = True
                txt_chain_to_table_entry.Text = Nothing
                temp_chain_selfil_line = StrDup(305, Chr(0))
            Else
                rb_chain_to_table_chain.Checked = True
                txt_chain_to_table_entry.Text = Form1.u011_chain_selfil
                ' Temp selfil
                temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)
            End If

            ' The Mid statement overwrites in place without changing the string's length: the low
            ' value goes to positions 45–74 and the high value to 75–104, where
            ' Populate_Selfil_Info reads them back.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value
            ' Populate_Selfil_Info reads positions 301–302 back with position 301 as the low byte.
            Mid(temp_selfil_line, 301, 2) = CStr(Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr))
            Mid(temp_selfil_line, 43, 2) = CStr(Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr))


            Populate_Selfil_Info()

            ' Populate_Selfil_Info has run by this point, so a flag set while it ran stops the
            ' load here.
            If Form1.univers_index_in_use_flag = True Then
                Application.Exit()
                Me.Close()
                Exit Sub
            End If

            ' A selfil number of 7 shows as "007", followed by the first 40 characters of the
            ' stored line in proper case.
            gb_selfil_selection.Text = "Selfil Selection = " & Format(Form1.u011_current_selfil, "000") & " " & StrConv(Mid(Form1.selfil_line(Form1.u011_current_selfil), 1, 40), VbStrConv.ProperCase)

            ' Update the udi array so form 2 will have names ... etc
            Form2.Update_UD_Items_From_Table()

            ' Only search rows 1 to 3 are filled.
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

    End Sub 'Form1_Load
    ''' <summary>
    ''' Only the right button acts; it sets the preview flag before the shared start routine runs.
    ''' </summary>
    Private Sub Button_Start_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Start.MouseDown

        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Process_Start_Button()
            End If
        Catch ex As Exception
            MsgBox("Button_Start_MouseDown rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the preview flag that a right mouse-down may have left set.
    ''' </summary>
    Private Sub Button_Start_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Start.Click

        Try
            doing_preview = False
            Process_Start_Button()
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Form1 is shown and its list refreshed before this form is hidden and closed.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Quit.Click

        Try
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()
            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads everything from temp_selfil_line, so Form1_Load must build that line first.
    ''' </summary>
    Public Sub Populate_Selfil_Info()

        Populate_gb_ct()
        Populate_gb_cn()
        Populate_lb_selfil_access_key()

        selfil_low_value = Mid(temp_selfil_line, 45, 30)
        ' A leading null marks an unset low value; otherwise the text runs up to the first null,
        ' so "ABC" followed by 27 nulls shows "ABC".
        If Mid(selfil_low_value, 1, 1) = vbNullChar Then
            txt_selfil_low_value.Text = "Low Value"
        Else
            txt_selfil_low_value.Text = Split(selfil_low_value, vbNullChar)(0)
        End If

        selfil_high_value = Mid(temp_selfil_line, 75, 30)
        ' A leading Chr(255) marks an unset high value.
        If Mid(selfil_high_value, 1, 1) = Chr(255) Then
            txt_selfil_high_value.Text = "High Value"
        Else
            txt_selfil_high_value.Text = Split(selfil_high_value, vbNullChar)(0)
        End If

        ' For example, bytes 44 and 1 give 44 + 1 * 256 = 300.
        selfil_nr_of_finds = Asc(Mid(temp_selfil_line, 301, 1))
        selfil_nr_of_finds = selfil_nr_of_finds + Asc(Mid(temp_selfil_line, 302, 1)) * 256
        ' Zero means no limit on finds and shows "All".
        If selfil_nr_of_finds = 0 Then
            txt_selfil_nr_of_finds.Text = "All"
        Else
            txt_selfil_nr_of_finds.Text = selfil_nr_of_finds
        End If

        ' Byte 303: 0 selects read-only and any other value selects read-write.
        selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
        If selfil_read_write_flag = 0 Then
            rb_rw_read_only.Checked = True
        Else
            rb_rw_read_write.Checked = True
        End If

        Populate_selfil_srch_info()

    End Sub

    ''' <summary>
    ''' All nine boxes are cleared first, so only types named in bytes 105–109 end up checked.
    ''' </summary>
    Public Sub Populate_gb_ct()

        Try
            cb_ct1.Checked = False
            cb_ct2.Checked = False
            cb_ct3.Checked = False
            cb_ct4.Checked = False
            cb_ct5.Checked = False
            cb_ct6.Checked = False
            cb_ct7.Checked = False
            cb_ct8.Checked = False
            cb_ct9.Checked = False

            selfil_card_type(0) = CByte(Asc(Mid(temp_selfil_line, 105, 1)))
            Dim ct_value As Integer = Asc(Mid(temp_selfil_line, 105, 1))
            check_ct(ct_value)
            selfil_card_type(1) = CByte(Asc(Mid(temp_selfil_line, 106, 1)))
            ct_value = Asc(Mid(temp_selfil_line, 106, 1))
            check_ct(ct_value)
            selfil_card_type(2) = CByte(Asc(Mid(temp_selfil_line, 107, 1)))
            ct_value = Asc(Mid(temp_selfil_line, 107, 1))
            check_ct(ct_value)
            selfil_card_type(3) = CByte(Asc(Mid(temp_selfil_line, 108, 1)))
            ct_value = Asc(Mid(temp_selfil_line, 108, 1))
            check_ct(ct_value)
            selfil_card_type(4) = CByte(Asc(Mid(temp_selfil_line, 109, 1)))
            ct_value = Asc(Mid(temp_selfil_line, 109, 1))
            check_ct(ct_value)
        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Only values 1 to 9 check a box; 0 and anything else leave every box as it is, and a repeated
    ''' type just checks the same box again.
    ''' </summary>
    Public Sub check_ct(ByVal ct As Object)

        If ct = 1 Then
            cb_ct1.Checked = True
        End If
        If ct = 2 Then
            cb_ct2.Checked = True
        End If
        If ct = 3 Then
            cb_ct3.Checked = True
        End If
        If ct = 4 Then
            cb_ct4.Checked = True
        End If
        If ct = 5 Then
            cb_ct5.Checked = True
        End If
        If ct = 6 Then
            cb_ct6.Checked = True
        End If
        If ct = 7 Then
            cb_ct7.Checked = True
        End If
        If ct = 8 Then
            cb_ct8.Checked = True
        End If
        If ct = 9 Then
            cb_ct9.Checked = True
        End If

    End Sub
End Class
