' Loads the search criteria for Form4 from the selection line and from values held on Form2, then
' sets up and runs the report through preview or print. Populate_lb_selfil_srch_criteria slices
' temp_selfil_line into five fixed-width criteria records. The combo-box routines build card-type
' lists from Form1's name tables. The item-number routine builds its list from whichever card type
' the matching card-type box has selected, so that box must be filled and selected first.
' Process_Start_Button resets the totals and paging state that the print pages share, decides
' whether updates are allowed, and then hands control to PrintDocument1.
Partial Public Class Form4  'DECL 
    Inherits System.Windows.Forms.Form

#Region "one-time-declarations"

#End Region


#Region "sub-routines"

    ''' <summary>
    ''' Each of the five criteria fills a 33-character block that starts at position 136 of
    ''' temp_selfil_line (Mid is 1-based). The first four characters are single-byte codes read with
    ''' Asc, and the next 29 are the search text. For i = 2 the block starts at 2*33+136 = 202,
    ''' giving codes at 202 to 205 and text at 206 to 234. The other characters of each block are
    ''' not read.
    ''' </summary>
    Public Sub Populate_lb_selfil_srch_criteria() 'SUB 
        Try
            Dim i
            For i = 0 To 4
                ' If the line is too short, Mid returns an empty string and Asc raises. The Catch
                ' then reports it, and the entries filled before that point keep their values.
                selfil_srch_card_type(i) = Asc(Mid(temp_selfil_line, i * 33 + 136, 1))
                selfil_srch_item_nr(i) = Asc(Mid(temp_selfil_line, i * 33 + 137, 1))
                selfil_srch_condition(i) = Asc(Mid(temp_selfil_line, i * 33 + 138, 1))
                selfil_srch_relation(i) = Asc(Mid(temp_selfil_line, i * 33 + 139, 1))
                selfil_srch_string(i) = Mid(temp_selfil_line, i * 33 + 140, 29)
            Next
        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' which_one picks one of the four card-type boxes, 1 to 4; any other value does nothing. Each
    ''' list shows "n name" for card types 1 to 9, taken from Form1.nc_card_name(0) to (8). Items
    ''' are appended without clearing, so a second call for the same box adds a second set of
    ''' entries.
    ''' </summary>
    Public Sub Populate_cbo_srch_card_type(ByVal which_one) 'SUB
        Try
            If which_one = 1 Then
                cbo_srch_card_type1.BeginUpdate()
                cbo_srch_card_type1.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type1.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type1.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type1.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type1.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type1.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type1.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type1.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type1.Items.Add("9 " & Form1.nc_card_name(8))
                cbo_srch_card_type1.EndUpdate()
                ' The list starts at type 1, so a stored type 1 to 9 maps to index type-1; for
                ' example, type 3 selects index 2. A value of 0 or one outside that range selects
                ' the first entry.
                If Form2.ud_id_card_type > 0 And Form2.ud_id_card_type < 10 Then
                    cbo_srch_card_type1.SelectedIndex = Form2.ud_id_card_type - 1
                Else
                    cbo_srch_card_type1.SelectedIndex = 0
                End If
            End If
            If which_one = 2 Then
                cbo_srch_card_type2.BeginUpdate()
                cbo_srch_card_type2.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type2.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type2.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type2.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type2.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type2.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type2.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type2.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type2.Items.Add("9 " & Form1.nc_card_name(8))
                cbo_srch_card_type2.EndUpdate()
                If Form2.ud_factor1_card_type > 0 And Form2.ud_factor1_card_type < 10 Then
                    cbo_srch_card_type2.SelectedIndex = Form2.ud_factor1_card_type - 1
                Else
                    cbo_srch_card_type2.SelectedIndex = 0
                End If
            End If
            If which_one = 3 Then
                cbo_srch_card_type3.BeginUpdate()
                cbo_srch_card_type3.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type3.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type3.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type3.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type3.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type3.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type3.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type3.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type3.Items.Add("9 " & Form1.nc_card_name(8))
                cbo_srch_card_type3.EndUpdate()
                If Form2.ud_factor2_card_type > 0 And Form2.ud_factor2_card_type < 10 Then
                    cbo_srch_card_type3.SelectedIndex = Form2.ud_factor2_card_type - 1
                Else
                    cbo_srch_card_type3.SelectedIndex = 0
                End If
            End If
            If which_one = 4 Then
                cbo_srch_card_type4.BeginUpdate()
                ' Only the fourth list begins with "0 None". Here the stored type is used directly
                ' as the index, so type 3 selects index 3, and 0 or an out-of-range value selects
                ' None.
                cbo_srch_card_type4.Items.Add("0 None")
                cbo_srch_card_type4.Items.Add("1 " & Form1.nc_card_name(0))
                cbo_srch_card_type4.Items.Add("2 " & Form1.nc_card_name(1))
                cbo_srch_card_type4.Items.Add("3 " & Form1.nc_card_name(2))
                cbo_srch_card_type4.Items.Add("4 " & Form1.nc_card_name(3))
                cbo_srch_card_type4.Items.Add("5 " & Form1.nc_card_name(4))
                cbo_srch_card_type4.Items.Add("6 " & Form1.nc_card_name(5))
                cbo_srch_card_type4.Items.Add("7 " & Form1.nc_card_name(6))
                cbo_srch_card_type4.Items.Add("8 " & Form1.nc_card_name(7))
                cbo_srch_card_type4.Items.Add("9 " & Form1.nc_card_name(8))
                cbo_srch_card_type4.EndUpdate()
                If Form2.ud_diff_card_type > 0 And Form2.ud_diff_card_type < 10 Then
                    cbo_srch_card_type4.SelectedIndex = Form2.ud_diff_card_type
                Else
                    cbo_srch_card_type4.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The leading digit of the matching card-type box's selected text names the card type.
    ''' nc_max_card_factors gives how many items that type has, and nf_name gives each item's name.
    ''' The box is cleared first, so repeated calls rebuild it rather than append to it.
    ''' </summary>
    Public Sub Populate_cbo_srch_item_nr(ByVal which_one) 'SUB
        Try
            If which_one = 1 Then
                cbo_srch_item_nr1.Visible = True
                cbo_srch_item_nr1.BeginUpdate()
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()
                If Mid(cbo_srch_card_type1.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr1.BeginUpdate()
                    Dim j As Integer
                    ' For example, selected text "4 ..." gives digit 4 and row 3. If
                    ' nc_max_card_factors(3) is 12, entries "1 name" through "12 name" are added.
                    ' The format "##0" writes j without leading zeros.
                    Dim k As Integer = Form1.nc_max_card_factors(CDbl(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) - 1)
                    For j = 1 To k
                        cbo_srch_item_nr1.Items.Add(Format(j, "##0") & " " & _
                                                    Form1.nf_name(CDbl(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) - 1, j - 1))
                    Next
                    cbo_srch_item_nr1.EndUpdate()
                    ' The stored item number is 1-based, so item 1 selects index 0.
                    cbo_srch_item_nr1.SelectedIndex = Form2.ud_id_item_nr - 1
                End If
            End If
            If which_one = 2 Then
                cbo_srch_item_nr2.Visible = True
                cbo_srch_item_nr2.BeginUpdate()
                cbo_srch_item_nr2.Items.Clear()
                cbo_srch_item_nr2.EndUpdate()
                If Mid(cbo_srch_card_type2.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr2.BeginUpdate()
                    Dim j As Integer
                    Dim k As Integer = Form1.nc_max_card_factors(CDbl(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) - 1)
                    For j = 1 To k
                        cbo_srch_item_nr2.Items.Add(Format(j, "##0") & " " & _
                                                    Form1.nf_name(CDbl(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) - 1, j - 1))
                    Next
                    cbo_srch_item_nr2.EndUpdate()
                    cbo_srch_item_nr2.SelectedIndex = Form2.ud_factor1_item_nr - 1
                End If
            End If
            If which_one = 3 Then
                cbo_srch_item_nr3.Visible = True
                cbo_srch_item_nr3.BeginUpdate()
                cbo_srch_item_nr3.Items.Clear()
                cbo_srch_item_nr3.EndUpdate()
                If Mid(cbo_srch_card_type3.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr3.BeginUpdate()
                    Dim j As Integer
                    Dim k As Integer = Form1.nc_max_card_factors(CDbl(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) - 1)
                    For j = 1 To k
                        cbo_srch_item_nr3.Items.Add(Format(j, "##0") & " " & _
                                                    Form1.nf_name(CDbl(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) - 1, j - 1))
                    Next
                    cbo_srch_item_nr3.EndUpdate()
                    cbo_srch_item_nr3.SelectedIndex = Form2.ud_factor2_item_nr - 1
                End If
            End If

            If which_one = 4 Then
                cbo_srch_item_nr4.Visible = True
                cbo_srch_item_nr4.BeginUpdate()
                cbo_srch_item_nr4.Items.Clear()
                cbo_srch_item_nr4.EndUpdate()
                ' Only box 4 can show "0 None"; choosing it leaves this item box visible but
                ' empty.
                If Mid(cbo_srch_card_type4.SelectedItem, 1, 1) <> "0" Then
                    cbo_srch_item_nr4.BeginUpdate()
                    Dim j As Integer
                    Dim k As Integer = Form1.nc_max_card_factors(CDbl(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) - 1)
                    For j = 1 To k
                        cbo_srch_item_nr4.Items.Add(Format(j, "##0") & " " & _
                                                    Form1.nf_name(CDbl(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) - 1, j - 1))
                    Next
                    cbo_srch_item_nr4.EndUpdate()
                    cbo_srch_item_nr4.SelectedIndex = Form2.ud_diff_item_nr - 1
                End If
            End If
        Catch ex As Exception
            MsgBox("Populate_cbo_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four names held on Form2 into the text boxes in the same 1 to 4 order the combo
    ''' routines use: id, factor1, factor2, diff.
    ''' </summary>
    Public Sub Populate_Txt_Name() 'SUB 
        Try
            txt_item_name1.Text = Form2.ud_id_name
            txt_item_name2.Text = Form2.ud_factor1_name
            txt_item_name3.Text = Form2.ud_factor2_name
            txt_item_name4.Text = Form2.ud_diff_name
        Catch ex As Exception
            MsgBox("Populate_Txt_Name rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the three AB values held on Form2 into the numeric controls. If a control rejects a
    ''' value, the Catch reports it and the assignments after it are skipped.
    ''' </summary>
    Public Sub Populate_AB() 'SUB 
        Try
            num_ab1.Value = Form2.ud_ab1
            num_ab2.Value = Form2.ud_ab2
            num_ab3.Value = Form2.ud_ab3
        Catch ex As Exception
            MsgBox("Populate_AB rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the three PB values from Form2 in the same way, with the same behaviour when a value
    ''' is rejected.
    ''' </summary>
    Public Sub Populate_PB() 'SUB 
        Try
            num_pb1.Value = Form2.ud_pb1
            num_pb2.Value = Form2.ud_pb2
            num_pb3.Value = Form2.ud_pb3
        Catch ex As Exception
            MsgBox("Populate_PB rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for each Start press. It zeroes the accumulators and counters shared with the
    ''' page-printing code so that a second run does not add to the first. It then works out
    ''' allow_update, sets the paging and print settings, and either shows the preview or asks for a
    ''' printer and prints. On both paths it closes the file through Form1.rtn before the document
    ''' is rendered.
    ''' </summary>
    Public Sub Process_Start_Button() 'SUB 
        Try
            Dim dResult As DialogResult
            KS = 0.0
            VF12 = 0.0
            TDIFF = 0.0
            SDAD = 0.0
            INVF1 = 0.0
            INVF2 = 0.0
            TDENO = 0.0
            TNUMO = 0.0
            INV12 = 0.0
            F1OBS = 0.0
            F2OBS = 0.0
            SDPD = 0.0
            TPDIF = 0.0
            DIFF = 0.0
            PND = 0
            PPND = 0
            AH1 = 0.0
            AH2 = 0.0
            AH3 = 0.0
            PDIF = 0.0
            PH1 = 0.0
            PH2 = 0.0
            PH3 = 0.0
            PctPrintCount = 0

            ' allow_update starts True, and the two checks below can only clear it. When
            ' ud_id_card_type is 0 or less, neither check runs and updates stay allowed.
            allow_update = True
            If Form2.ud_id_card_type > 0 Then
                If Form1.rtn.security_is_on = True Then
                    ' Only the low four bits of each value are compared, because Mod 16 yields 0
                    ' to 15. For example, user_rw 35 gives 3 and a sys_par_100(25, 4) of 20 gives
                    ' 4; since 3 < 4, updates are blocked.
                    If Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(25, 4) Mod 16 Then
                        MsgBox("You have insufficient rights." & Chr(13) & "No Update will occur.", _
                               MsgBoxStyle.Exclamation, "Security Check")
                        allow_update = False
                    End If
                End If

                ' Character 303 of the selection line holds the read/write flag as a byte value. A
                ' value of 0 blocks updates; any other value leaves allow_update as it was.
                selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
                If selfil_read_write_flag = 0 Then
                    MsgBox("You are attempting an Update with a Read/Only Selfil." & Chr(13) & _
                           "No Update will occur.", MsgBoxStyle.Exclamation, "Read/Write Check")
                    allow_update = False
                End If
            End If
            median_count = 0
            Abort = 0
            EOFile = 0

            ' Paging restarts at page 1, with every page marked printable and no final totals
            ' pending.
            print_page_count = 1
            line_count = 1       'set here and then init within process-lines 
            what_page_am_i_on = 1
            do_i_print_this_page = True      'set here and then init within process-lines
            time_to_do_final_totals = False  'set here and then init within process-lines
            ' AllowSomePages lets the user choose a page range in the dialog; the range is reset
            ' to all pages at the end so the next run does not inherit it.
            PrintDialog1.AllowSomePages = True
            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"
            ' Both branches assign the orientation, so each run follows the current set_landscape
            ' value rather than an earlier one.
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            ' The report is drawn in fixed-width 7-point Courier New.
            printFont = New Font("Courier New", 7)
            which_summary_to_print = 0
            which_break_am_i_on = 1
            ppcnt = 0
            MaxPcnt = 58
            ' Both answers are three characters wide ("NO " carries a trailing space), so they
            ' line up in the fixed-width report.
            If Form2.ud_valid1_zero > 0 Then
                VLD(1) = "YES"
            Else : VLD(1) = "NO "
            End If
            If Form2.ud_valid2_zero > 0 Then
                VLD(2) = "YES"
            Else : VLD(2) = "NO "
            End If
            ' The report takes these values from Form2, not from the numeric controls; both arrays
            ' are used from index 1.
            ADB(1) = Form2.ud_ab1
            ADB(2) = Form2.ud_ab2
            ADB(3) = Form2.ud_ab3
            PB(1) = Form2.ud_pb1
            PB(2) = Form2.ud_pb2
            PB(3) = Form2.ud_pb3

            'LAST PART 
            ProgressBar1.Visible = True
            ' The bar starts at 0 and is visible for the whole job, then is hidden again once the
            ' dialog or the print call returns.
            ProgressBar1.Value = 0
            progress_bar_max_set = False
            ' In preview mode the file is closed and the preview shown without asking for a
            ' printer, and Start stays enabled. In print mode the file is closed only after OK.
            ' Cancel leaves the file open, prints nothing and keeps Start enabled.
            If (doing_preview = True) Then
                Form1.rtn.Btrieve_Close(Abort, EOFile)
                PrintPreviewDialog1.Document = PrintDocument1
                ' Places the preview window at the top-left corner of the screen.
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' ShowDialog blocks while the preview renders through PrintDocument1. Everything
                ' set above must be ready before this call.
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
            Else
                dResult = PrintDialog1.ShowDialog
                If dResult = Windows.Forms.DialogResult.OK Then
                    Form1.rtn.Btrieve_Close(Abort, EOFile)
                    ' Print returns only after every page has been produced, so Start is disabled
                    ' and the settings below are reset after the job ends.
                    PrintDocument1.Print()
                    Button_Start.Enabled = False
                End If
            End If
            ProgressBar1.Visible = False
            ' Zeroing FromPage and ToPage and setting AllPages clears any range chosen in the
            ' dialog before the next run.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0  ' RESETTING to ALL PAGES'
            PrintDialog1.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

#End Region

End Class
