' Reads one selection-file record, held as the string temp_selfil_line, by fixed character
' positions into shared fields and on-screen controls, and drives printing of the report.
' Process_Start_Button sets up PrintDocument1 (paper, orientation, duplex, font, line spacing) and
' starts a preview or a print. Each PrintPage event fetches the next record through rtn.SelFil and
' runs the univers_data command lines through Execute_Commands until none remain or an eject is
' met. Execute_Commands and Prep_Line share the pending text in line, its row number line_count,
' the drawn-row counter count and the cursor current_command_seq_nr. processing_eject_command
' carries an unfinished record over to the next page.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks only the box whose number matches ct, from 1 to 9; any other value changes nothing,
    ''' and no box is ever unchecked here.
    ''' </summary>
    Public Sub check_ct(ByVal ct)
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

    Public Sub Populate_gb_cn()
        Try

            ' Character 123 of the record holds the card number as a character code; 0 selects all
            ' cards. Any other code selects the Select option. A record shorter than 123 makes
            ' Mid$ return an empty string, Asc then raises, and the Catch shows the message.
            selfil_card_nr(0) = Asc(Mid$(temp_selfil_line, 123, 1))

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
        Try
            ' Character 43 holds the access key as a character code. Codes 0 to 8 each get their
            ' own label, and every higher code shares the Case Else label.
            selfil_access_key = Asc(Mid$(temp_selfil_line, 43, 1))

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

    Public Sub Populate_selfil_srch_info()
        Try

            ' Reloads the five criteria arrays from the current record first, so the list always
            ' matches temp_selfil_line.
            Populate_lb_selfil_srch_criteria()
            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            ListBox2.BeginUpdate()
            Dim line As String
            Dim ctr As Integer
            Dim relation As Byte
            For ctr = 0 To 4
                line = Nothing
                If selfil_srch_card_type(ctr) = 0 Then Exit For

                ' Card type and item number are 1-based, hence the -1 when indexing the name
                ' tables. For example, type 2 and item 5 give "2 " & nc_card_name(1) & "  005 " &
                ' nf_name(1, 4) & "  ".
                line = Format(selfil_srch_card_type(ctr), "0") & " " & nc_card_name(selfil_srch_card_type(ctr) - 1) & "  " & Format(selfil_srch_item_nr(ctr), "000") & " " & nf_name(selfil_srch_card_type(ctr) - 1, selfil_srch_item_nr(ctr) - 1) & "  "
                ' Condition codes 1 to 6 map to an operator padded to three characters so the
                ' columns line up; any other code gives three blanks.
                Select Case selfil_srch_condition(ctr)
                    Case 1
                        line = line & "=  "
                    Case 2
                        line = line & "<> "
                    Case 3
                        line = line & ">  "
                    Case 4
                        line = line & "<  "
                    Case 5
                        line = line & ">= "
                    Case 6
                        line = line & "<= "
                    Case Else
                        line = line & "   "
                End Select
                line = line & rtn.WipeOut(selfil_srch_string(ctr)) & " "
                ' Only the low three bits choose the joining word. For example, &H09 And 7 = 1
                ' gives "And"; values 3 to 7 add nothing.
                relation = selfil_srch_relation(ctr) And &H7
                Select Case relation
                    Case 0
                        line = line & "End"
                    Case 1
                        line = line & "And"
                    Case 2
                        line = line & "Or "
                End Select

                ListBox2.Items.Add(line)
            Next ctr
            ListBox2.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub ListBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        ' Clearing the selection on every click keeps this list for display only.
        ListBox2.SelectedItem = Nothing

    End Sub
    Public Sub Populate_lb_selfil_srch_criteria()
        Try
            Dim ctr

            For ctr = 0 To 4
                ' Each of the five criteria takes a 33-character block starting at character 136:
                ' type, item, condition and relation codes, then a 29-character string. For ctr =
                ' 2 the codes sit at 202 to 205 and the string at 206 to 234; the last block ends
                ' at character 300.
                selfil_srch_card_type(ctr) = Asc(Mid$(temp_selfil_line, ((ctr * 33) + 136), 1))
                selfil_srch_item_nr(ctr) = Asc(Mid$(temp_selfil_line, ((ctr * 33) + 137), 1))
                selfil_srch_condition(ctr) = Asc(Mid$(temp_selfil_line, ((ctr * 33) + 138), 1))
                selfil_srch_relation(ctr) = Asc(Mid$(temp_selfil_line, ((ctr * 33) + 139), 1))
                selfil_srch_string(ctr) = Mid$(temp_selfil_line, ((ctr * 33) + 140), 29)
            Next
        Catch ex As Exception
            MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' The page size is 850 by ud_opt_ipp * 100 in hundredths of an inch, so an ipp of 11 gives an
    ''' 8.5 by 11 inch page.
    ''' </summary>
    Public Sub Process_Start_Button()
        'reserving 100 for setting up detail line on page
        Dim page_size As New System.Drawing.Printing.PaperSize("x", 850, ud_opt_ipp * 100)

        Try
            Dim res As MsgBoxResult

            If processed_quit Then                  'processed_quit is set to true in Sys011_PrintReport when the F13 command is encountered.
                res = MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)
                If res = MsgBoxResult.Yes Then
                    ' Closes the file through rtn and rewinds the command cursor so the re-run
                    ' starts from the first command.
                    rtn.Btrieve_Close(Abort, EOFile)
                    current_command_seq_nr = 1
                    processed_quit = False
                Else
                    Exit Sub
                End If
            End If

            ' Resets the per-run counters; PrintPage relies on what_page_am_i_on starting at 1 to
            ' apply a page range.
            user_abort = False
            ProgressBar1.Visible = True
            Button_Start.Enabled = False

            print_page_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True
            PrintDialog1.AllowSomePages = True
            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"


            ' Any value other than "N" means landscape. Both branches assign the same page_size,
            ' so width and height are not swapped for orientation.
            If ud_opt_print_landscape <> "N" Then
                PrintDocument1.DefaultPageSettings.Landscape = True
                PrintDocument1.DefaultPageSettings.PaperSize = page_size
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
                PrintDocument1.DefaultPageSettings.PaperSize = page_size
            End If

            ' Duplex "N" means simplex, "S" means vertical and anything else horizontal. Printers
            ' that cannot duplex are always set to simplex.
            If PrintDocument1.DefaultPageSettings.PrinterSettings.CanDuplex Then
                If ud_opt_print_duplex = "N" Then
                    PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = System.Drawing.Printing.Duplex.Simplex
                ElseIf ud_opt_print_duplex = "S" Then
                    PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = System.Drawing.Printing.Duplex.Vertical
                Else
                    PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = System.Drawing.Printing.Duplex.Horizontal
                End If
            Else
                PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = System.Drawing.Printing.Duplex.Simplex
            End If

            ' 17, 12 and 10 cpi map to 7, 10 and 12 point Courier New. Any other value keeps
            ' whatever printFont already held; if it was never set, the next line raises and the
            ' Catch quits.
            Select Case ud_opt_cpi
                Case 17
                    printFont = New Font("Courier New", 7)
                Case 12
                    printFont = New Font("Courier New", 10)
                Case 10
                    printFont = New Font("Courier New", 12)
            End Select

            font_height = printFont.GetHeight
            ' font_width is the point size, not a measured glyph width.
            font_width = printFont.Size

            ' For 10 and 12 cpi the line pitch is fixed at 100/8 or 100/6, in the same
            ' hundredth-inch units as the paper size. At 17 cpi the font's own height is kept.
            If ud_opt_cpi <> 17 Then
                If ud_opt_lpi = 8 Then
                    font_height = 12.5
                Else
                    font_height = (16.666667)   '6 lines per inch
                End If
            End If

            print_zero_values_mode = True

            If doing_preview Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController

            Else
                Dim result As DialogResult

                result = PrintDialog1.ShowDialog()


                ' A cancelled dialog prints nothing, but the page range and controls below are
                ' still reset.
                If result = Windows.Forms.DialogResult.OK Then

                    PrintDocument1.Print()

                End If
            End If
            ' Clearing the range back to FromPage 0 and AllPages stops a later run from inheriting
            ' it; PrintPage treats FromPage 0 as no range.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0

            PrintDialog1.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages

            ProgressBar1.Visible = False
            Button_Start.Enabled = True
        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try
            Dim dumx As Integer


            ' Renders pages until what_page_am_i_on passes FromPage. With FromPage 3, one event
            ' runs pages 1, 2 and 3 (the counter goes 2, 3, 4) and leaves on 4 > 3. With FromPage
            ' 0 it runs one page.
            Do
                ' Margins and the drawn-row counter start at zero on every page, so drawing uses
                ' the page origin.
                linesPerPage = 0
                yPos = 0
                count = 0
                leftMargin = 0
                topMargin = 0

                e.HasMorePages = False

                linesPerPage = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)


                ' After an eject the same record's remaining commands continue on the new page
                ' without a new fetch, starting again from row 1 with no header line.
                If processing_eject_command Then
                    processing_eject_command = False
                    line_count = 1
                    line = Nothing
                    GoTo bypass_1st_selfil
                End If


                did_one_s_line = False

                ' Fetches the next selected record into temp_selfil_line, so each page normally
                ' carries one record; Abort or end of file ends the job through partial_print.
                rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, u011_key_nr, u011_low_value, u011_high_value, u011_find_nr, u011_sample_rate, b_max_base_rcds, b_processed_count, nf_size, nf_pos, nf_type)

                If Abort Then GoTo partial_print
                If EOFile Then GoTo partial_print


                ' The bar's maximum is the smaller of u011_find_nr and b_max_base_rcds.
                If progress_bar_max_set = False Then
                    progress_bar_max_set = True
                    If u011_find_nr < b_max_base_rcds Then
                        ProgressBar1.Maximum = u011_find_nr
                    Else
                        ProgressBar1.Maximum = b_max_base_rcds
                    End If
                    ProgressBar1.Value = 1
                End If
                ' The bar steps one per record when the find count is smaller, otherwise by
                ' b_processed_count, capped at the maximum: at maximum 500 and value 490, a count
                ' of 20 gives 500.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    If u011_find_nr < b_max_base_rcds Then
                        ProgressBar1.Value = ProgressBar1.Value + 1
                    Else
                        ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, ProgressBar1.Value + b_processed_count)
                    End If
                    My.Application.DoEvents()
                End If


                current_command_seq_nr = 1              'default if no U commands in Valgen selfil
                processed_all_commands = False
                line_count = 1
                line = Nothing
                If line_count = 1 Then
                    If ud_opt_date_in_corner = "Y" Then line = Now.ToString
                    ' Page mode 3 right-places "PAGE n" at column dumx: 70 by default, 200 for
                    ' "1", 168 for "2", 122 for portrait at 17 cpi. With an empty line, 69 blanks
                    ' put "PAGE" at column 70. A header longer than dumx - 1 gives StrDup a
                    ' negative count, which raises into the Catch.
                    If ud_opt_page_in_corner = 3 Then
                        dumx = 70
                        If ud_opt_print_landscape = "1" Then dumx = 200
                        If ud_opt_print_landscape = "2" Then dumx = 168
                        If ud_opt_print_landscape = "N" And ud_opt_cpi = 17 Then dumx = 122
                        line &= StrDup(dumx - Len(line) - 1, " ") & "PAGE " & what_page_am_i_on
                    End If
                End If
                Call Process_Calc_Formats()

bypass_1st_selfil:
                ' Runs commands until the list ends or an eject breaks out; a user abort ends the
                ' job at partial_print.
                Do Until processed_all_commands
                    Call Execute_Commands(sender, e)

                    If user_abort Then GoTo partial_print
                    If processing_eject_command Then Exit Do
                Loop
                Call what_page_to_print()
                ' Draws the last pending line, which no later row change has flushed, at the
                ' current row.
                If do_i_print_this_page And line <> Nothing Then e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, topMargin + (count * font_height), New StringFormat())

                ' Asks for another page so the next record is fetched; only Abort, end of file or
                ' passing ToPage stop the job.
                e.HasMorePages = True
                GoTo finish_up

partial_print:
                Call what_page_to_print()
                e.HasMorePages = False
finish_up:
                what_page_am_i_on += 1
                print_page_count += 1
                If PrintDialog1.PrinterSettings.FromPage = 0 Then Exit Do
                ' Once the count passes ToPage, the job ends and the file is closed.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    rtn.Btrieve_Close(Abort, EOFile)
                    Exit Do
                End If
            Loop Until what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage


        Catch ex As Exception
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Execute_Commands(ByRef sender As Object, ByRef e As Object)
        Try
            ' univers_data is indexed by sequence number from 1, and an empty entry marks the end
            ' of the commands for this record.
            If univers_data(current_command_seq_nr) = Nothing Then
                processed_all_commands = True
                Exit Sub
            End If

            current_command_line = univers_data(current_command_seq_nr)
            ' Reads one command ahead so next_command_row and next_command_col are ready for the
            ' command routines.
            next_command_line = univers_data(current_command_seq_nr + 1)

            ' Character 7 holds the command letter; characters 3-4 hold the row and 5-6 the
            ' column. An invalid letter is reported and skipped.
            If InStr("ACDEFNSTVZ", Mid$(current_command_line, 7, 1)) <= 0 Then
                disp_error_msg_txt = "Invalid Command."
                disp_error_msg_variable = Mid$(current_command_line, 7, 1)
                Display_Error_Msg()
                ' Skipping the bad command advances the cursor so the loop in PrintPage does not
                ' stall on it.
                current_command_seq_nr += 1
                Exit Sub
            End If

            If how_many_get_selfils > 0 Then
                how_many_get_selfils = 0
                My.Application.DoEvents()
                Me.Focus()
            End If


            ' Characters 3-4 and 5-6 give the 1-based row and column the command writes to.
            command_row = rtn.Convert_String_to_Integer(Mid$(current_command_line, 3, 2))
            command_col = rtn.Convert_String_to_Integer(Mid$(current_command_line, 5, 2))
            If next_command_line <> Nothing Then
                next_command_row = rtn.Convert_String_to_Integer(Mid$(next_command_line, 3, 2))
                next_command_col = rtn.Convert_String_to_Integer(Mid$(next_command_line, 5, 2))
            Else
                next_command_row = 0
                next_command_col = 0
            End If

            'Go down to the current line if we haven't already passed it
            If command_row > line_count Then
                ' Each row stepped draws the pending line (a single space when empty), then
                ' advances count and line_count. From line_count 1 to row 4, three lines are
                ' drawn. A row at or above line_count moves nothing, so the command writes into
                ' the current line.
                While command_row <> line_count
                    If line = Nothing Then line = " "

                    yPos = topMargin + (count * font_height)
                    Call what_page_to_print()
                    If do_i_print_this_page Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
                    End If
                    count += 1
                    line_count += 1
                    line = Nothing
                End While
            End If

            ' Cuts or pads the pending line to col - 1 characters so the command's output begins
            ' exactly at its column.
            Prep_Line(command_col)

            Select Case Mid$(current_command_line, 7, 1)

                Case "A"            'Addition Amount
                    Call Cmd_Addition()
                Case "C"            'Constant 
                    Call Cmd_Constant()
                Case "D"            'Data
                    Call Cmd_Data()
                Case "E"            'eject - page eject
                    Call Cmd_Eject()
                Case "F"            'Formula
                    Call Cmd_Field_Name()
                Case "N"            'Addition Count
                    Call Cmd_Addition_Name()
                Case "S"
                    ' Only the first S command per record draws the sketch; did_one_s_line is
                    ' cleared only when a new record is fetched, not after an eject.
                    If did_one_s_line Then
                    Else
                        Cmd_Sketch(sender, e)
                        did_one_s_line = True
                    End If
                Case "T"            'Temp calculation area
                    Call Cmd_Temp_Calculations()
                Case "V"            'Value Table
                    Call Cmd_Value_Table()
                Case "Z"
                    Call Cmd_Zero()
                Case Else
                    disp_error_msg_txt = "Invalid Command."
                    disp_error_msg_variable = Mid$(current_command_line, 7, 1)
                    Display_Error_Msg()
                    Exit Sub
            End Select
            ' Advances to the next command only after a command letter has been handled.
            current_command_seq_nr += 1
            Exit Sub
        Catch ex As Exception
            MsgBox("Execute_Commands rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    '....a little Print Line Management
    Sub Prep_Line(ByVal col As Object)
        Try
            Dim ln As Integer

            ' col is 1-based. With line "ABCDEFG" and col 4 the line becomes "ABC"; with "AB" and
            ' col 5 it becomes "AB" plus two spaces. An empty line counts as length 0 and is
            ' padded. A col of 0 gives Mid a negative length, which raises, and the Catch quits.
            If Len(line) > col - 1 Then
                line = Mid(line, 1, col - 1)
            Else
                ln = Len(line)
                While ln <> col - 1
                    line = line & " "
                    ln = Len(line)
                End While

            End If
        Catch ex As Exception
            MsgBox("Prep_Line rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

End Class
