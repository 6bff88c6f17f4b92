' Shows the settings of one stored selection record and lets the user start or leave a run from
' it. On load, the current record is copied from Form1 into temp_selfil_line. The form's current
' low and high values, find count and key number are written into their fixed positions in that
' copy, and the data table is loaded through Form2. The copy is then decoded field by field into
' the form's controls. The Start button runs Process_Start_Button as a preview or a normal run,
' and Quit hands control back to Form1.
Imports System
Imports System.IO.File
Imports System.Object
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Exception
Imports System.Runtime.InteropServices
Imports System.Math
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try

        Catch ex As Exception
            MsgBox("Form1 New rtn failed: " + ex.ToString)
        End Try

    End Sub
#End Region

    Dim progress_bar_max_set As Boolean = False
    Dim file_id_ext As Integer = 0
    Dim file_ready As Boolean = False
    Dim disp_line(24) As String
    Dim what_page_am_i_on As Integer = 1
    Dim do_i_print_this_page As Boolean = True

    Dim median_sums(8, 255)
    Dim selfil_line(999) As String
    ''' <summary>
    ''' Five bytes, one per record position 105 to 109; VB arrays declared as (4) hold indexes 0 to
    ''' 4.
    ''' </summary>
    Dim selfil_card_type(4) As Byte
    Dim selfil_set_nr(12) As Byte
    ''' <summary>
    ''' Holds 13 entries, but only entry 0, taken from record position 123, is filled in this code.
    ''' </summary>
    Dim selfil_card_nr(12) As Byte
    ''' <summary>
    ''' These five arrays describe up to five search rows, indexed 0 to 4 in the same order as the
    ''' display loop in Populate_selfil_srch_info.
    ''' </summary>
    Dim selfil_srch_card_type(4) As Byte
    Dim selfil_srch_item_nr(4) As Byte
    Dim selfil_srch_condition(4) As Byte
    Dim selfil_srch_relation(4) As Byte
    Dim selfil_srch_string(4) As String
    Dim disp_selfil_srch_line(4) As String

    Dim selfil_type As Byte
    Dim selfil_set_nr_display As String
    Dim what_type_selfil As Byte
    Dim CrdTyp(4)
    Dim Item(4)
    Dim MS(1009) As String
    Dim SYP(23) As String
    Dim CrdTyp_String(50)

    Dim FC(4) As String
    Dim FC_Double(4)

    Dim ADB(3) As Single
    Dim PB(3) As Single
    Dim CATIM(3) As String
    Dim VLD(2) As String

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(0, 0)
            ' The in-use flag is reset here and tested again after Populate_Selfil_Info, so only a
            ' setting made during the steps between makes the form exit.
            Form1.univers_index_in_use_flag = False
            If Form1.univers_index_pathfile = Nothing Then
            Else
                Call Form1.Unlock_univers_Index()
            End If

            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil)

            ' A sample rate below 2 is shown as "all records" with an empty box; 2 or more is
            ' shown as its number.
            If Form1.u011_sample_rate < 2 Then
                rb_sample_rate_all.Checked = True
                txt_sample_rate_2_32767.Text = Nothing
            Else
                rb_sample_rate_2_32767.Checked = True
                txt_sample_rate_2_32767.Text = CStr(Form1.u011_sample_rate)
            End If

            ' A chain value of -1 means no chain, and the chain record is then a blank
            ' 305-character string of NULs.
            If Form1.u011_chain_selfil = -1 Then
                rb_chain_to_table_none.Checked = True
                txt_chain_to_table_entry.Text = Nothing
                temp_chain_selfil_line = StrDup(305, Chr(0))
            Else
                rb_chain_to_table_chain.Checked = True
                txt_chain_to_table_entry.Text = CStr(Form1.u011_chain_selfil)
                temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)
            End If

            ' The Mid statement replaces at most 30 characters and never more than the source
            ' supplies, so a shorter value leaves the rest of the old field in place.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value

            ' The find count goes in positions 301-302 and the key number in 43-44, two characters
            ' each, matching how Populate_Selfil_Info reads them back.
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr)
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr)

            ' The data file name is rtn.m139dat plus Form1.ul padded to three digits; for example,
            ' ul = 7 gives a suffix of "007".
            Form2.univers_data_file_id = Form1.rtn.m139dat & Format(Form1.ul, "000")
            Form2.univers_data_pathfile = Form1.data_path & Form2.univers_data_file_id
            Form2.Load_Table()

            Call Populate_Selfil_Info()


            If Form1.univers_index_in_use_flag = True Then
                Application.Exit()
                Me.Close()
                Exit Sub
            Else
                ' The title takes the first 40 characters of Form1's stored record, not the
                ' working copy, and shows them in proper case.
                gb_selfil_selection.Text = "Selfil Selection = " & Format(Form1.u011_current_selfil, "000") & " " _
                    & StrConv(Mid(Form1.selfil_line(Form1.u011_current_selfil), 1, 40), vbProperCase)
            End If

            Form2.Update_UD_Items_From_Table()

            Call Populate_cbo_srch_card_type(1)
            Call Populate_cbo_srch_card_type(2)
            Call Populate_cbo_srch_card_type(3)
            Call Populate_cbo_srch_card_type(4)

            Call Populate_cbo_srch_item_nr(1)
            Call Populate_cbo_srch_item_nr(2)
            Call Populate_cbo_srch_item_nr(3)
            Call Populate_cbo_srch_item_nr(4)

            Call Populate_Txt_Name()
            Call Populate_AB()
            Call Populate_PB()

            num_print_pct.Value = Form2.ud_print_pct

        Catch ex As Exception
            MsgBox("Form4_Load rtn failed: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only a right-button press is handled here, and it sets the preview flag; a normal left click
    ''' goes through Button_Start_Click, which clears the flag.
    ''' </summary>
    Private Sub Button_Start_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Start.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Call Process_Start_Button()
            End If

        Catch ex As Exception
            MsgBox("Button_Start_MouseDown rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Try
            doing_preview = False
            Call Process_Start_Button()

        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " + ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Form1 is shown and its list box refreshed before this form hides and closes, so the list
    ''' reflects any changes.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()
            Me.Visible = False
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Every field is read from temp_selfil_line, so Form1_Load must finish building that copy
    ''' before this runs.
    ''' </summary>
    Sub Populate_Selfil_Info()

        Call Populate_gb_ct()
        Call Populate_gb_cn()
        Call Populate_lb_selfil_access_key()

        selfil_low_value = Mid(temp_selfil_line, 45, 30)

        ' A NUL first character marks an unset low value. Otherwise the text runs up to the first
        ' NUL, so the 30-character field must contain one; if it does not, Left receives -1 and
        ' throws, which ends in Form1_Load's handler.
        If Mid(selfil_low_value, 1, 1) = Chr(0) Then
            txt_selfil_low_value.Text = "Low Value"
        Else
            txt_selfil_low_value.Text = Microsoft.VisualBasic.Left(selfil_low_value, InStr(selfil_low_value, Chr(0), CompareMethod.Binary) - 1)
        End If


        selfil_high_value = Mid(temp_selfil_line, 75, 30)

        ' A high value is treated as unset when its first character is Chr(255), but a set value
        ' is still cut at its first NUL.
        If Mid(selfil_high_value, 1, 1) = Chr(255) Then
            txt_selfil_high_value.Text = "High Value"
        Else
            txt_selfil_high_value.Text = Microsoft.VisualBasic.Left(selfil_high_value, InStr(selfil_high_value, Chr(0), CompareMethod.Binary) - 1)
        End If


        ' The two characters are read low byte first; for example, Chr(44) then Chr(1) gives 44 +
        ' 256 = 300, and 0 is shown as "All".
        selfil_nr_of_finds = Asc(Mid(temp_selfil_line, 301, 1))
        selfil_nr_of_finds = selfil_nr_of_finds + (Asc(Mid(temp_selfil_line, 302, 1)) * 256)

        If selfil_nr_of_finds = 0 Then
            txt_selfil_nr_of_finds.Text = "All"
        Else
            txt_selfil_nr_of_finds.Text = CStr(selfil_nr_of_finds)
        End If

        ' Only zero means read-only; any other byte at position 303 selects read/write.
        selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))

        If selfil_read_write_flag = 0 Then
            rb_rw_read_only.Checked = True
        Else
            rb_rw_read_write.Checked = True
        End If

        Call Populate_selfil_srch_info()

    End Sub

    Sub Populate_gb_ct()
        Try
            ' All nine boxes are cleared first, so only the five stored types end up ticked.
            cb_ct1.Checked = False
            cb_ct2.Checked = False
            cb_ct3.Checked = False
            cb_ct4.Checked = False
            cb_ct5.Checked = False
            cb_ct6.Checked = False
            cb_ct7.Checked = False
            cb_ct8.Checked = False
            cb_ct9.Checked = False

            selfil_card_type(0) = Asc(Mid(temp_selfil_line, 105, 1))
            Call check_ct(Asc(Mid(temp_selfil_line, 105, 1)))

            selfil_card_type(1) = Asc(Mid(temp_selfil_line, 106, 1))
            Call check_ct(Asc(Mid(temp_selfil_line, 106, 1)))

            selfil_card_type(2) = Asc(Mid(temp_selfil_line, 107, 1))
            Call check_ct(Asc(Mid(temp_selfil_line, 107, 1)))

            selfil_card_type(3) = Asc(Mid(temp_selfil_line, 108, 1))
            Call check_ct(Asc(Mid(temp_selfil_line, 108, 1)))

            selfil_card_type(4) = Asc(Mid(temp_selfil_line, 109, 1))
            Call check_ct(Asc(Mid(temp_selfil_line, 109, 1)))

        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Values 1 to 9 each tick one box. A 0, or anything above 9, ticks none, and repeated values
    ''' tick the same box again with no further effect.
    ''' </summary>
    Sub check_ct(ByVal ct)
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

    Sub Populate_gb_cn()

        Try
            selfil_card_nr(0) = Asc(Mid(temp_selfil_line, 123, 1))

            ' A zero card number at position 123 means all cards; any other value selects the
            ' "select" option.
            If selfil_card_nr(0) = 0 Then
                rb_cn_all.Checked = True
            Else
                rb_cn_select.Checked = True
            End If
        Catch ex As Exception
            MsgBox("Populate_gb_cn rtn failed: " + ex.ToString)
        End Try
    End Sub

    Sub Populate_lb_selfil_access_key()
        Try
            ' Only the first of the two key characters written at position 43 is read. Codes 0 to
            ' 8 get a named label, and every other byte value falls into the static label.
            selfil_access_key = Asc(Mid(temp_selfil_line, 43, 1))
            Select Case selfil_access_key
                Case Is = 0 : txt_selfil_access_key.Text = "0=Unknown"
                Case Is = 1 : txt_selfil_access_key.Text = "1 P.P.N"
                Case Is = 2 : txt_selfil_access_key.Text = "2 Parcel ID"
                Case Is = 3 : txt_selfil_access_key.Text = "3 Owners Name 1"
                Case Is = 4 : txt_selfil_access_key.Text = "4 Routing No"
                Case Is = 5 : txt_selfil_access_key.Text = "5 Map/Block/Lot #"
                Case Is = 6 : txt_selfil_access_key.Text = "6 Sort Property Loc"
                Case Is = 7 : txt_selfil_access_key.Text = "7 Side/Card No"
                Case Is = 8 : txt_selfil_access_key.Text = "8 GIS Plan Code"
                Case Else : txt_selfil_access_key.Text = "9-999 Static"
            End Select

        Catch ex As Exception
            MsgBox("Populate_lb_selfil_access_key rtn failed: " + ex.ToString)
        End Try
    End Sub

    Sub Populate_selfil_srch_info()
        Try
            Call Populate_lb_selfil_srch_criteria()

            ' The list is emptied in its own update block before the rows are added in a second
            ' one.
            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()

            ListBox2.BeginUpdate()
            For i = 0 To 4
                Dim end_and_or As Byte
                Dim temp_srch_line As String = Nothing
                ' The first row whose card type is 0 ends the list, so rows after an empty one are
                ' never shown.
                If selfil_srch_card_type(i) = 0 Then Exit For
                ' Card types and item numbers are 1-based and are lowered by one to index Form1's
                ' name arrays. For example, type 2 with item 15 uses nc_card_name(1) and
                ' nf_name(1, 14), and the item prints as "015".
                temp_srch_line = Format(selfil_srch_card_type(i), "0") & " " & Form1.nc_card_name(selfil_srch_card_type(i) - 1) & "  " _
                          & Format(selfil_srch_item_nr(i), "000") & " " & Form1.nf_name(selfil_srch_card_type(i) - 1, selfil_srch_item_nr(i) - 1) & "  "
                ' Condition codes 1 to 6 become operators padded to three characters so the
                ' columns line up; any other code leaves three blanks.
                Select Case selfil_srch_condition(i)
                    Case Is = 1
                        temp_srch_line &= "=  "
                    Case Is = 2
                        temp_srch_line &= "<> "
                    Case Is = 3
                        temp_srch_line &= ">  "
                    Case Is = 4
                        temp_srch_line &= "<  "
                    Case Is = 5
                        temp_srch_line &= ">= "
                    Case Is = 6
                        temp_srch_line &= "<= "
                    Case Else
                        temp_srch_line &= "   "
                End Select
                temp_srch_line &= Form1.rtn.WipeOut(selfil_srch_string(i)) & " "
                ' Only the low three bits carry the connector; for example, a relation byte of 9
                ' gives 9 And 7 = 1, which shows "And". Results of 3 to 7 add no connector text.
                end_and_or = selfil_srch_relation(i) And 7

                Select Case end_and_or
                    Case Is = 0
                        temp_srch_line &= "End"
                    Case Is = 1
                        temp_srch_line &= "And"
                    Case Is = 2
                        temp_srch_line &= "Or "
                End Select
                ListBox2.Items.Add(temp_srch_line)
            Next
            ListBox2.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
