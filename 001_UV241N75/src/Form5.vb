Imports System
Imports System.IO
Imports System.Timers
Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents gb_report_generator_opt As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents grp_list_undisplayed_comps As System.Windows.Forms.GroupBox
    Friend WithEvents rb_list_undisplayed_comps_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_list_undisplayed_comps_yes As System.Windows.Forms.RadioButton
    Friend WithEvents grp_print_parcel_adj As System.Windows.Forms.GroupBox
    Friend WithEvents rb_print_parcel_adj_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_print_parcel_adj_yes As System.Windows.Forms.RadioButton
    Friend WithEvents grp_print_weight_and_adj As System.Windows.Forms.GroupBox
    Friend WithEvents rb_print_weight_and_adj_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_print_weight_and_adj_yes As System.Windows.Forms.RadioButton
    Friend WithEvents grp_output_device As System.Windows.Forms.GroupBox
    Friend WithEvents grp_output_report_format As System.Windows.Forms.GroupBox
    Friend WithEvents rb_output_fmt4 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_output_fmt3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_output_fmt2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_output_fmt1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_output_printer As System.Windows.Forms.RadioButton
    Friend WithEvents rb_output_screen As System.Windows.Forms.RadioButton
    Friend WithEvents grp_comp_ratio_factor As System.Windows.Forms.GroupBox
    Friend WithEvents rb_comp_ratio_factor_mra As System.Windows.Forms.RadioButton
    Friend WithEvents rb_comp_ratio_factor_mkt As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public progress_bar_max_set As Boolean = False
    ''' <summary>
    ''' An upper bound of 8200 gives 8201 slots, indexed 0 through 8200.
    ''' </summary>
    Dim nbhd_ndx(8200) As String
    Dim nbhd_grp(8200) As String

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Try

        Catch ex As Exception

            MsgBox("Form1 New rtn failed: " & ex.ToString)

        End Try

    End Sub

    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.SetDesktopLocation(0, 0)

            '-------------------------------------------------------------------------
            '   Note that Form1.vb rather than Form5.vb does the work to avoid passing
            '   values to and from Form5.  Two functions in Form1 are supplied to
            '   validate selfil and univers card data.
            '-------------------------------------------------------------------------

            ' set variable indicating we are not using univers index now
            Form1.univers_index_in_use_flag = False

            Form1.Validate_Using_Cards()

            ' The selfil record is copied into a local string. The Mid statements below assign a
            ' new string to that variable, so Form1.selfil_line keeps its stored record.
            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil)

            ' Rates below 2, including 0 and negative values, mean every record is used. Only 2
            ' and above appear in the text box.
            If Form1.u011_sample_rate < 2 Then

                rb_sample_rate_all.Checked = True
                txt_sample_rate_2_32767.Text = Nothing

            Else

                rb_sample_rate_2_32767.Checked = True
                txt_sample_rate_2_32767.Text = CStr(Form1.u011_sample_rate)

            End If

            ' A chain value of -1 means no chaining. Any other value is used directly as a
            ' selfil_line index.
            If Form1.u011_chain_selfil = -1 Then

                rb_chain_to_table_none.Checked = True
                txt_chain_to_table_entry.Text = Nothing
                ' With no chain, the chain record is 305 null characters, so positional reads find
                ' zero bytes instead of leftover text from an earlier chain.
                temp_chain_selfil_line = StrDup(305, Chr(0))

            Else

                rb_chain_to_table_chain.Checked = True
                txt_chain_to_table_entry.Text = CStr(Form1.u011_chain_selfil)
                temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)

            End If

            ' The Mid statement replaces text in place and never lengthens the string. Low value
            ' fills columns 45-74 and high value fills 75-104. A longer value is cut to 30
            ' characters, and a shorter one replaces only its own length.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value

            ' The find number goes into columns 301-302 and the key number into 43-44, each as two
            ' bytes, so the record must be at least 302 characters long.
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr)
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr)

            '---------------------------------------------------------------------------
            '   Get UnivData codes (terms & assignments) for use in selections portion
            '   of this program.  Note that form 2 is a hidden form, automatically set visible
            '   or hidden by the runtime computer since procedure localdb outputs form2.
            '---------------------------------------------------------------------------

            Form2.Load_Table()

            Populate_List_Box1()

            Populate_List_Box3()

            '---------------------------------------------------------------------------
            '   P O P U L A T E    O P T I O N S    I N F O
            '---------------------------------------------------------------------------

            Populate_Options_Info()

            '---------------------------------------------------------------------------
            '   P O P U L A T E    S E L F I L    I N F O
            '   this can only be completed if program is passed in valid Selfil data with
            '   valid sample/analysis file
            '---------------------------------------------------------------------------

            Populate_Selfil_Info()

            ' The flag was cleared at the start of the load. If a call in between sets it, the
            ' application exits before the titles and file names are set.
            If Form1.univers_index_in_use_flag Then

                Application.Exit()
                Me.Close()
                Exit Sub

            End If

            ' The "000 " format pads the number to three digits and adds a space. For example,
            ' selection 7 shows as "007 " followed by the first 40 characters of the name.
            gb_selfil_selection.Text = "Selfil Selection = " & Format(Form1.u011_current_selfil, "000 ") & RTrim(StrConv(Form1.rtn.WipeOut(Mid(Form1.selfil_line(Form1.u011_current_selfil), 1, 40)), VbStrConv.ProperCase))
            gb_report_generator_selection.Text = Form1.display_program_name & " Factors, Selection = " & Format(Form1.ul, "000 ") & RTrim(StrConv(Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 1, 39)), VbStrConv.ProperCase))

            '---------------------------------------------------------------------------
            '   Calculate output filename from normalized form.  The selected sort index name
            '   is required for when report is sent to the display screen (grid).  This way
            '   an accurate screen name can be shown.  Two standard formats for universe file
            '   and three formats for index files are created, once set these can be used for
            '   all other selfils provided the user accepts the formats.
            '---------------------------------------------------------------------------

            univers_generate_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".DAT"
            ' The .DAT and .NDR names share one stem. For example, ul = 7 gives the m241dat prefix
            ' followed by "007.DAT" and "007.NDR".
            univers_generate_pathfile = Form1.data_path & univers_generate_file_id
            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDR"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id

        Catch ex As Exception

            MsgBox("Form5_Load rtn failed: " & ex.ToString)

        End Try

    End Sub

    Private Sub Button_Start_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Start.MouseDown

        Try

            ' A right click starts the run just as a normal click does.
            If e.Button = MouseButtons.Right Then

                Process_Start_Button()

            End If

        Catch ex As Exception

            MsgBox("Button_Start_MouseDown rtn failed: " & ex.ToString)

        End Try

    End Sub

    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click

        Try

            Process_Start_Button()

        Catch ex As Exception

            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)

        End Try

    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click

        Try

            ' Quit hides this form instead of closing it, so its fields keep their values when it
            ' is shown again.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Me.Visible = False

        Catch ex As Exception

            MsgBox("Button_Quit rtn failed: " & ex.ToString)

        End Try

    End Sub

    Public Sub Populate_List_Box1()

        Try

            ListBox1.BeginUpdate()

            '-------------------------------------------------------------------------
            '   P O P U L A T E   U D     I T E M S   L I S T B O X
            '-------------------------------------------------------------------------

            Dim nr_idx As Integer
            Dim nr_format_idx As Integer
            Dim nf_idx As Integer

            Dim ud_color As String
            Dim ud_data_format As String
            Dim ud_data As String
            Dim ud_data_wide As String
            Dim ud_width As String
            Dim ud_decimals As String
            Dim ud_total_flag As String
            Dim ud_data_type As String

            ' Form2.ud is shared, so the loop leaves it at 100 for any later reader. Slots 1
            ' through 99 are visited, and the body runs before the test.
            Form2.ud = 1
            Do

                ' Nothing and an empty string both compare equal to Nothing here, and OrElse stops
                ' before Asc, which would throw on an empty string. Unused slots and slots whose
                ' first byte is zero are skipped.
                If Form2.ud_data_pre_format(Form2.ud) = Nothing OrElse
                    Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = 0 Then

                Else

                    '     1         2         3         4         5
                    '12345678901234567890123456789012345678901234567890
                    'nrbbh1hhhwwwwffetnrrnnfnnnnnfnbbbtnrrnnnfnnnnnfff
                    'CONDMXMGD01R10meD AREA / YRBLT... 1             2
                    '    ^  ^
                    '
                    '         ud_total_flag
                    '          ud_data_type
                    '1234567890
                    '        Wwwwffeend
                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 11, 1)) = 0 Then
                        ' Any nonzero byte 11 marks the item as totaled ("S").
                        ud_total_flag = " "
                    Else
                        ud_total_flag = "S"
                    End If

                    ' A first byte of 254 marks a univers reference. In that case byte 2 indexes
                    ' univers_data rather than the nf tables.
                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = 254 Then

                        ud_data = Space(2)
                        ud_data_format = Mid(Form2.univers_data(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))), 1, 40)

                    Else

                        ud_data = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)), "00")
                        ' Byte 1 (the nr index) and byte 2 (the nf index) are 1-based. They are
                        ' reduced by one for the 0-based nf_name and nf_format arrays.
                        nr_idx = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1))
                        nf_idx = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))

                        If nr_idx > 0 Then

                            ud_data_format = Form1.nf_name(nr_idx - 1, nf_idx - 1)
                            nr_format_idx = Form1.nf_format(nr_idx - 1, nf_idx - 1)
                            ud_data_format = ud_data_format & " " & Mid(Form1.nr_format(nr_format_idx), 1, 18)

                        Else

                            ud_data_format = Space(39)

                        End If

                    End If

                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = 254 Then

                        '   this means we have a univers reference on the left hand side
                        ud_width = Space(3)
                        ud_data_wide = " "
                        ud_decimals = " "
                        ud_color = " "
                        ud_data_type = " "

                    Else

                        '   this is not a univers reference, rather normal ud item definition

                        ud_width = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1)), "000")

                        ' Bytes 3-6 are read as a Single and formatted to eight characters. For
                        ' example, 12.5 becomes "0012.500" before the leading zeros are handled.
                        ud_data_wide = Format(Form1.rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 3, 4)), "0000.000")
                        ud_data_wide = Form2.Replace_Zero_Until_Period(ud_data_wide)

                        ud_decimals = Format(Form1.rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 7, 4)), "0000.000")
                        ud_decimals = Form2.Replace_Zero_Until_Period(ud_decimals)

                        ' Color and type are single-digit codes from bytes 12 and 13. A code above
                        ' 9 prints more digits and shifts the later columns.
                        ud_color = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 12, 1)), "0")
                        ud_data_type = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 13, 1)), "0")

                    End If

                    ' Fixed-width fields keep the columns aligned in the list. Space(0) adds
                    ' nothing.
                    ListBox1.Items.Add(Format(Form2.ud, "00") & Space(1) & ud_data & "-" & Space(0) & ud_width &
                        Space(1) & ud_total_flag & Space(1) & ud_data_format & Space(1) & ud_data_wide &
                        Space(1) & ud_color & Space(1) & ud_decimals & Space(1) & ud_data_type)

                End If

                Form2.ud += 1

            Loop Until Form2.ud > 99

            ListBox1.EndUpdate()

            '---------------------------------------------------------------------------
            '   E N D     o f     U d    D a t a     L i s t     b o x
            '---------------------------------------------------------------------------

        Catch ex As Exception

            MsgBox("Populate_List_Box1 rtn failed: " & ex.ToString)

        End Try

    End Sub
    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' required for simulated read-only listbox
        ListBox1.SelectedItem = Nothing
    End Sub


    Public Sub Populate_List_Box3()

        Try

            '-------------------------------------------------------------------------
            '   Set form4 ud parms derived from what user actually selected in form2 screen
            '   since the Form4 defaults could exist on the Form2 screen as universe items.
            '   Form4 defaults (displayed) are based upon default univers codes & terms that match
            '   on univers data.  These defaults are also used by Form 2 when no univers data
            '   for the term is found.
            '-------------------------------------------------------------------------

            Form4.Update_UD_Parm_Items_From_Table()

            ' Items are appended without clearing, so each call adds another six lines.
            ListBox3.BeginUpdate()
            ' Item numbers are padded to three digits. For example, 5 shows as "005".
            ListBox3.Items.Add(" 1   Parcel ID        " & Form4.ud_parm_parcel_id_card_type & "-" & Format(Form4.ud_parm_parcel_id_item_nr, "000"))
            ListBox3.Items.Add(" 2   Sale Price       " & Form4.ud_parm_sales_price_card_type & "-" & Format(Form4.ud_parm_sales_price_item_nr, "000"))
            ListBox3.Items.Add(" 3   MRA Value        " & Form4.ud_parm_mra_value_card_type & "-" & Format(Form4.ud_parm_mra_value_item_nr, "000"))
            ListBox3.Items.Add(" 4   Nbhd Group       " & Form4.ud_parm_nbhd_group_card_type & "-" & Format(Form4.ud_parm_nbhd_group_item_nr, "000"))
            ListBox3.Items.Add(" 5   Market Estimate  " & Form4.ud_parm_market_estimate_card_type & "-" & Format(Form4.ud_parm_market_estimate_item_nr, "000"))
            ListBox3.Items.Add(" 6   Weighted Est.    " & Form4.ud_parm_weighted_estimate_card_type & "-" & Format(Form4.ud_parm_weighted_estimate_item_nr, "000"))
            ListBox3.EndUpdate()

        Catch ex As Exception

            MsgBox("Populate_List_Box3 rtn failed: " & ex.ToString)

        End Try

    End Sub

End Class
