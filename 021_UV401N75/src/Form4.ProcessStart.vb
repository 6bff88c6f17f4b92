' Runs a cross-tabulation report and prints or previews it. The start routine copies the vertical,
' horizontal and statistics item choices from Form2 into slots 1 to 3 of shared arrays, resets
' page and progress state, then opens the print or preview dialog. Each PrintPage event reads
' records through Form1.rtn.SelFil. Format_Print_Line pulls the three fields of each record, and
' Calc_Record_Stats places the record in a row and column cell and adds it to the counts and sums.
' At end of data the statistical summary, a rule and a page heading are drawn. The routines pass
' H, TotCell, RC and hit to each other through shared fields, so H and TotCell must be set before
' each pointer search.
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Partial Public Class Form4 : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up the shared report state from Form2's choices, then hands off to the PrintPage
    ''' handler through PrintDialog1 or PrintPreviewDialog1. Any exception is shown in a message box
    ''' and not rethrown.
    ''' </summary>
    Public Sub Process_Start_Button()
        Try
            Dim I As Integer

            ' Updates are allowed by default. The checks below can turn this off, and they run
            ' only when a vertical card is chosen.
            allow_update = True
            If Form2.ud_vertical_card_type > 0 Then
                ' Only the low four bits of each rights value are compared. For example, user_rw
                ' 35 gives 3 and a parameter of 20 gives 4, and 3 < 4 refuses the update.
                If Form1.rtn.security_is_on AndAlso Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(25, 4) Mod 16 Then
                    MsgBox("You have insufficient rights." & Chr(13) & "No Update will occur.", MsgBoxStyle.Exclamation, "Security Check")
                    allow_update = False
                End If
                ' Character 303 of the selection-file line is read as the read/write flag, and a
                ' code of 0 means read-only.
                selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
                If selfil_read_write_flag = 0 Then
                    MsgBox("You are attempting an Update with a Read/Only Selfil." & Chr(13) & "No Update will occur.", MsgBoxStyle.Exclamation, "Read/Write Check")

                    allow_update = False
                End If
            End If


            ' Slot 1 holds the vertical axis, slot 2 the horizontal axis and slot 3 the statistics
            ' item. The card and item numbers are 1-based, so 1 is taken off to index nf_name and
            ' nf_type.
            CtPos(1) = Form2.ud_vertical_card_type
            CrdNum(1) = Form2.ud_vertical_card_type
            ItmNum(1) = Form2.ud_vertical_item_nr
            ItmNam(1) = Form1.nf_name(Form2.ud_vertical_card_type - 1, Form2.ud_vertical_item_nr - 1)
            Typ(1) = Form1.nf_type(Form2.ud_vertical_card_type - 1, Form2.ud_vertical_item_nr - 1)
            ' Seven vertical break values fill Brks(1, 1..7), while the horizontal axis below gets
            ' six. Set_Pointer_on_Hit_1 reads each break together with the next one as the bounds
            ' of a cell.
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
            ' The statistics item is optional. With card 0, its name and type stay as they were,
            ' and Format_Print_Line skips slot 3.
            If CrdNum(3) > 0 Then ItmNam(3) = Form1.nf_name(Form2.ud_statistics_card_type - 1, Form2.ud_statistics_item_nr - 1)
            If CrdNum(3) > 0 Then Typ(3) = Form1.nf_type(Form2.ud_statistics_card_type - 1, Form2.ud_statistics_item_nr - 1)

            Call Calc_Cross_Tab_Vals()

            Rename = Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 395, 30))
            Tnum = Format(Form1.u011_current_selfil, "000")
            Rtyp = "1      "
            ' Rtyp starts as "1" followed by six spaces, and this loop overwrites all seven
            ' characters with the frequency flags.
            For I = 0 To 6
                Mid(Rtyp, I + 1, 1) = Form2.ud_frequency(I)
            Next I

            Abort = 0
            EOFile = 0
            ' These counters drive pagination in PrintDocument1_PrintPage and must be reset before
            ' each run, or page numbers would carry over.
            print_page_count = 1 : line_count = 1 : what_page_am_i_on = 1 : do_i_print_this_page = True : time_to_do_final_totals = False

            PrintDialog1.AllowSomePages = True : PrintDialog1.ShowHelp = True : PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            printFont = New System.Drawing.Font("Courier New", 7)
            which_summary_to_print = 0 : which_break_am_i_on = 1
            ppcnt = 0 : MaxPcnt = 58

            ProgressBar1.Visible = True
            ProgressBar1.Value = 0
            progress_bar_max_set = False

            ' Btrieve_Close runs before preview or print starts. In print mode it runs only after
            ' the dialog returns OK.
            If doing_preview = True Then
                Call Form1.rtn.Btrieve_Close(Abort, EOFile)
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                ' The controller is set again after preview so that a later Print does not reuse
                ' the preview's controller.
                PrintDocument1.PrintController = New StandardPrintController
            Else
                Dim z As System.Windows.Forms.DialogResult
                z = PrintDialog1.ShowDialog
                If z = System.Windows.Forms.DialogResult.OK Then
                    Call Form1.rtn.Btrieve_Close(Abort, EOFile)
                    PrintDocument1.Print()
                    Button_Start.Enabled = False
                End If
            End If
            ProgressBar1.Visible = False

            ' Clears the page range so that the next run starts with all pages. FromPage 0 is what
            ' PrintPage treats as all pages.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = PrintRange.AllPages

        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles each page request. Records are read and tallied until SelFil signals abort or end of
    ''' file, and then the summary, the rule and the heading are drawn. Page-range settings decide
    ''' whether the handler returns or goes round again.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' This local line_count hides the form-level counter of the same name. Positions on this
        ' page are worked out from it alone.
        Dim left, top, left_margin As Single, top_margin As Single, line_count As Integer
        Dim aPen As New Pen(Color.Black, 1)
        left = 0 : top = 0 : line_count = 0 : top_margin = 50 : left_margin = 10
        Try
            Do
                Do
                    ' This branch is the only exit from the inner loop, so HasMorePages always
                    ' ends up False once the summary has been printed.
                    If time_to_do_final_totals = True Then
                        Call Calc_Factor_Line_Stats()
                        Call Print_Statistical_Summary(e, top, line_count, left_margin, top_margin, aPen)
                        e.HasMorePages = False
                        Exit Do
                    End If
1:
                    ' Each call loads the next selected record into the shared buffers. When the
                    ' record is not the last, control jumps back here through GoTo 1 without ever
                    ' reaching Loop.
                    Call Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)
                    If Abort <> 0 OrElse EOFile <> 0 Then
                        time_to_do_final_totals = True
                    Else
                        If progress_bar_max_set = False Then
                            progress_bar_max_set = True
                            ' The bar's maximum is the smaller of the find count and the base
                            ' record count, and it is set once per run.
                            If Form1.u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Maximum = Form1.u011_find_nr
                            Else
                                ProgressBar1.Maximum = b_max_base_rcds
                            End If
                            ProgressBar1.Value = 1 : ProgressBar1.Refresh() : ProgressBar1.Update()
                        End If

                        If ProgressBar1.Value < ProgressBar1.Maximum Then
                            If Form1.u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Value += 1
                            Else
                                ' The bar steps by the processed count but is capped at the
                                ' maximum. For example, with a maximum of 1000, a value of 995 and
                                ' a count of 10, the bar goes to 1000 and not 1005.
                                ProgressBar1.Value = Math.Min(ProgressBar1.Value + b_processed_count, ProgressBar1.Maximum)
                            End If
                        End If
                        Call Format_Print_Line()
                        GoTo 1
                    End If
                Loop

                line_count = 88
                top = top_margin + (line_count * printFont.GetHeight(e.Graphics))
                Call what_page_to_print()
                '---------------------------------------------------------------------------
                '  top line.
                '---------------------------------------------------------------------------
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(aPen, left_margin, top, left_margin + 775, top)
                End If
                line_count = line_count + 1
                ' The heading holds the three-digit universe number, for example 7 becomes "007",
                ' then the 30-character name from position 395, then the page number.
                line = "  " & Format(Form1.ul, "000") & "  -  " & Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 395, 30)) & Space(61) & "Page " & Format(print_page_count, "##")
                top = top_margin + (line_count * printFont.GetHeight(e.Graphics))

                Call what_page_to_print()
                '---------------------------------------------------------------------------
                '  heading line with page number.
                '---------------------------------------------------------------------------
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, left_margin, top, New StringFormat())
                End If

                what_page_am_i_on += 1
                print_page_count += 1
                ProgressBar1.Refresh() : ProgressBar1.Update()

                ' FromPage 0 means all pages, so the handler ends after one pass. When ToPage is
                ' already passed, the database is closed and printing stops.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    Exit Do
                ElseIf PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Call Form1.rtn.Btrieve_Close(Abort, EOFile)
                    Exit Do
                ElseIf what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then

                    Exit Sub
                End If
                ' Pages before FromPage are counted but not drawn, and the loop goes round again
                ' for them.
                left = 0 : top = 0 : line_count = 0 : top_margin = 50 : left_margin = 10
            Loop
        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & ex.ToString)
        Finally
            aPen.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Pulls the vertical, horizontal and statistics fields of the current record into Data(1..3),
    ''' then passes the record to Calc_Record_Stats.
    ''' </summary>
    Sub Format_Print_Line()
        Try

            line = " "

            CntSelFilCalls += 1
            S_FIND1 += 1
            For H = 1 To 3
                ' Slot 3 is skipped when no statistics card was chosen.
                If (H = 3 And CrdNum(3) = 0) Then Exit For
                Datf(H) = 0

                ' Datf(H) = -1 marks a slot whose card is unset or whose DBuf entry is Nothing.
                ' Calc_Record_Stats ignores a record when slot 1 or 2 is marked this way.
                If CtPos(H) > 0 Then
                    If Form1.rtn.DBuf(CtPos(H)) <> Nothing Then
                    Else
                        Datf(H) = -1
                        GoTo 21110
                    End If
                Else
                    Datf(H) = -1
                    GoTo 21110
                End If

                TP = Form1.nf_type(CtPos(H) - 1, ItmNum(H) - 1)

                Select Case TP
                    ' For type 1, the Mid statement overwrites at most the first 30 characters and
                    ' never grows Data(H) past its current length. Types with no Case here leave
                    ' Data(H) holding the previous record's value.
                    Case 1 : Call Export_Data(CtPos(H), ItmNum(H)) : Mid(Data(H), 1, 30) = temp_export_field
                    Case 2 : Call Export_Data(CtPos(H), ItmNum(H)) : Data(H) = temp_export_field.ToString
                    Case 3 : Call Export_Data(CtPos(H), ItmNum(H)) : Data(H) = temp_export_field.ToString
                    Case 4 : Call Export_Data(CtPos(H), ItmNum(H)) : Data(H) = temp_export_field.ToString
                    Case 5, 7 : Call Export_Data(CtPos(H), ItmNum(H)) : Data(H) = temp_export_field.ToString
                    Case 9 : Call Export_Data(CtPos(H), ItmNum(H)) : Data(H) = temp_export_field.ToString
                End Select

21110:      Next H

            ' Called even when a slot is missing, and Calc_Record_Stats then returns early.
            Call Calc_Record_Stats()

            Recount += 1

        Catch ex As Exception
            MsgBox("Format_Print_Line rtn failed: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Places the current record in a Freq cell by searching the breaks of each axis, then adds its
    ''' values to the cell and running totals.
    ''' </summary>
    Sub Calc_Record_Stats()
        Try

            ' Records with a missing vertical or horizontal field are not counted anywhere, not
            ' even in Cases.
            If Datf(1) = -1 Or Datf(2) = -1 Then Exit Sub

            ' Type 1 fields are kept out of the sums and the cross product. Nothing here clears
            ' NoStat again, so the mark lasts for the rest of the run.
            If Typ(1) = 1 Then NoStat(1) = -1
            If Typ(2) = 1 Then NoStat(2) = -1

            ' With N break values there are N - 1 cells. H tells the search routine which axis to
            ' scan.
            TotCell = Swj11(1) - 1
            H = 1

            If Typ(1) = 1 Then
                Call Set_Pointer_on_Hit_1()
                If (hit = False) Then Exit Sub
            Else
                Call Set_Pointer_on_Hit_2()
                If (hit = False) Then Exit Sub
            End If

            ' The search leaves its result in the shared RC, so RC has to be copied before the
            ' second search overwrites it.
            Row = RC

            TotCell = Swj11(2) - 1
            H = 2

            If Typ(2) = 1 Then
                Call Set_Pointer_on_Hit_1()
                If (hit = False) Then Exit Sub
            Else
                Call Set_Pointer_on_Hit_2()
                If (hit = False) Then Exit Sub
            End If

            column = RC

            Freq(Row, column) += 1
            Cases += 1

            ' Val turns the statistics text into a number, and text that is not numeric adds 0.
            ' Sum3 keeps a total per cell and TotSum3 the grand total.
            Factor3 = Val(Data(3))
            Sum3(Row, column) = Sum3(Row, column) + Factor3
            TotSum3 = TotSum3 + Factor3

            If (Factor3 < LowValue3) Then LowValue3 = Factor3
            If (Factor3 > HighValue3) Then HighValue3 = Factor3

            ' For each numeric slot, the sum and the sum of squares are kept for later variance
            ' work.
            For H = 1 To 3
                If NoStat(H) = -1 Then
                Else
                    Sum(H) = Sum(H) + Val(Data(H))
                    Ss(H) = Ss(H) + ((Val(Data(H))) ^ 2)
                End If
22200:      Next H

            ' The cross product is added only when both axis fields are numeric.
            If NoStat(1) <> -1 And NoStat(2) <> -1 Then Sp = Sp + (Val(Data(1)) * Val(Data(2)))

        Catch ex As Exception
            MsgBox("Calc_Record_Stats rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the cell RC for axis H by a linear search over TotCell half-open intervals. The result
    ''' comes back through the shared RC and hit.
    ''' </summary>
    Sub Set_Pointer_on_Hit_1()
        Try
            For RC = 1 To TotCell
                ' A value belongs to cell RC when Brks(H, RC) <= value < Brks(H, RC + 1). For
                ' example, with breaks "A", "M", "Z" the value "D" gives RC = 1, while "Z" falls
                ' in no cell.
                If (Brks(H, RC) <= Data(H)) And (Brks(H, RC + 1) > Data(H)) Then
                    hit = True
                    Exit Sub
                End If
            Next RC
            ' A value below the first break or at or above the last one sets hit False, and the
            ' caller drops the record.
            hit = False

        Catch ex As Exception
            MsgBox("Set_Pointer_on_Hit_1 rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
