' Runs one report, from the Start button through printing. The start handler checks each of the 48
' user-defined field slots against the card types in selfil_card_type, then either shows Form3 or
' sets up PrintDocument1 and opens the preview or print dialog. Each PrintPage event gets the next
' record with rtn.SelFil, moves the progress bar, and waits until the record's commands are done,
' an eject is pending or the user aborts. Page numbers and the dialog's FromPage and ToPage decide
' which pages are drawn and when the Btrieve file is closed. The helpers size text for columns,
' build numeric format masks and report command errors.
Imports System.Drawing.Printing
Imports Univers

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    Sub Process_Start_Button()

        ' PaperSize takes hundredths of an inch, so this page is 8.5 by 8 inches.
        Dim paper_size As PaperSize = New System.Drawing.Printing.PaperSize("x", 850, 800)

        Dim ud_field_pos As Boolean
        Dim card_idx As Integer


        Try

            ' processed_quit is left set by an earlier run; answering Yes closes the Btrieve file
            ' and restarts at command 1.
            If processed_quit Then

                Dim response As MsgBoxResult = MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)

                If response = MsgBoxResult.Yes Then
                    rtn.Btrieve_Close(Abort, EOFile)
                    current_command_seq_nr = 1
                    processed_quit = False

                Else
                    Exit Sub
                End If
            End If

            ' Each validation failure below turns the button back on before it exits; the Form3
            ' paths return with it still off.
            Button_Start.Enabled = False


            'APL 1159 check for card 9 factors
            For i = 1 To 48
                ud_field_pos = False
                ' The first character code of a slot is its card type; code 0 or 254 means the
                ' field is not used on this form.
                If Asc(Mid(Form2.ud_data_pre_format(i), 1, 1)) > 0 And Asc(Mid(Form2.ud_data_pre_format(i), 1, 1)) <> 254 Then 'is field marked to print on this form
                    If Asc(Mid(Form2.ud_data_pre_format(i), 1, 1)) = 9 Then
                        MsgBox("Factors from card 9 are not allowed in Comparable Sales")
                        Button_Start.Enabled = True
                        Exit Sub
                    Else
                        ' A slot whose code is 3 passes only if one of selfil_card_type(0) to
                        ' selfil_card_type(4) is 3.
                        For card_idx = 0 To 4
                            If Asc(Mid(Form2.ud_data_pre_format(i), 1, 1)) = selfil_card_type(card_idx) Then
                                ud_field_pos = True
                            End If
                        Next
                        If ud_field_pos = False Then
                            MsgBox("SelFil table does not have card type " & Asc(Mid(Form2.ud_data_pre_format(i), 1, 1)))
                            Button_Start.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If
            Next i

            'APL 1180

            If rb_output_screen.Checked = True Then

                ' Both the screen and printer choices hand off to Form3 and return, so the print
                ' setup below runs only when neither is checked.
                Form3.SetDesktopLocation(0, 0)
                Form3.Visible = True
                Form3.Activate()
                Me.Visible = False
                Return

            End If

            If rb_output_printer.Checked = True Then


                Form3.SetDesktopLocation(0, 0)
                Form3.Visible = True
                Form3.Activate()
                Me.Visible = False
                Return

            End If

            print_page_count = 1  ' should always be a number so set default page number to 1 here.
            what_page_am_i_on = 1
            do_i_print_this_page = True


            PrintDialog1.AllowSomePages = True
            PrintDialog1.ShowHelp = True


            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"

            PrintDocument1.DefaultPageSettings.Landscape = True

            PrintDocument1.DefaultPageSettings.PaperSize = paper_size


            ' On a printer that can duplex, output is forced to single-sided.
            Dim can_duplex As Boolean = PrintDocument1.DefaultPageSettings.PrinterSettings.CanDuplex
            If can_duplex = True Then
                PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = Drawing.Printing.Duplex.Simplex
            End If

            printFont = New Drawing.Font("Courier New", 10)

            font_height = printFont.GetHeight()
            font_width = printFont.Size

            ' The measured line height is replaced by a fixed 12.5, while font_width keeps the
            ' point size of 10.
            font_height = 12.5

            print_zero_values_mode = True



            If doing_preview Then
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New StandardPrintController
                ' Both the preview and Print raise PrintPage again for as long as the handler
                ' leaves HasMorePages True.
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New StandardPrintController
            Else

                Dim result As DialogResult = PrintDialog1.ShowDialog()

                If result = DialogResult.OK Then
                    PrintDocument1.Print()
                End If

            End If

            ' A FromPage of 0 is what PrintPage and what_page_to_print treat as "no page range",
            ' so the next run starts without one.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = PrintRange.AllPages


            Button_Start.Enabled = True

        Catch ex As Exception
            MsgBox("Process_Start_Button rtn failed: " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Each call is one page; its inner loop may also step through pages before FromPage without
    ''' returning, so those pages are passed over.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
        Handles PrintDocument1.PrintPage
        Try

            Dim stop_printing As Boolean

            Do

                linesPerPage = 0.0
                yPos = 0
                count = 0
                leftMargin = 0
                topMargin = 0

                e.HasMorePages = False

                linesPerPage = e.MarginBounds.Height / _
                    printFont.GetHeight(e.Graphics)

                stop_printing = False

                If processing_eject_command Then
                    processing_eject_command = False
                    line_count = 1
                    line = Nothing
                Else

                    did_one_s_line = False

                    ' Get the next command because the data read by the last command has been processed for one pass through.
                    rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, u011_key_nr, u011_low_value, u011_high_value, u011_find_nr, u011_sample_rate, b_max_base_rcds, b_processed_count, nf_size, nf_pos, nf_type)

                    If Abort Or EOFile Then
                        ' Vb7 (Dotnet) correctly detects printing the last line and doesn't generate another print page.
                        stop_printing = True
                    Else

                        If Not progress_bar_max_set Then  'set progress bar max = to total records on file

                            progress_bar_max_set = True

                            ' The bar's maximum is the smaller of the two counts. With
                            ' u011_find_nr 200 and b_max_base_rcds 500 the maximum is 200 and it
                            ' moves 1 per record; with 900 and 500 it is 500 and moves by
                            ' b_processed_count, capped at 500.
                            If u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Maximum = u011_find_nr
                            Else
                                ProgressBar1.Maximum = b_max_base_rcds
                            End If

                            ProgressBar1.Value = 1
                        End If

                        If ProgressBar1.Value < ProgressBar1.Maximum Then

                            If u011_find_nr < b_max_base_rcds Then
                                ProgressBar1.Value = ProgressBar1.Value + 1
                            Else
                                ProgressBar1.Value = Math.Min(ProgressBar1.Value + b_processed_count, ProgressBar1.Maximum)
                            End If

                            My.Application.DoEvents()

                        End If

                        ' Every new record runs the command list from the first command on a fresh
                        ' line.
                        current_command_seq_nr = 1
                        processed_all_commands = False
                        line_count = 1
                        line = Nothing
                    End If
                End If

                If Not stop_printing Then
                    ' Nothing inside this loop changes processed_all_commands; it ends when that
                    ' flag, user_abort or processing_eject_command is set outside it.
                    Do While processed_all_commands = False

                        If user_abort = True Then
                            stop_printing = True
                            Exit Do
                        End If

                        If processing_eject_command Then
                            Exit Do
                        End If
                    Loop
                End If


                ' At end of file, on an abort or when the user cancels, the page flags are updated
                ' and the job ends; otherwise another page is asked for.
                If stop_printing Then
                    ' Cancel all pending printing
                    what_page_to_print()
                    e.HasMorePages = False
                Else
                    e.HasMorePages = True
                End If

                ' Do we need to skip any pages because the user is printing a set of non-sequential pages?

                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                ' when user selects pages 3 - 5 they want to skip page 1 - 2
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    ' With no page range there is one pass per event. With FromPage 3 the first
                    ' event makes three passes, since the loop ends only once what_page_am_i_on
                    ' exceeds 3.
                    Exit Do
                End If
                ' With ToPage 5, print_page_count becomes 6 after the fifth page, and the file is
                ' closed and printing stops.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    ' Cancel all pending printing
                    e.HasMorePages = False
                    rtn.Btrieve_Close(Abort, EOFile)

                    Exit Sub
                End If


            Loop Until what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage

            ' We don't need to print a page so make another pass thru the print page procedure.

        Catch ex As Exception
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Makes line exactly col - 1 characters long so the next text starts at column col: with col
    ''' 10, "ABC" gets six spaces added and a longer line is cut to its first 9 characters.
    ''' </summary>
    Sub Prep_Line(ByVal col)

        Try
            If Len(line) > col - 1 Then
                line = Mid(line, 1, col - 1)
            Else

                Dim x As Integer
                x = Len(line)
                Do While x <> col - 1
                    line = line + " "
                    x = Len(line)
                Loop

            End If

        Catch ex As Exception
            MsgBox("Prep_Line rtn failed: " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Right-aligns a field by adding spaces in front: "42" at size 5 becomes "   42". A field
    ''' longer than the size makes Space raise an error, so the message appears and "err" is
    ''' returned.
    ''' </summary>
    Function Prep_Size(ByVal temp_field, ByVal temp_size)

        Dim x As Integer
        Dim pad_size As Integer
        Dim new_field As String

        Try

            x = Len(temp_field)
            If x = temp_size Then Return temp_field

            pad_size = temp_size - x
            new_field = Space(pad_size) & temp_field

            Return new_field

        Catch ex As Exception
            MsgBox("Prep_Size rtn failed: " & ex.ToString)

            Prep_Size = "err"

        End Try


    End Function


    ''' <summary>
    ''' Zeroes the digits after the point and the one before it, then keeps only the first $:
    ''' "$$,$$$.xx" becomes "$$,$$0.00" and then "$#,##0.00". A mask with no point has its last
    ''' character zeroed: "$$$$" gives "$##0".
    ''' </summary>
    Function Prep_Format(ByVal print_which_format)

        Dim count As Integer
        Dim format_len As Integer
        Dim num_format_pos As Integer


        Try

            ' Replace all $ in the format string with final digit

            print_which_format = RTrim(print_which_format)

            If InStr(print_which_format, ".") > 0 Then
                ' x.xx  make this 0.01
                num_format_pos = Len(print_which_format)
                Do

                    ' A point in the first position lets the index reach 0, and Mid then raises an
                    ' error, so "err" is returned.
                    If Mid(print_which_format, num_format_pos, 1) = "." Then
                        If num_format_pos > 1 Then
                            Mid(print_which_format, num_format_pos - 1, 2) = "0."
                            Exit Do
                        End If
                    Else
                        Mid(print_which_format, num_format_pos, 1) = "0"
                    End If
                    num_format_pos = num_format_pos - 1

                Loop

            Else
                Mid(print_which_format, Len(print_which_format), 1) = "0"
            End If


            count = 0
            For format_len = 1 To Len(print_which_format)
                If Mid(print_which_format, format_len, 1) = "$" Then
                    count = count + 1
                    If count > 1 Then
                        Mid(print_which_format, format_len, 1) = "#"
                    End If
                End If
            Next
            Return print_which_format

        Catch ex As Exception
            MsgBox("Prep_Format rtn failed: " & ex.ToString)

            Prep_Format = "err"

        End Try


    End Function


    Sub Display_Error_Msg()

        Dim errmsgBoxResult As MsgBoxResult
      
        Try

            ' The command number is right-aligned in 4 characters, so command 7 shows as "   7".
            errmsgBoxResult = MsgBox(disp_error_msg_txt & "  (" & disp_error_msg_variable & ")" & vbCr & "Current Command Line:" & vbCr & RSet(Format(current_command_seq_nr, "###0"), 4) & " " & RTrim(current_command_line) & vbCr & "Clicking Cancel will exit Report Generator Emulation", MsgBoxStyle.OkCancel, "Report Generator Exception Error")

            ' Cancel sets user_abort, which ends the wait loop in PrintPage and lets
            ' Process_Quit_Commands close the file.
            If errmsgBoxResult = MsgBoxResult.Cancel Then
                user_abort = True
                Process_Quit_Commands()
            End If

            Exit Sub

        Catch ex As Exception
            MsgBox("Display_Error_Msg rtn failed: " & ex.ToString)
        End Try


    End Sub


    Sub Process_Quit_Commands()
        Try

            ' The file is closed only when user_abort is set; otherwise the call does nothing.
            If user_abort Then
                rtn.Btrieve_Close(Abort, EOFile)
            End If


        Catch ex As Exception
            MsgBox("Process_Quit_Commands rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Marks whether the current page is inside the chosen range. With FromPage 3 and ToPage 5,
    ''' pages 2 and 6 are marked not to print and page 4 is printed; with FromPage 0 every page
    ''' prints.
    ''' </summary>
    Sub what_page_to_print()
        Try

            do_i_print_this_page = True

            If PrintDialog1.PrinterSettings.FromPage = 0 Then

                Exit Sub
            End If

            If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then


                If PrintDialog1.PrinterSettings.ToPage < what_page_am_i_on Then
                    do_i_print_this_page = False
                End If

            Else
                do_i_print_this_page = False
            End If


        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " & ex.ToString & " ABORTING")
        End Try

    End Sub


End Class
