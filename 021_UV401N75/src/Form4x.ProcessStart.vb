' Runs a cross-tab report and prints or previews it. Process_Start_Button copies the vertical,
' horizontal and statistics axis choices from Form2 into arrays indexed 1 to 3, resets the page,
' break and progress state, and hands PrintDocument1 to the preview or print dialog. Each
' PrintPage event reads records through Form1.rtn.SelFil, turns each one into a line with
' Format_Print_Line and draws a footer. When records run out it asks for one more page that holds
' the statistical summary. The handler carries its counters and flags across pages, so
' Process_Start_Button must reset them before every run.
Option Strict Off
Option Explicit On

Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the value that Export_Data leaves for the current field; Format_Print_Line reads it
    ''' right after each Export_Data call.
    ''' </summary>
    Private temp_export_field As Object
    ''' <summary>
    ''' Counts formatted records. It is an Object, so with Option Strict Off the first += 1 on
    ''' Nothing gives 1.
    ''' </summary>
    Private Recount As Object
    ''' <summary>
    ''' Loop index over the three axes (1 vertical, 2 horizontal, 3 statistics), shared with
    ''' Format_Print_Line.
    ''' </summary>
    Private H As Object
    ''' <summary>
    ''' Field type code of the current axis item, read from Form1.nf_type.
    ''' </summary>
    Private TP As Object

    Public Sub Process_Start_Button()

        Try

            Dim I As Integer

            allow_update = True

            ' Rights and read/write checks run only when a vertical card is chosen; they can clear
            ' allow_update but do not stop the report.
            If Form2.ud_vertical_card_type > 0 Then

                ' check rw rights.

                If Form1.rtn.security_is_on = True Then
                    ' Only the low four bits of the user's rights and of the required level are
                    ' compared, so a user value of 18 counts as 2 against a required 19, which
                    ' counts as 3, and is refused.
                    If (Form1.rtn.user_rw Mod 16) < (Form1.rtn.sys_par_100(25, 4) Mod 16) Then
                        MsgBox("You have insufficient rights." & vbCr & "No Update will occur.", MsgBoxStyle.Exclamation, "Security Check")
                        allow_update = False
                    End If
                End If

                ' Byte 303 of the selfil record is the read/write flag; character code 0 means
                ' read-only.
                selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))

                If selfil_read_write_flag = 0 Then
                    MsgBox("You are attempting an Update with a Read/Only Selfil." & vbCr & "No Update will occur.", MsgBoxStyle.Exclamation, "Read/Write Check")
                    allow_update = False
                End If

            End If

            ' Slot 1 of each axis array holds the vertical axis. nf_name and nf_type are
            ' zero-based, so card 3, item 5 reads element (2, 4).
            CtPos(1) = Form2.ud_vertical_card_type
            CrdNum(1) = Form2.ud_vertical_card_type
            ItmNum(1) = Form2.ud_vertical_item_nr
            ItmNam(1) = Form1.nf_name(Form2.ud_vertical_card_type - 1, Form2.ud_vertical_item_nr - 1)
            Typ(1) = Form1.nf_type(Form2.ud_vertical_card_type - 1, Form2.ud_vertical_item_nr - 1)

            ' The vertical axis takes seven break values and the horizontal axis takes six, stored
            ' from index 1.
            For I = 0 To 6
                Brks(1, I + 1) = Form2.ud_vertical_break(I)
            Next I

            CtPos(2) = Form2.ud_horizontal_card_type
            CrdNum(2) = Form2.ud_horizontal_card_type
            ItmNum(2) = Form2.ud_horizontal_item_nr
            ItmNam(2) = Form1.nf_name(Form2.ud_horizontal_card_type - 1, Form2.ud_horizontal_item_nr - 1)
            Typ(2) = Form1.nf_type(Form2.ud_horizontal_card_type - 1, Form2.ud_horizontal_item_nr - 1)
            For I = 0 To 5
                Brks(2, I + 1) = Form2.ud_horizontal_break(I)
            Next I

            CtPos(3) = Form2.ud_statistics_card_type
            CrdNum(3) = Form2.ud_statistics_card_type
            ItmNum(3) = Form2.ud_statistics_item_nr
            ' The statistics axis is optional; with card type 0 its name and type are not looked
            ' up, which avoids a -1 index.
            If Form2.ud_statistics_card_type > 0 Then
                ItmNam(3) = Form1.nf_name(Form2.ud_statistics_card_type - 1, Form2.ud_statistics_item_nr - 1)
                Typ(3) = Form1.nf_type(Form2.ud_statistics_card_type - 1, Form2.ud_statistics_item_nr - 1)
            End If
            Calc_Cross_Tab_Vals()

            ' Characters 395 to 424 of the current universe index line give the report name; the
            ' footer takes the same slice.
            Rename = Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 395, 30))
            Tnum = Format(Form1.u011_current_selfil, "000")
            ' Rtyp is a seven-character buffer whose characters are overwritten one by one with
            ' the frequency settings; Mid assignment keeps the length at seven.
            Rtyp = "1      "
            For I = 0 To 6
                Mid(Rtyp, I + 1, 1) = Form2.ud_frequency(I)
            Next I
            Abort = 0
            EOFile = 0

            ' Page counters start at 1 and all flags are reset, because the PrintPage handler only
            ' ever advances them.
            print_page_count = 1
            line_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True
            time_to_do_final_totals = False

            PrintDialog1.AllowSomePages = True
            PrintDialog1.ShowHelp = True

            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            'see if we catch change that they make.
            printFont = New Drawing.Font("Courier New", 7)

            which_summary_to_print = 0
            which_break_am_i_on = 1

            ppcnt = 0
            ' Resets MaxPcnt to 58 for each run.
            MaxPcnt = 58

            ProgressBar1.Visible = True
            ProgressBar1.Value = 0
            ' Cleared so the first record read in PrintPage sets the progress bar maximum once for
            ' this report.
            progress_bar_max_set = False

        If doing_preview = True Then

            ' Btrieve_Close is called with the reset Abort and EOFile before the document is
            ' rendered, in both the preview and the print path.
            Call Form1.rtn.Btrieve_Close(Abort, EOFile)

            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.SetDesktopLocation(0, 0)

            PrintPreviewDialog1.ShowDialog()

        Else

            Dim result As Windows.Forms.DialogResult = PrintDialog1.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then


                Call Form1.rtn.Btrieve_Close(Abort, EOFile)

                PrintDocument1.Print()
                ' Start is disabled only after a real print, not after a preview.
                Button_Start.Enabled = False

            End If

        End If

        ProgressBar1.Visible = False
        ' FromPage 0 is what PrintPage takes to mean print everything, so the range is reset for
        ' the next run.
        PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = Printing.PrintRange.AllPages

        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Renders one output page per call. The outer loop runs more than once only when the user
    ''' asked for a page range, to render and discard the pages before FromPage.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim bottomMargin As Single = 0
        Dim xPos As Integer = 0, yPos As Single = 0.0
        Dim yL As Single = 10.0, xC As Single = 50.0
        Dim p As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
        Dim card_line_count As Integer

        Dim tempr As New System.Drawing.Rectangle

        Try


            Do
                ' The summary page comes from the call after the records ran out, when the flag
                ' set further down is already true.
                If time_to_do_final_totals = True Then
                    Call Print_Statistical_Summary(e, yPos, xPos, yL, xC, p)
                    e.HasMorePages = False
                Else

                    e.HasMorePages = False

                    tempr = e.MarginBounds
                    'convert the pixels to lines by dividing by the printFont height
                    bottomMargin = tempr.Height / printFont.GetHeight(e.Graphics)

                    Print_Top_Header(e, yPos, xPos, yL, xC, p)

                    Prep_Name_Headers()
                    ' Each row's y position is the top offset xC plus the row number xPos times
                    ' the font's line height.
                    yPos = xC + xPos * printFont.GetHeight(e.Graphics)
                    Call what_page_to_print()

                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, yL, yPos, New System.Drawing.StringFormat)
                    End If

                    xPos += 1

                    Prep_Dash_Headers()
                    yPos = xC + xPos * printFont.GetHeight(e.Graphics)

                    Call what_page_to_print()

                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, yL, yPos, New System.Drawing.StringFormat)
                    End If

                    xPos += 1
                    card_line_count = 0

                    ' The loop body runs at least once per page, so each page draws at least one
                    ' record row unless SelFil signals abort or end of file.
                    Do

                        Call Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)
                        If Abort Then Exit Do
                        If EOFile Then Exit Do

                        ' set bar scale ONCE
                        If progress_bar_max_set = False Then 'only do this once per report
                            progress_bar_max_set = True
                            ' The bar maximum is the smaller of the requested find count and the
                            ' base record count.
                            If Form1.u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Maximum = Form1.u011_find_nr
                            Else
                                ProgressBar1.Maximum = b_max_base_rcds
                            End If
                            ProgressBar1.Value = 1
                            ProgressBar1.Refresh()
                            ProgressBar1.Update()
                        End If

                        If ProgressBar1.Value < ProgressBar1.Maximum Then
                            ' With a find count below the base size the bar steps once per record.
                            ' Otherwise it moves by b_processed_count and is held at the maximum;
                            ' for example, value 95, step 10 and maximum 100 gives 100.
                            If Form1.u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Value += 1
                            ElseIf ProgressBar1.Value + b_processed_count > ProgressBar1.Maximum Then
                                ProgressBar1.Value = ProgressBar1.Maximum
                            Else
                                ProgressBar1.Value += b_processed_count
                            End If
                        End If

                        Format_Print_Line()
                        yPos = xC + xPos * printFont.GetHeight(e.Graphics)

                        Call what_page_to_print()

                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, yL, yPos, New System.Drawing.StringFormat)
                        End If

                        xPos += 1
                        card_line_count += 1
                        ' After five record rows one extra row is skipped, grouping the output in
                        ' blocks of five.
                        If card_line_count > 4 Then 'add a space between card types
                            xPos += 1
                            card_line_count = 0
                        End If

                    Loop While xPos <= (bottomMargin - 6)

                    ' On the first abort or end of file the summary is queued by setting the flag
                    ' and asking for another page, but only when this page is printed; otherwise
                    ' the document ends here.
                    If Abort <> 0 Or EOFile <> 0 Then
                        If time_to_do_final_totals = False Then
                            time_to_do_final_totals = True
                            Call what_page_to_print()
                            If do_i_print_this_page = True Then
                                e.HasMorePages = True
                            End If
                        Else
                            e.HasMorePages = False
                        End If
                    Else
                        Call what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.HasMorePages = True
                        Else
                            e.HasMorePages = False
                        End If
                    End If

                End If

                ' The footer always sits at fixed row 90: a rule 775 units wide, then the universe
                ' number, name and page number.
                xPos = 90
                yPos = xC + xPos * printFont.GetHeight(e.Graphics)
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(p, yL, yPos, yL + 775, yPos)

                End If
                xPos += 1
                line = "  " & Format(Form1.ul, "000") & "  -  " & Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 395, 30)) & Space(61) & "Page " & Format(print_page_count, "##")
                yPos = xC + xPos * printFont.GetHeight(e.Graphics)
                Call what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, yL, yPos, New System.Drawing.StringFormat)
                End If

                ' Both page counters move together after every rendered page, whether it was drawn
                ' or skipped.
                what_page_am_i_on += 1
                print_page_count += 1
                ProgressBar1.Refresh()
                ProgressBar1.Update()

                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    'all the pages were printed.
                    Exit Do
                Else
                    ' Example with range 3 to 4: the first call renders pages 1 to 3 in this loop
                    ' and leaves when the counter reaches 4. The next call renders page 4, the
                    ' count becomes 5, which is above ToPage 4, so the document ends and Btrieve
                    ' is closed.
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        e.HasMorePages = False
                        Call Form1.rtn.Btrieve_Close(Abort, EOFile)
                        Exit Do
                    ElseIf what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                        'all ready to print this page.
                        Exit Do
                    Else
                        'keep going til we get to FromPage
                        bottomMargin = 0
                        yPos = 0.0
                        xPos = 0
                        yL = 10.0
                        xC = 50.0
                    End If
                End If

            Loop

        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & ex.ToString)
        End Try

        ' The pen is freed after the Try block, so it is released even when rendering fails.
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Fills Data(H) for each active axis from the record buffer, marks missing values in Datf,
    ''' then updates the record statistics.
    ''' </summary>
    Public Sub Format_Print_Line()

        Try
            Dim X As Object
            ' Reset before each record; the axis values go into the Data array, not into line.
            line = " "

            CntSelFilCalls += 1
            S_FIND1 = S_FIND1 + 1

            For H = 1 To 3

                ' Axis 3 is skipped when no statistics card was chosen.
                If H = 3 And CrdNum(3) = 0 Then Exit For 'And user opts out
                Datf(H) = 0
                If CtPos(H) > 0 Then
                    ' Datf(H) = -1 marks an axis with no card or an empty buffer for its card;
                    ' Datf(H) = 0 means Data(H) holds a value.
                    If Form1.rtn.DBuf(CtPos(H)) = vbNullString Then
                        Datf(H) = -1
                    Else
                        TP = Form1.nf_type(CtPos(H) - 1, ItmNum(H) - 1)
                        X = TP
                        Select Case X
                            Case 1 'Alpha
                                Export_Data(CtPos(H), ItmNum(H))
                                ' The Mid statement overwrites at most the first 30 characters in
                                ' place and keeps Data(H)'s current length, whereas the numeric
                                ' and date cases replace the whole string.
                                Mid(Data(H), 1, 30) = temp_export_field
                            Case 2 '4 byte integer  11 characters with sign
                                Export_Data(CtPos(H), ItmNum(H))
                                Data(H) = temp_export_field.ToString
                            Case 3 '2 byte integer signed 7 characters
                                Export_Data(CtPos(H), ItmNum(H))
                                Data(H) = temp_export_field.ToString
                            Case 4 '1 byte  unsigned integer as character
                                Export_Data(CtPos(H), ItmNum(H))
                                Data(H) = temp_export_field.ToString
                            Case 5, 7 '8 Byte floating point and small floating pt
                                Export_Data(CtPos(H), ItmNum(H))
                                Data(H) = temp_export_field.ToString
                            ' Type codes with no Case here, such as 6 or 8, leave Data(H) with the
                            ' value from the previous record.
                            Case 9 '8 byte date time
                                Export_Data(CtPos(H), ItmNum(H))
                                Data(H) = temp_export_field.ToString
                        End Select
                    End If
                Else
                    Datf(H) = -1
                End If
21110:
            Next H

            ' do statistic stuff
            Call Calc_Record_Stats()

            Recount += 1

        Catch ex As Exception
            MsgBox("Format_Print_Line rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
