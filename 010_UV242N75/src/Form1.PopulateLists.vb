' Fills Form1's display controls from three sources. ListBox1 comes from Form2's numbered
' pre-format strings. ListBox3 and the option radio buttons come from Form4's ud parameter fields.
' The selfil controls and ListBox2 come from the fixed-position record in temp_selfil_line. Each
' field is decoded by position, with Asc of a single character giving its 0–255 byte value.
' Populate_Selfil_Info drives the selfil part, calling the card type, card number, access key and
' search listing routines before and after decoding its own text fields. The three list-box click
' handlers clear any selection, so the boxes act as read-only displays.
Imports Univers

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '/
    '/ Declare Univers user data
    '/

#Region " Populate ListBox1 "

    ''' <summary>
    ''' Walks Form2.ud from 1 through 99, using that shared Form2 field as the loop counter, and
    ''' adds one ListBox1 line per filled slot. Each line is the slot number as two digits, the file
    ''' number, a dash, the three-digit number, the type flag, the item name, the x multiplier, the
    ''' n multiplier, the min value and the max value, all separated by single spaces. For example,
    ''' slot 5 with file byte 3 and item byte 12 starts "05 03-012".
    ''' </summary>
    Public Sub Populate_List_Box1()
        '/
        '/ Subroutine will populate list box 1 with Univers data
        '/
        Dim nf_nr As Integer
        Dim nc_nr As Integer
        Dim nr_nr As Integer
        Dim temp_ud_file_nr As String
        Dim temp_ud_file_name As String
        Dim temp_ud_sr_nr As String
        Dim temp_ud_sr_type As String
        Dim temp_ud_item_nr As String
        Dim temp_ud_item_name As String
        Dim temp_ud_min_value As String
        Dim temp_ud_max_value As String
        Dim temp_ud_value_x_multiplier As String
        Dim temp_ud_value_n_multiplier As String
        Try
            '/
            '/ start update of list box
            '/
            ListBox1.BeginUpdate()
            '/
            '/ read Univers table - multiple records
            '/
            Form2.ud = 1
            Do
                ' A slot is skipped when its string is Nothing or empty, or when its first
                ' character has code 0. Any non-skipped string shorter than 13 characters makes a
                ' later Asc call fail, which the handler below reports.
                If Form2.ud_data_pre_format(Form2.ud) = Nothing OrElse Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = Nothing Then

                Else
                    '/
                    '/ build list box item
                    '/
                    '/ file type and value multiplier
                    '/
                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 11, 1)) = Nothing Then
                        ' A zero byte at position 11 gives a blank type column; any other value
                        ' shows "S".
                        temp_ud_sr_type = " "
                    Else
                        temp_ud_sr_type = "S"
                    End If
                    '/
                    '/ file name and item name
                    '/
                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = 254 Then
                        '/
                        '/ data item is 001
                        '/
                        temp_ud_file_nr = Space(2)
                        ' A first byte of 254 marks the special item. Its name is the first 40
                        ' characters of the Form2.univers_data entry selected by the code of
                        ' character 2.
                        temp_ud_item_name = Mid(Form2.univers_data(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))), 1, 40)
                    Else
                        '/
                        '/ get file and item nr
                        '/
                        temp_ud_file_nr = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)), "00")
                        nf_nr = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1))
                        nc_nr = Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1))
                        ' The record's file and item numbers are one-based, so both are reduced by
                        ' one to index the zero-based nf_name and nf_format tables. A file byte of
                        ' 0 gives a 39-space name instead, which keeps the columns aligned.
                        If nf_nr > 0 Then
                            temp_ud_item_name = nf_name(nf_nr - 1, nc_nr - 1)
                            ' nf_format holds the format number that indexes nr_format. The first
                            ' 18 characters of that entry follow the item name.
                            nr_nr = nf_format(nf_nr - 1, nc_nr - 1)
                            temp_ud_item_name = temp_ud_item_name & " " & Mid(nr_format(nr_nr), 1, 18)
                        Else
                            temp_ud_item_name = Space(39)
                        End If
                    End If
                    '/
                    '/ min, max, and multipliers
                    '/
                    '/
                    '/ change numerics to readable formats
                    '/
                    '/ min, max, and value multipliers
                    If Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 1, 1)) = 254 Then
                        '/
                        '/ data item is 001
                        '/
                        temp_ud_sr_nr = Space(3)
                        ' Single blanks keep the separators in place for the special item,
                        ' although its columns are narrower than on normal lines.
                        temp_ud_value_x_multiplier = " "
                        temp_ud_min_value = " "
                        temp_ud_value_n_multiplier = " "
                        temp_ud_max_value = " "
                    Else
                        '/
                        '/ get data
                        '/
                        temp_ud_sr_nr = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 2, 1)), "000")
                        ' Characters 3–6 are converted to a Single and formatted with four integer
                        ' and three decimal digits, so 2.5 becomes "0002.500" before
                        ' Form2.Replace_Zero_Until_Period reworks the leading zeros. The min value
                        ' at characters 7–10 is handled the same way.
                        temp_ud_value_x_multiplier = Format(rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 3, 4)), "0000.000")
                        temp_ud_value_x_multiplier = Form2.Replace_Zero_Until_Period(temp_ud_value_x_multiplier)
                        temp_ud_min_value = Format(rtn.Convert_String_to_Single(Mid(Form2.ud_data_pre_format(Form2.ud), 7, 4)), "0000.000")
                        temp_ud_min_value = Form2.Replace_Zero_Until_Period(temp_ud_min_value)
                        ' The n multiplier and the max value are single bytes at positions 12 and
                        ' 13, shown as plain integers: a byte of 3 shows as "3".
                        temp_ud_value_n_multiplier = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 12, 1)), "0")
                        temp_ud_max_value = Format(Asc(Mid(Form2.ud_data_pre_format(Form2.ud), 13, 1)), "0")
                    End If
                    '/
                    '/ add item to listbox1
                    '/
                    ListBox1.Items.Add(Format(Form2.ud, "00") & Space(1) & temp_ud_file_nr & "-" & Space(0) & temp_ud_sr_nr & Space(1) & temp_ud_sr_type & Space(1) & temp_ud_item_name & Space(1) & temp_ud_value_x_multiplier & Space(1) & temp_ud_value_n_multiplier & Space(1) & temp_ud_min_value & Space(1) & temp_ud_max_value)
                End If
                '/
                '/ increment counter
                '/
                Form2.ud += 1
            Loop While Form2.ud <= 99

            '/
            '/ end update of listbox1
            '/
            ListBox1.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_List_Box1 rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the selection on every click keeps the list from holding a highlighted row.
    ''' </summary>
    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        ListBox1.SelectedItem = Nothing
    End Sub

#End Region

#Region " Populate ListBox3 "

    ''' <summary>
    ''' Reloads Form4's ud parameter fields from their table first, so the six lines below show the
    ''' current values rather than values left from an earlier load.
    ''' </summary>
    Public Sub Populate_List_Box3()
        '/
        '/ Subroutine will populate list box 3 with Cost ud parameters
        '/
        Try

            '/
            '/ load UD parm variables
            '/
            Form4.Update_UD_Parm_Items_From_Table()

            '/
            '/ begin update of listbox3
            '/
            ListBox3.BeginUpdate()

            '/
            '/ add items to listbox3
            '/
            ListBox3.Items.Add(" 1   Parcel ID        " & Form4.ud_parm_parcel_id_card_type & "-" & Format(Form4.ud_parm_parcel_id_item_nr, "000"))
            ' Each line shows the card type, a dash and the item number padded to three digits, so
            ' item 7 appears as "-007".
            ListBox3.Items.Add(" 2   Sale Price       " & Form4.ud_parm_sales_price_card_type & "-" & Format(Form4.ud_parm_sales_price_item_nr, "000"))
            ListBox3.Items.Add(" 3   MRA Value        " & Form4.ud_parm_mra_value_card_type & "-" & Format(Form4.ud_parm_mra_value_item_nr, "000"))
            ListBox3.Items.Add(" 4   Nbhd Group       " & Form4.ud_parm_nbhd_group_card_type & "-" & Format(Form4.ud_parm_nbhd_group_item_nr, "000"))
            ListBox3.Items.Add(" 5   Market Estimate  " & Form4.ud_parm_market_estimate_card_type & "-" & Format(Form4.ud_parm_market_estimate_item_nr, "000"))
            ListBox3.Items.Add(" 6   Weighted Est.    " & Form4.ud_parm_weighted_estimate_card_type & "-" & Format(Form4.ud_parm_weighted_estimate_item_nr, "000"))
            '/
            '/ end update of listbox3
            '/
            ListBox3.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_List_Box3 rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking clears the selection, as for ListBox1.
    ''' </summary>
    Private Sub ListBox3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox3.Click
        ListBox3.SelectedItem = Nothing
    End Sub

#End Region

#Region " Populate selfil info "

    Public Sub Populate_Options_Info()
        '/
        '/ Subroutine will populate option fields
        '/
        Try
            '/
            '/ output
            '/

            Select Case Form4.ud_parm_output_device
                ' The output device code sets both the device and the format buttons: 0–2 give
                ' screen with formats 1–3, 4 and 5 give printer with formats 1 and 2, and 7 gives
                ' printer with format 4. Any other code leaves both groups as they were.
                Case 0
                    rb_output_screen.Checked = True
                    rb_output_fmt1.Checked = True
                Case 1
                    rb_output_screen.Checked = True
                    rb_output_fmt2.Checked = True
                Case 2
                    rb_output_screen.Checked = True
                    rb_output_fmt3.Checked = True
                Case 4
                    rb_output_printer.Checked = True
                    rb_output_fmt1.Checked = True
                Case 5
                    rb_output_printer.Checked = True
                    rb_output_fmt2.Checked = True
                Case 7
                    rb_output_printer.Checked = True
                    rb_output_fmt4.Checked = True
            End Select

            '/
            '/ print weight and adjustment
            '/

            If Form4.ud_parm_print_weight_and_adj = 0 Then
                ' For each of these flags, 0 selects the "no" button and any nonzero value selects
                ' "yes".
                rb_print_weight_and_adj_no.Checked = True
            Else
                rb_print_weight_and_adj_yes.Checked = True
            End If

            '/
            '/ print parcel adjustment
            '/

            If Form4.ud_parm_print_parcel_adj = 0 Then
                rb_print_parcel_adj_no.Checked = True
            Else
                rb_print_parcel_adj_yes.Checked = True
            End If

            '/
            '/ list undisplayed comps
            '/

            If Form4.ud_parm_list_undisplayed_comps = 0 Then
                rb_list_undisplayed_comps_no.Checked = True
            Else
                rb_list_undisplayed_comps_yes.Checked = True
            End If

            '/
            '/ comparability ratio factor
            '/

            If Form4.ud_parm_comp_ratio_factor = 0 Then
                ' A ratio factor of 0 selects the market button; any other value selects the MRA
                ' button.
                rb_comp_ratio_factor_mkt.Checked = True
            Else
                rb_comp_ratio_factor_mra.Checked = True
            End If

        Catch ex As Exception
            MsgBox("Populate_Options_Info rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the selfil record in temp_selfil_line into the controls. Low value is at 45–74, high
    ''' value at 75–104, the find count at 301–302 and the read/write flag at 303; the helpers read
    ''' the other fields. There is no handler here, so a line shorter than 303 characters makes Asc
    ''' fail, and the error passes to the caller.
    ''' </summary>
    Public Sub Populate_Selfil_Info()
        '/
        '/ Subroutine will populate selfil fields
        '/
        '/
        '/ Populate group boxes and listbox
        '/
        '/
        '/ group box card types
        '/
        Populate_gb_ct()
        '/
        '/ group box card nrs
        '/
        Populate_gb_cn()
        '/
        '/ Listbox access key
        '/
        Populate_lb_selfil_access_key()
        '/
        '/ Textboxes
        '/
        '/ low value
        '/
        selfil_low_value = Mid(temp_selfil_line, 45, 30)
        ' A leading null byte means the low value is unset, so the placeholder text is shown
        ' instead.
        If Mid(selfil_low_value, 1, 1) = vbNullChar Then
            txt_selfil_low_value.Text = "Low Value"
        Else
            ' Text is taken up to the first null character, or the whole 30 characters when there
            ' is none.
            txt_selfil_low_value.Text = Microsoft.VisualBasic.Left(selfil_low_value & vbNullChar, InStr(selfil_low_value & vbNullChar, vbNullChar) - 1)
        End If
        '/
        '/ high value
        '/
        selfil_high_value = Mid(temp_selfil_line, 75, 30)
        ' A leading Chr(255) marks an unset high value. Otherwise the text is cut at the first
        ' null byte in the same way as the low value.
        If Mid(selfil_high_value, 1, 1) = Chr(255) Then
            txt_selfil_high_value.Text = "High Value"
        Else
            txt_selfil_high_value.Text = Microsoft.VisualBasic.Left(selfil_high_value & vbNullChar, InStr(selfil_high_value & vbNullChar, vbNullChar) - 1)
        End If
        '/
        '/ nr of finds
        '/
        selfil_nr_of_finds = Asc(Mid(temp_selfil_line, 301, 1))
        ' The count is a little-endian 16-bit number, low byte first: bytes 44 and 1 give 44 + 256
        ' = 300. A count of 0 is shown as "All".
        selfil_nr_of_finds = selfil_nr_of_finds + (Asc(Mid(temp_selfil_line, 302, 1)) * 256)
        If selfil_nr_of_finds = 0 Then
            txt_selfil_nr_of_finds.Text = "All"
        Else
            txt_selfil_nr_of_finds.Text = selfil_nr_of_finds
        End If
        '/
        '/ read/write flag
        '/
        selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
        ' A zero flag selects read-only; any other value selects read-write.
        If selfil_read_write_flag = 0 Then
            rb_rw_read_only.Checked = True
        Else
            rb_rw_read_write.Checked = True
        End If
        '/
        '/ Populate Listbox2
        '/
        Populate_selfil_srch_info()
    End Sub

    ''' <summary>
    ''' Reads the five card-type bytes at positions 105–109 into selfil_card_type(0..4) and ticks
    ''' the matching check boxes.
    ''' </summary>
    Public Sub Populate_gb_ct()
        Try
            '/
            '/ card types:
            '/
            '/ 1=groups
            '/ 2=block and lot records
            '/ 3=property location
            '/ 4=model fields
            '/ 5=economic factor 1 and 2 and other fields
            '/ 6=item adjustments 1 and 2, class, computer body and wall links, average story height
            '/ 7=template comments
            '/ 8=item adjustment comments
            '/ 9=computer load lines
            '/4/23/09:
            '/  1 Parcel ID
            '/  2 Sale Price
            '/  3 MRA value
            '/  4 Nbhd Group
            '/  5 Market Estimate
            '/  6 Weighted Estimate
            '/
            Dim temp_ct As Integer
            '/
            '/ reset gb_ct check boxes
            '/
            cb_ct1.Checked = False
            ' check_ct only ever sets boxes, never clears them, so all nine must be cleared first
            ' or boxes from a previously loaded record would stay ticked.
            cb_ct2.Checked = False
            cb_ct3.Checked = False
            cb_ct4.Checked = False
            cb_ct5.Checked = False
            cb_ct6.Checked = False
            cb_ct7.Checked = False
            cb_ct8.Checked = False
            cb_ct9.Checked = False
            '/
            '/ ct 1
            '/
            selfil_card_type(0) = Asc(Mid(temp_selfil_line, 105, 1))
            ' A byte of 0 or above 9 ticks nothing, and a repeated card type just ticks the same
            ' box again.
            temp_ct = Asc(Mid(temp_selfil_line, 105, 1))
            '/
            '/ check gb_ct box if applicable for item value
            check_ct(temp_ct)
            '/
            '/ ct 2
            '/
            selfil_card_type(1) = Asc(Mid(temp_selfil_line, 106, 1))
            temp_ct = Asc(Mid(temp_selfil_line, 106, 1))
            '/
            '/ check gb_ct box if applicable for item value
            check_ct(temp_ct)
            '/
            '/ ct 3
            '/
            selfil_card_type(2) = Asc(Mid(temp_selfil_line, 107, 1))
            temp_ct = Asc(Mid(temp_selfil_line, 107, 1))
            '/
            '/ check gb_ct box if applicable for item value
            check_ct(temp_ct)
            '/
            '/ ct 4
            '/
            selfil_card_type(3) = Asc(Mid(temp_selfil_line, 108, 1))
            temp_ct = Asc(Mid(temp_selfil_line, 108, 1))
            '/
            '/ check gb_ct box if applicable for item value
            check_ct(temp_ct)
            '/
            '/ ct 5
            '/
            selfil_card_type(4) = Asc(Mid(temp_selfil_line, 109, 1))
            temp_ct = Asc(Mid(temp_selfil_line, 109, 1))
            '/
            '/ check gb_ct box if applicable for item value
            check_ct(temp_ct)
        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter is an Object, so each comparison is late-bound. At most one box is set per
    ''' call, and none is cleared.
    ''' </summary>
    Public Sub check_ct(ByVal ct As Object)
        '/
        '/ checkbox
        '/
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

    Public Sub Populate_gb_cn()
        '/
        '/ Subroutine will populate selfil fields
        '/
        Try
            ' Only the first card-number byte, at position 123, is read. A value of 0 selects
            ' "all"; anything else selects "select".
            selfil_card_nr(0) = Asc(Mid(temp_selfil_line, 123, 1))
            If selfil_card_nr(0) = 0 Then
                rb_cn_all.Checked = True
            Else
                rb_cn_select.Checked = True
            End If
        Catch ex As Exception
            MsgBox("Populate_gb_cn rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Populate_lb_selfil_access_key()
        '/
        '/ Subroutine will populate textbox access key field
        '/
        Try
            '/
            '/ populate textbox
            '/
            selfil_access_key = Asc(Mid(temp_selfil_line, 43, 1))
            ' Codes 0–8 each have their own label, and every other byte value from 9 to 255 shows
            ' the same "9-999 Static" text.
            Select Case selfil_access_key
                Case 0
                    txt_selfil_access_key.Text = "0=Unknown"
                Case 1
                    txt_selfil_access_key.Text = "1 P.P.N"
                Case 2
                    txt_selfil_access_key.Text = "2 Parcel ID"
                Case 3
                    txt_selfil_access_key.Text = "3 Owners Name 1"
                Case 4
                    txt_selfil_access_key.Text = "4 Routing No"
                Case 5
                    txt_selfil_access_key.Text = "5 Map/Block/Lot #"
                Case 6
                    txt_selfil_access_key.Text = "6 Sort Property Loc"
                Case 7
                    txt_selfil_access_key.Text = "7 Side/Card No"
                Case 8
                    txt_selfil_access_key.Text = "8 GIS Plan Code"
                Case Else
                    txt_selfil_access_key.Text = "9-999 Static"
            End Select
        Catch ex As Exception
            MsgBox("Populate_lb_selfil_access_key rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the five search lines into the selfil_srch arrays and lists them in ListBox2. Each
    ''' listed line shows the card type, card name, three-digit item number, item name, condition
    ''' operator, search string and relation word.
    ''' </summary>
    Public Sub Populate_selfil_srch_info()
        Dim i As Integer
        Dim print_line As String
        Dim b As Byte
        '/
        '/ Subroutine will populate listbox with current search fields and clear
        '/ screen search fields
        '/
        Try
            '/
            '/ retrieve search lines
            '/
            Populate_lb_selfil_srch_criteria()
            '/
            '/ reset listbox
            '/
            ListBox2.BeginUpdate()
            ' The list is cleared in its own update block, and a second block is opened for the
            ' new lines.
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            ListBox2.BeginUpdate()
            '/
            '/ populate listbox with 5 search lines
            '/
            i = 0
            ' Lines are listed until the first one with card type 0, so any nonzero lines after it
            ' are never shown; at most five lines are listed. The card type and item number must
            ' both be at least 1, because they index the zero-based name tables; a 0 item number
            ' fails and is reported by the handler.
            Do
                print_line = Nothing
                '/
                '/ if search card type = 0, exit loop
                '/
                If selfil_srch_card_type(i) = 0 Then
                    Exit Do
                Else
                    '/
                    '/ card type & item nr
                    '/
                    print_line = Format(selfil_srch_card_type(i), "0") & " " & nc_card_name(selfil_srch_card_type(i) - 1) & "  " & Format(selfil_srch_item_nr(i), "000") & " " & nf_name(selfil_srch_card_type(i) - 1, selfil_srch_item_nr(i) - 1) & "  "
                    '/
                    '/ condition
                    '/
                    Select Case selfil_srch_condition(i)
                        ' Condition codes 1–6 map to operators padded to three characters so the
                        ' search strings line up. Any other code gives three blanks.
                        Case 1
                            print_line = print_line & "=  "
                        Case 2
                            print_line = print_line & "<> "
                        Case 3
                            print_line = print_line & ">  "
                        Case 4
                            print_line = print_line & "<  "
                        Case 5
                            print_line = print_line & ">= "
                        Case 6
                            print_line = print_line & "<= "
                        Case Else
                            print_line = print_line & "   "
                    End Select
                    '/
                    '/ search string
                    '/
                    print_line = print_line & rtn.WipeOut(selfil_srch_string(i)) & " "
                    '/
                    '/ bitwise and with 7 to drop data_type info
                    '/
                    b = selfil_srch_relation(i) And 7
                    '/
                    '/ relation
                    '/
                    Select Case b
                        ' Only the low three bits of the relation byte give the relation, so 9
                        ' becomes 9 And 7 = 1, which shows "And". Values 3–7 add no relation word.
                        Case 0
                            print_line = print_line & "End"
                        Case 1
                            print_line = print_line & "And"
                        Case 2
                            print_line = print_line & "Or "
                    End Select
                    '/
                    '/ add item to listbox2
                    '/
                    ListBox2.Items.Add(print_line)
                    ' The counter advances only after a line is added, because the zero-card-type
                    ' branch leaves the loop instead.
                    i += 1
                End If
            Loop While i <= 5 - 1
            '/
            '/ end update listbox2
            '/
            ListBox2.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking clears the selection, as for the other lists.
    ''' </summary>
    Private Sub ListBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        '/
        '/ clear selection when clicked
        '/
        ListBox2.SelectedItem = Nothing
    End Sub

    Public Sub Populate_lb_selfil_srch_criteria()
        '/
        '/ Subroutine will pull search criteria and put it in arrays
        '/
        Dim i As Object
        Try
            '/
            '/ populate 5 lines of selfil search criteria
            '/
            For i = 0 To 5 - 1
                ' The search criteria are five contiguous 33-byte records starting at position
                ' 136: card type, item number, condition and relation bytes, then a 29-character
                ' string. For i = 2 that gives bytes 202–205 and a string at 206–234. The last
                ' record ends at 300, just before the find count.
                selfil_srch_card_type(i) = Asc(Mid(temp_selfil_line, (i * 33) + 136, 1))
                selfil_srch_item_nr(i) = Asc(Mid(temp_selfil_line, (i * 33) + 137, 1))
                selfil_srch_condition(i) = Asc(Mid(temp_selfil_line, (i * 33) + 138, 1))
                selfil_srch_relation(i) = Asc(Mid(temp_selfil_line, (i * 33) + 139, 1))
                selfil_srch_string(i) = Mid(temp_selfil_line, (i * 33) + 140, 29)
            Next
        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try
    End Sub

#End Region

End Class
