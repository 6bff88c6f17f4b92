' Prints a sales-ratio report: one row per selected parcel record, then a statistical summary page
' and one break-total page per configured break. Process_Start_Button validates the two field
' choices, resets the shared counters and totals, and opens three scratch binary files. It then
' runs either print preview or the print dialog, and closes and deletes the files afterwards. Each
' PrintPage event reads records through rtn.SelFil and builds each row with Format_Print_Line.
' Format_Print_Line accumulates the ratio statistics and writes per-sale records to the scratch
' files for the summary routines to use.
Imports System
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Math
Imports System.Security.Permissions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'BREAK FIELDS

    Public Sub Process_Start_Button()
        Try
            Dim reslt As DialogResult
            ' Page and line counters restart at 1 for every run; do_i_print_this_page starts True
            ' so nothing is suppressed until what_page_to_print decides otherwise.
            print_page_count = 1
            line_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True

            ' Both list boxes must have a selection, because Format_Print_Line builds every ratio
            ' from the selected assessed-value and sales-price fields.
            If lb_srch_item_nr1.SelectedItem = Nothing Then
                MsgBox("You must select an Assessed Value field first")
                lb_srch_item_nr1.Focus()
                Exit Sub
            End If

            If lb_srch_item_nr2.SelectedItem = Nothing Then
                MsgBox("You must select a Sales Price field first")
                lb_srch_item_nr2.Focus()
                Exit Sub
            End If

            ' AllowSomePages lets the user pick a FromPage/ToPage range, which
            ' PrintDocument1_PrintPage honours by rendering earlier pages without drawing them.
            PrintDialog1.AllowSomePages = True
            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"
            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            ' A fixed-pitch font keeps the padded columns from Prep_Size and Space aligned across
            ' rows.
            printFont = New Font("Courier New", 7)

            srl = 1

            ' Every statistic is cleared here because Format_Print_Line only adds to these totals
            ' and counts record by record, and the summary pages read them at the end.
            TotalAssessedValue = 0
            TotalSalePrice = 0
            SumRatios = 0
            SumSqRatios = 0
            INV = 0
            RatiosLT1 = 0
            RatiosGT1 = 0
            RatiosEQ1 = 0
            RatiosLTMean = 0
            RatiosGTMean = 0
            RatiosEQMean = 0
            RecordCount = 0
            NumRatios = 0
            WgtMean = 0
            MeanRatio = 0
            StandardDeviation = 0
            MeanStandardDeviation = 0
            Median = 0
            NSTD = 0
            which_summary_to_print = 0
            ' Summary output starts with the statistical page (0) and the first break (1);
            ' PrintDocument1_PrintPage advances both as it prints the closing pages.
            which_break_am_i_on = 1
            ppcnt = 0
            MaxPcnt = 58
            'IMPORTANT: page length.


            Call Load_Break_Table()

            ' Scratch file names combine a table name from rtn with lsn as three digits, for
            ' example lsn 7 gives the suffix ".007". Any leftover file is deleted first, so the
            ' binary file opens empty and holds only this run's records.
            sales_ratio_temp_file_id = rtn.m471tbl3 & "." & Format(lsn, "000")
            sales_ratio_temp_pathfile = rtn.z_start_in_path & "\" & sales_ratio_temp_file_id
            If File.Exists(sales_ratio_temp_pathfile) Then
                'check for file exist then delete
                File.Delete(sales_ratio_temp_pathfile)
            End If

            ' Unit 13 receives one record per sale from Format_Print_Line: ratio, assessed value,
            ' sales price and the break values.
            FileOpen(13, sales_ratio_temp_pathfile, OpenMode.Binary)

            sales_ratio_temp_break_file_id = rtn.m471tbl4 & "." & Format(lsn, "000")
            sales_ratio_temp_break_pathfile = rtn.z_start_in_path & "\" & sales_ratio_temp_break_file_id
            If File.Exists(sales_ratio_temp_break_pathfile) Then
                'check for file exist then delete
                File.Delete(sales_ratio_temp_break_pathfile)
            End If

            ' Unit 12 is opened and cleaned up with the others, but nothing in this code writes to
            ' it.
            FileOpen(12, sales_ratio_temp_break_pathfile, OpenMode.Binary)


            sales_ratio_chi_file_id = rtn.m471dat1 & "." & Format(lsn, "000")
            sales_ratio_chi_pathfile = rtn.z_start_in_path & "\" & sales_ratio_chi_file_id
            If File.Exists(sales_ratio_chi_pathfile) Then
                'check for file exist then delete
                File.Delete(sales_ratio_chi_pathfile)
            End If

            ' Unit 16 receives only the non-zero ratios, each followed by a zero character.
            FileOpen(16, sales_ratio_chi_pathfile, OpenMode.Binary)

            ' Preview closes the record source and renders every page through the PrintPage
            ' handler. The progress maximum is left unset so the first record read sets it.
            If doing_preview Then
                rtn.Btrieve_Close(Abort, EOFile)
                Form2.ProgressBar1.Visible = True
                Form2.ProgressBar1.Value = 0
                progress_bar_max_set = False
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New StandardPrintController
                Form2.ProgressBar1.Visible = False
                Form2.Close()
            Else
                ' The printer path runs only when the user confirms the dialog; cancelling skips
                ' printing but still reaches the cleanup below.
                reslt = PrintDialog1.ShowDialog()
                If reslt = DialogResult.OK Then
                    Form2.ProgressBar1.Visible = True
                    Form2.ProgressBar1.Value = 0
                    progress_bar_max_set = False
                    rtn.Btrieve_Close(Abort, EOFile)
                    PrintDocument1.Print()
                    Form2.ProgressBar1.Visible = False
                    Form2.Close()
                End If

            End If

            'set page to default
            PrintDialog1.PrinterSettings.FromPage = 0
            ' Clearing the page range makes the next run print all pages unless the user picks a
            ' range again.
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = PrintRange.AllPages
            ' The scratch files exist only for this run's summaries, so each is closed and then
            ' deleted.
            FileClose(13)
            File.Delete(sales_ratio_temp_pathfile)

            FileClose(12)
            File.Delete(sales_ratio_temp_break_pathfile)

            FileClose(16)
            File.Delete(sales_ratio_chi_pathfile)


        Catch ex As Exception
            ' On failure the three units are closed but the files stay on disk; the next run
            ' deletes them by name before reopening.
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
            FileClose(12, 13, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Renders one printed page per call. The outer loop can render several pages in one call,
    ''' drawing only those what_page_to_print approves, until a page inside the chosen range is
    ''' reached. time_to_do_final_totals switches it from detail pages to summary pages.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim pageLines As Single = 0
        Dim yPos As Single = 0
        Dim linesPerPage As Integer = 0
        Dim counter As Integer
        Dim x As Single = 10.0
        Dim y As Single = 50.0
        Dim myPen3 As New Pen(Color.Black, 1)
        'note: for fitting 80 columns on the page, with font Courier New 7, need margins of 10 and 50
        Try
            ' Each pass of this loop produces one logical page: header, body and footer.
            Do While 1 = 1

                If time_to_do_final_totals = True Then
                    Print_Top_Header(e, yPos, linesPerPage, x, y, myPen3)

                    ' The first summary page is the statistical one; each later page prints one
                    ' break's totals.
                    Select Case which_summary_to_print
                        Case 0
                            Print_Statistical_Summary(e, yPos, linesPerPage, x, y, myPen3)
                            which_summary_to_print = 1
                        Case 1
                            Print_Break_Total_Summary(e, yPos, linesPerPage, x, y, myPen3)
                            which_break_am_i_on = which_break_am_i_on + 1
                            ' Breaks stop after the tenth or at the first break whose item is five
                            ' spaces. Then which_summary_to_print becomes 2 and the next check
                            ' ends the document.
                            If which_break_am_i_on > 10 Or sales_ratio_break_card_item(which_break_am_i_on) = "     " Then
                                which_summary_to_print = which_summary_to_print + 1
                            End If
                    End Select

                    If which_summary_to_print > 1 Then
                        time_to_do_final_totals = False
                        e.HasMorePages = False
                    Else
                        e.HasMorePages = True
                    End If
                Else
                    ' HasMorePages defaults to False, so a detail page continues only where a
                    ' branch below sets it True.
                    time_to_do_final_totals = False
                    e.HasMorePages = False
                    Dim rectangl As Rectangle = e.MarginBounds
                    ' pageLines is how many font lines fit in the margin box. For example, a
                    ' height of 1000 with a line height of 10 gives 100.
                    pageLines = rectangl.Height / printFont.GetHeight(e.Graphics)
                    Print_Top_Header(e, yPos, linesPerPage, x, y, myPen3)

                    Prep_Name_Headers()
                    yPos = y + (linesPerPage * printFont.GetHeight(e.Graphics))
                    'NOTE: e.graphics.drawstring prints the String Or number.

                    what_page_to_print()
                    ' Every draw is preceded by what_page_to_print, whose flag suppresses output
                    ' for pages outside the requested range while the line counts still advance.
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, yPos, New StringFormat())
                    End If
                    linesPerPage = linesPerPage + 1

                    Prep_Dash_Headers()
                    yPos = y + (linesPerPage * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, yPos, New StringFormat())
                    End If
                    linesPerPage = linesPerPage + 1
                    'SRD Use to calculate how many lines
                    counter = 0
                    ' Reads records until the source ends or the page is full; each record becomes
                    ' one detail row.
                    Do While 1 = 1
                        'get the rest of the parcel records.
                        Call rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, u011_key_nr, u011_low_value, u011_high_value, u011_find_nr, u011_sample_rate, b_max_base_rcds, b_processed_count, nf_size, nf_pos, nf_type)

                        ' An abort or end of file switches to the summary pages, which still need
                        ' at least one more page.
                        If Abort <> 0 Then
                            time_to_do_final_totals = True
                            what_page_to_print()
                            If do_i_print_this_page = True Then
                                e.HasMorePages = True
                            End If
                            doing_multi_pages = True
                            Exit Do
                        End If
                        If EOFile <> 0 Then
                            time_to_do_final_totals = True
                            what_page_to_print()
                            If do_i_print_this_page = True Then
                                e.HasMorePages = True
                            End If
                            doing_multi_pages = True
                            Exit Do
                        End If


                        ' On the first record, the bar maximum becomes the smaller of u011_find_nr
                        ' and b_max_base_rcds.
                        If progress_bar_max_set = False Then
                            progress_bar_max_set = True
                            If u011_find_nr < b_max_base_rcds Then
                                Form2.ProgressBar1.Maximum = u011_find_nr
                            Else
                                Form2.ProgressBar1.Maximum = b_max_base_rcds
                            End If

                            Form2.ProgressBar1.Value = 1
                            Form2.ProgressBar1.Refresh()
                            Form2.ProgressBar1.Update()
                            Form2.ProgressBar1.BringToFront()
                            Form2.Activate()
                            Form2.Visible = True

                        End If
                        'THE CODE HERE IS GONNA BLOW THE PROGRESS BAR.VALUE...SO ALTER SO DOES NOT GO TO A HIGHER VALUE THAN IT SHOULD
                        If Form2.ProgressBar1.Value < Form2.ProgressBar1.Maximum Then
                            ' With a small find count the bar moves one step per record. Otherwise
                            ' it moves by b_processed_count, clamped so it never passes Maximum.
                            If u011_find_nr < b_max_base_rcds Then
                                Form2.ProgressBar1.Value = Form2.ProgressBar1.Value + 1
                            Else
                                Form2.ProgressBar1.Value = Math.Min(Form2.ProgressBar1.Value + b_processed_count, Form2.ProgressBar1.Maximum)
                            End If
                        End If

                        ' Format_Print_Line fills the shared line variable and also adds this
                        ' record to the running statistics and scratch files.
                        Format_Print_Line()

                        yPos = y + (linesPerPage * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, yPos, New StringFormat())
                        End If
                        linesPerPage = linesPerPage + 1
                        ' Rows are grouped in fives: after the fifth row counter exceeds 4, and
                        ' one extra line is skipped as a gap.
                        counter = counter + 1
                        'Use this to print 5 lines at a time...SRD
                        If counter > 4 Then
                            linesPerPage = linesPerPage + 1
                            counter = 0
                        End If
                        ' The page breaks six lines before the margin limit. With pageLines 100,
                        ' the row that brings linesPerPage to 95 is the last on the page.
                        If linesPerPage > (pageLines - 6) Then
                            what_page_to_print()
                            If do_i_print_this_page = True Then
                                e.HasMorePages = True
                            End If
                            doing_multi_pages = True
                            Exit Do
                        End If
                    Loop
                End If
                'this prints lower rectangle horz line and page number line

                linesPerPage = 80
                yPos = y + (linesPerPage * printFont.GetHeight(e.Graphics))
                what_page_to_print()

                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen3, x, yPos, x + 775, yPos)
                End If
                linesPerPage = linesPerPage + 1
                'print page # count
                line = "  " & Format(srl, "000") & "  -  " & rtn.WipeOut(Mid(sales_ratio_line(srl), 1, 40)) & Space(61) & "Page " & Format(print_page_count, "##")
                ' The footer shows srl as three digits, the first 40 characters of that
                ' sales_ratio_line entry and the page number. For example: "  001  -  <name>" then
                ' 61 spaces and "Page 3".
                yPos = y + (linesPerPage * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x, yPos, New StringFormat())
                End If
                ' what_page_am_i_on drives the range check below, and print_page_count drives the
                ' page number in the next footer.
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                ' The progress form is reshown after each page so it stays in front during
                ' printing.
                Form2.ProgressBar1.Refresh()
                Form2.ProgressBar1.Update()
                Form2.ProgressBar1.BringToFront()
                Form2.Activate()
                Form2.Visible = True
                'CHECK IF PAGE RANGE IS DEFINED
                'IF it is then stop if last page, if not then reset "more to print" to go on
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    'same logic as"all"
                    Exit Do
                ElseIf PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    ' With a range set: past ToPage, printing ends and the record source is
                    ' closed. Once the page counter passes FromPage, the sub returns and the next
                    ' page starts as a new event. Otherwise the loop renders the next skipped page
                    ' on the same Graphics.
                    e.HasMorePages = False
                    Call rtn.Btrieve_Close(Abort, EOFile)
                    Exit Do
                ElseIf what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    'go to next page...
                    Exit Sub
                End If
                ' Position and line counters are reset so the next page rendered in this same call
                ' starts at the top.
                pageLines = 0
                yPos = 0
                linesPerPage = 0
                x = 10.0
                y = 50.0
            Loop

        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one detail row in line from the sales_ratio_data column descriptors and the record
    ''' buffers in rtn.DBuf. Along the way it adds the record to the ratio totals and writes the
    ''' scratch-file records used by the summaries.
    ''' </summary>
    Public Sub Format_Print_Line()
        Dim value_string, value_format As String
        Dim packed_value As Byte
        Dim wrk_double_value As Double
        Dim small_integer_value As Short
        Dim small_single_value As Single
        Dim assessed_value As Double
        Dim sales_price As Double
        Dim this_ratio As Single
        Dim print_stg As String
        Dim packed_name As String
        Dim packed_value_string As String
        Dim sbk_item_value(10, 1) As String
        Dim print_string As String
        ' line is cleared so each row is built from an empty string.
        line = Nothing
        Try

            For srd = 1 To sales_ratio_data_max_tables
                ' Each descriptor is a fixed-layout string: character codes at positions 1, 2, 44
                ' and 46 give card type, item number, field size and start position. Positions
                ' 3–22 hold the name and 23–43 the format.
                srd_card_type = Asc(Mid(sales_ratio_data(srd), 1, 1))
                srd_item_nr = Asc(Mid(sales_ratio_data(srd), 2, 1))
                srd_item_name = rtn.WipeOut(Mid(sales_ratio_data(srd), 3, 20))
                srd_data_format = rtn.WipeOut(Mid(sales_ratio_data(srd), 23, 21))
                srd_data_field_size = Asc(Mid(sales_ratio_data(srd), 44, 1))
                srd_data_starting_pos = Asc(Mid(sales_ratio_data(srd), 46, 1))

                ' Card type 51 produces the computed ratio column. The assessed value comes from
                ' buffer 1 and the sales price from buffer 7, each at the field chosen in the list
                ' boxes.
                If srd_card_type = 51 Then
                    value_string = Mid(rtn.DBuf(1), nf_pos(0, selected_assessed_value - 1), nf_size(0, selected_assessed_value - 1))
                    assessed_value = rtn.Convert_String_to_Double(value_string)
                    TotalAssessedValue = TotalAssessedValue + assessed_value

                    value_string = Mid(rtn.DBuf(7), nf_pos(6, selected_sales_price - 1), nf_size(6, selected_sales_price - 1))
                    sales_price = rtn.Convert_String_to_Double(value_string)
                    TotalSalePrice = TotalSalePrice + sales_price

                    RecordCount = RecordCount + 1

                    If sales_price = 0 Then
                        ' A zero price cannot give a ratio, so the row shows 0.00 and the record
                        ' is counted in INV instead of the ratio sums.
                        value_format = Format(0, "###0.00")
                        line = line & Prep_Size(value_format, srd_data_field_size) & " "
                        INV = INV + 1
                        'set sales ratio amount to 0
                        FilePut(13, CSng(0))
                        ' The zero record keeps the same leading layout: Single 0 then two Double
                        ' 0 values, with 300 spaces in place of the break values.
                        FilePut(13, CDbl(0))
                        FilePut(13, CDbl(0))
                        FilePut(13, Space(300), , False)
                    Else
                        ' For example, assessed 90000 over price 100000 gives a ratio of 0.9,
                        ' printed as "0.90" and counted in RatiosLT1.
                        this_ratio = assessed_value / sales_price
                        value_format = Format(this_ratio, "###0.00")
                        line = line & Prep_Size(value_format, srd_data_field_size) & " "

                        SumRatios = SumRatios + this_ratio
                        SumSqRatios = SumSqRatios + (this_ratio * this_ratio)

                        ' Ratios between 0.9999 and 1.0001 count as equal to 1, so floating-point
                        ' noise does not push exact matches into the other counts.
                        Select Case this_ratio
                            Case Is < 0.9999F
                                RatiosLT1 = RatiosLT1 + 1
                            Case Is > 1.0001F
                                RatiosGT1 = RatiosGT1 + 1
                            Case Else
                                RatiosEQ1 = RatiosEQ1 + 1
                        End Select

                        ' The ratio is written as a Single, followed by the assessed value and
                        ' price as Doubles, in the order the summary routines read them.
                        FilePut(13, this_ratio)
                        FilePut(13, assessed_value)
                        FilePut(13, sales_price)

                        ' Format_Break_Fields fills column 1 of sbk_item_value for breaks 1 to 10,
                        ' and those ten strings complete this sale's record.
                        Call Format_Break_Fields(sbk_item_value)
                        For hws = 1 To 10
                            FilePut(13, sbk_item_value(hws, 1), , False)
                        Next

                        'Below is Chi sqr file stuff
                        FilePut(16, this_ratio)
                        ' The chi file holds each non-zero ratio followed by a zero character as a
                        ' separator.
                        FilePut(16, Chr(0))

                    End If
                Else

                    ' A missing card ends the row here, so the columns after it stay blank for
                    ' this record.
                    If rtn.DBuf(srd_card_type) = Nothing Then 'no card of this type was on file
                        Exit Sub
                    End If

                    ' The stored field type decides the decoding: 1 character, 2 short integer, 3
                    ' single, 4 double and 5 a single byte.
                    Select Case nf_type(srd_card_type - 1, srd_item_nr - 1)
                        Case 1 'character,
                            packed_name = Mid(rtn.DBuf(srd_card_type), nf_pos(srd_card_type - 1, srd_item_nr - 1), nf_size(srd_card_type - 1, srd_item_nr - 1))
                            packed_name = rtn.WipeOut(packed_name)

                            ' Text is cut to the field size and padded with spaces. For example,
                            ' "SMITH" in a field of 8 becomes "SMITH" plus the separator and three
                            ' spaces.
                            line = line & Mid(packed_name, 1, srd_data_field_size) & " "
                            If Len(packed_name) < srd_data_field_size Then
                                Dim hws As Integer
                                hws = srd_data_field_size - Len(packed_name)
                                line = line & Space(hws)
                            End If

                        Case 2 'integer
                            packed_value_string = Mid(rtn.DBuf(srd_card_type), nf_pos(srd_card_type - 1, srd_item_nr - 1), nf_size(srd_card_type - 1, srd_item_nr - 1))
                            small_integer_value = rtn.Convert_String_to_Integer(packed_value_string)

                            value_format = Prep_Format(srd_data_format)

                            ' Numeric columns use the descriptor's format after Prep_Format, then
                            ' Prep_Size fits the result to the column width.
                            value_string = Format(small_integer_value, value_format)
                            line = line & Prep_Size(value_string, srd_data_field_size) & " "

                        Case 3 'float (single)
                            packed_value_string = Mid(rtn.DBuf(srd_card_type), nf_pos(srd_card_type - 1, srd_item_nr - 1), nf_size(srd_card_type - 1, srd_item_nr - 1))

                            small_single_value = rtn.Convert_String_to_Single(packed_value_string)

                            value_format = Prep_Format(srd_data_format)

                            value_string = Format(small_single_value, value_format)
                            line = line & Prep_Size(value_string, srd_data_field_size) & " "

                        Case 4 '8 byte float BCD money type
                            packed_value_string = Mid(rtn.DBuf(srd_card_type), nf_pos(srd_card_type - 1, srd_item_nr - 1), nf_size(srd_card_type - 1, srd_item_nr - 1))

                            wrk_double_value = rtn.Convert_String_to_Double(packed_value_string)

                            value_format = Prep_Format(srd_data_format)

                            value_string = Format(wrk_double_value, value_format)
                            line = line & Prep_Size(value_string, srd_data_field_size) & " "

                        Case 5 'Byte
                            ' The byte value is the character code of the first character in that
                            ' slice.
                            packed_value = Asc(Mid(rtn.DBuf(srd_card_type), nf_pos(srd_card_type - 1, srd_item_nr - 1), nf_size(srd_card_type - 1, srd_item_nr - 1)))

                            line = line & Prep_Size(packed_value, srd_data_field_size) & " "
                    End Select
                End If

            Next

        Catch ex As Exception
            ' A failure is shown to the user, and line keeps whatever part of the row was built
            ' before it.
            MsgBox("Format_Print_Line rtn failed: " & ex.ToString)
        End Try

    End Sub


End Class
