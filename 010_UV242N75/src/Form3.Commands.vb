Option Strict Off
Option Explicit On
Partial Public Class Form3
	Inherits System.Windows.Forms.Form

    Public Sub Display_Lines()
        '****     'Display_Lines' rtn
        Try
            ' LSet pads or cuts each line to exactly 80 characters. disp_line must have an upper
            ' bound of at least 24, and element 0 is not shown.
            txt_line_01.Text = LSet(disp_line(1), 80)
            txt_line_02.Text = LSet(disp_line(2), 80)
            txt_line_03.Text = LSet(disp_line(3), 80)
            txt_line_04.Text = LSet(disp_line(4), 80)
            txt_line_05.Text = LSet(disp_line(5), 80)
            txt_line_06.Text = LSet(disp_line(6), 80)
            txt_line_07.Text = LSet(disp_line(7), 80)
            txt_line_08.Text = LSet(disp_line(8), 80)
            txt_line_09.Text = LSet(disp_line(9), 80)
            txt_line_10.Text = LSet(disp_line(10), 80)
            txt_line_11.Text = LSet(disp_line(11), 80)
            txt_line_12.Text = LSet(disp_line(12), 80)
            txt_line_13.Text = LSet(disp_line(13), 80)
            txt_line_14.Text = LSet(disp_line(14), 80)
            txt_line_15.Text = LSet(disp_line(15), 80)
            txt_line_16.Text = LSet(disp_line(16), 80)
            txt_line_17.Text = LSet(disp_line(17), 80)
            txt_line_18.Text = LSet(disp_line(18), 80)
            txt_line_19.Text = LSet(disp_line(19), 80)
            txt_line_20.Text = LSet(disp_line(20), 80)
            txt_line_21.Text = LSet(disp_line(21), 80)
            txt_line_22.Text = LSet(disp_line(22), 80)
            txt_line_23.Text = LSet(disp_line(23), 80)
            txt_line_24.Text = LSet(disp_line(24), 80)

        Catch excep As Exception
            ' Any failure to show the screen ends the program through Quit_Valgen.
            MsgBox("Display_Lines rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try

    End Sub 'Display_Lines

    Private Sub Button_Display_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Display.Click
        '****     'Button_Display_Click' rtn

        '*** Create display line from numrow/col text input

        Try
            disp_index = 1
            Do
                ' Only the row equal to num_row changes. A row outside 1-24 changes nothing.
                If num_row.Value = disp_index Then
                    Dim str1, str2, temp_string As String

                    ' This overlays txt_disp onto the line starting at column num_col. With column
                    ' 5 and "ABC", characters 1-4 are kept, "ABC" fills 5-7, and the old text
                    ' resumes at 8. If the line is shorter than num_col - 1, the text lands before
                    ' num_col.
                    str1 = Mid(disp_line(disp_index), 1, CInt(num_col.Value - 1))
                    str2 = Mid(disp_line(disp_index), CInt(num_col.Value + Len(Me.txt_disp.Text)))
                    temp_string = str1 & Mid(Me.txt_disp.Text, 1, Len(Me.txt_disp.Text)) & str2
                    ' The line is cut back to 80 characters, so text that runs past column 80 is
                    ' dropped.
                    disp_line(disp_index) = Mid(temp_string, 1, 80)
                End If
                disp_index = disp_index + 1
            Loop Until disp_index > 24

            '*** Call rtn to update lines onto screen
            Display_Lines()

        Catch excep As Exception
            MsgBox("Button_Display_Click rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try

    End Sub

    Private Sub Button_Clear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Clear.Click
        '****     'Button_Clear_Click' RTN
        Try
            Clear_Disp_Lines()

        Catch excep As Exception
            MsgBox("Button_Clear_Click rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try

    End Sub

    Private Sub Button_Step_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Step.Click
        '****     'Button_Step_Click'  Debugger Step execute only one TBL Command
        Try
            ' A step is only allowed from a paused run that has not finished.
            If stepping = False Then
                If paused = False Then
                    MsgBox("You must pause first before doing a Debug Step")
                    Exit Sub
                End If

                If processed_quit = True Then
                    MsgBox("Already Finished")
                    Exit Sub
                End If

                stepping = True
                lbl_status.Text = "Status = Debugging Step mode"
                ' The buttons are disabled for the whole step, so they cannot start a second run
                ' or step before Execute_Commands returns.
                Button_Step.Enabled = False
                Button_Pause.Enabled = False
                Button_Quit.Enabled = False
                ' DoEvents lets the new status text and button states paint before
                ' Execute_Commands takes over the UI thread.
                My.Application.DoEvents()
                Execute_Commands()
                lbl_status.Text = "Status = Debug Step PAUSE"
                Button_Step.Enabled = True
                Button_Pause.Enabled = True
                Button_Quit.Enabled = True

                If processed_quit Then
                    lbl_status.Text = "Status = Finished"
                End If

                stepping = False
            Else
                stepping = False
            End If


        Catch excep As Exception
            MsgBox("Button_Step_Click rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try

    End Sub

    Private Sub Button_Pause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button_Pause.Click
        Try
            doing_preview = False
            Process_Button_Pause()

        Catch excep As Exception
            MsgBox("Button_Pause_Click rtn failed: " & excep.ToString)
            Quit_Valgen()
        End Try

    End Sub
    Public Sub Process_Button_Pause()
        '****     'Process_Button_Pause'

        Dim cdma As System.Drawing.Printing.PaperSize
        Dim cdmb As System.Drawing.Printing.PaperSize
        cdma = New System.Drawing.Printing.PaperSize("x", 850, 800) 'Creates PaperSize for 8.5 x 8 inches 
        cdmb = New System.Drawing.Printing.PaperSize("x", 1100, 800) 'Creates PaperSize for 11 x 8 inches 

        Try
            If paused Then

                If processed_quit Then
                    Dim mbr As MsgBoxResult
                    mbr = MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)
                    If mbr = MsgBoxResult.Yes Then
                        'Get rid of prior paused info
                        disp_index = 1
                        Do
                            ' All 24 lines are blanked before the rerun, so output from the
                            ' previous run does not stay on screen.
                            disp_line(disp_index) = Space(80)
                            disp_index = disp_index + 1
                        Loop Until disp_index > 24
                        Call Display_Lines()
                        Call Form1.rtn.Btrieve_Close(Abort, EOFile)
                        ' The command sequence restarts at 1, and processed_quit and Exitrun are cleared
                        ' so the run loop below can enter again.
                        current_command_seq_nr = 1
                        processed_quit = False
                        Exitrun = 0
                    Else
                        Exit Sub
                    End If
                End If

                '*** Set paused to false to enable Execute_Commands to run
                paused = False
                Button_Pause.Text = "Pause"
                If debug_turned_on Then
                    lbl_status.Text = "Status = Debugging"
                Else
                    lbl_status.Text = "Status = Running"
                End If
                Button_Quit.Enabled = False
                Button_Step.Enabled = False

                Call Initial_Screen()

                '*** Clear display and then execute cmds
                Call Cmd_Display()

                ' The message box holds the run until the operator confirms the screen set up
                ' above.
                MsgBox("Click OK to Continue")

                '*** Restart Execute_Command rtn
                Do While paused = False And processed_quit = False And Exitrun = 0

                    If Me.Printer Then
                        print_page_count = 1
                        what_page_am_i_on = 1

                        '*** Flag used in Printing procedure to see whether to actually print a given page.
                        do_i_print_this_page = True

                        '*** Change PrintDialog to allow choosing a page-range.
                        PrintDialog1.AllowSomePages = True

                        '*** Change PrintDialog to show help
                        PrintDialog1.ShowHelp = True

                        '*** Have to set the PrintDialog's Document property to the PrintDocument we'll 
                        '*** use to actually print the thing...
                        PrintDialog1.Document = PrintDocument1

                        PrintDocument1.DocumentName = "Univers"

                        ' Output device 4 prints landscape on the 11 x 8 inch size. Any other
                        ' value prints portrait on 8.5 x 8.
                        If Form4.ud_parm_output_device = 4 Then
                            PrintDocument1.DefaultPageSettings.Landscape = True 'Prints in Landscape Mode 
                            PrintDocument1.DefaultPageSettings.PaperSize = cdmb 'Sets the paper to size specified 
                        Else
                            PrintDocument1.DefaultPageSettings.Landscape = False 'Prints in Portrait Mode 
                            PrintDocument1.DefaultPageSettings.PaperSize = cdma 'Sets the paper to size specified 
                        End If

                        '*** Set Simplex (print one side of page) if applicable.
                        Dim bCanDuplex As Boolean = PrintDocument1.DefaultPageSettings.PrinterSettings.CanDuplex      'Checks if printer has the capability to print duplex 
                        ' Duplex is only set on printers that report they can duplex.
                        If bCanDuplex = True Then
                            PrintDocument1.DefaultPageSettings.PrinterSettings.Duplex = System.Drawing.Printing.Duplex.Simplex
                        End If

                        '*** Set fonts
                        printFont = New System.Drawing.Font("Courier New", 7)
                        font_height = printFont.GetHeight
                        font_width = printFont.Size
                        ' This sets the row step to 12.5 whatever GetHeight returned. font_width
                        ' holds the point size 7.
                        font_height = 12.5

                        '****  Execute_Commands  routine ****
                        Call Execute_Commands()

                    Else
                        '****  Execute_Commands  routine ****
                        Call Execute_Commands()
                    End If
                Loop
                ' A finished or canceled run gives up the sales set and its index.
                If processed_quit Or Exitrun <> 0 Then FileClose(14, 15)

                Button_Quit.Enabled = True
                lbl_status.Text = "Status = Normal PAUSE"

                If processed_quit Then
                    lbl_status.Text = "Status = Finished"
                    Button_Pause.Text = "Run"
                    paused = True
                End If

            Else
                ' Pausing only sets the flag. The run loop sees it after the current
                ' Execute_Commands call returns.
                paused = True
                Button_Pause.Text = "Run"
                Button_Quit.Enabled = False
                lbl_status.Text = "Status = Pausing..."
                PauseRpt = -1
            End If

        Catch excep As Exception
            MsgBox("Process_Button_Pause rtn failed: " & excep.ToString)

        End Try

    End Sub

    Public Sub Execute_Commands()
        '****     'Execute_Commands' rtn

        Dim exe_response_2 As System.Windows.Forms.DialogResult

        Try
            '*** Clear temp_selfil_line char(123) pos so it knows when end of the 79 byte cmd
            Mid(temp_selfil_line, 123, 1) = Chr(0)

            Call Form1.rtn.SelFil(Abort, ErStat, ErMsg, EOFile, Eoc, temp_selfil_line, temp_chain_selfil_line, Form1.u011_key_nr, Form1.u011_low_value, Form1.u011_high_value, Form1.u011_find_nr, Form1.u011_sample_rate, b_max_base_rcds, b_processed_count, Form1.nf_size, Form1.nf_pos, Form1.nf_type)

            ' A nonzero Abort or EOFile skips the display, file opening and processing.
            If Abort = 0 And EOFile = 0 Then
                '*** EOF will occur when read thru all selected recs

                If Me.progress_bar_max_set = False Then
                    progress_bar_max_set = True
                    Me.ProgressBar1.Maximum = 1000
                    Me.ProgressBar1.Value = 1
                Else
                    '*** Don't reset it
                End If
                ' The bar wraps and does not track b_max_base_rcds. On the first call it is set to
                ' 1 and then stepped to 2. When it reaches 1000, one call clears the flag without
                ' stepping, and the next call starts it again at 1.
                If Me.ProgressBar1.Value < Me.ProgressBar1.Maximum Then
                    Me.ProgressBar1.Value += 1
                    My.Application.DoEvents()
                Else
                    progress_bar_max_set = False
                End If

                '***  Display Location and then total run time
                display_string = "Parcel = "
                row_value = 5
                col_value = 5
                Call Cmd_Display()
                gen_card = 1
                gen_item = 2
                ' DBuf is indexed from 1, but nf_pos and nf_size are indexed from 0. Card 1, item
                ' 2 reads nf_pos(0, 1) and nf_size(0, 1).
                display_string = Mid(Form1.rtn.DBuf(gen_card), Form1.nf_pos(gen_card - 1, gen_item - 1), Form1.nf_size(gen_card - 1, gen_item - 1))
                row_value = 5
                col_value = 14
                Call Cmd_Display()

                '*** Must open generated files here if first time thru
                If CLUST_FLG Then
                    ' Format pads the number to three digits, so ul = 7 gives m241dat & "007.NDX".
                    univers_nbhd_file_id = Form1.rtn.m241dat & (Format(Form1.ul, "000")) & ".NDX"
                    univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id
                    ' FileOpen raises an error if file number 14 is already open, so this must not
                    ' run twice without a close in between.
                    FileOpen(14, univers_nbhd_pathfile, OpenMode.Binary)
                    ' Short plus Integer widens to Integer, so a record length of 120 gives 128.
                    file14_rcd_len = nbhd_rcd_lgth + 8
                End If

                univers_generate_file_id = Form1.rtn.m241dat & (Format(Form1.ul, "000")) & ".DAT"
                univers_generate_pathfile = Form1.data_path & univers_generate_file_id
                ' File number 15 follows the same rule as 14: opening it while it is still open
                ' raises an error.
                FileOpen(15, univers_generate_pathfile, OpenMode.Binary)
                file15_rcd_len = existing_sales_set_len

                If Printer Then
                    If doing_preview = True Then
                        PrintPreviewDialog1.Document = PrintDocument1
                        PrintPreviewDialog1.SetDesktopLocation(0, 0)
                        ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                        PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                        PrintPreviewDialog1.ShowDialog()
                        PrintDocument1.PrintController = New Drawing.Printing.StandardPrintController
                    Else
                        exe_response_2 = PrintDialog1.ShowDialog
                        If exe_response_2 = Windows.Forms.DialogResult.OK Then
                            PrintDocument1.Print()
                        End If
                    End If
                Else
Start_Loop_1:
                    ' EOFile and Exitrun are Integers, so Not works bitwise: Not 0 is -1 (true)
                    ' and Not -1 is 0 (false), but Not 1 is -2, which still counts as true. These
                    ' flags must therefore hold only 0 or -1, as the print handler below sets
                    ' them.
                    If ErStat = 0 And Not EOFile And Not Exitrun Then
                        '****  Do_While  routine ****
                        Do_While(Nothing, Nothing)
                        ' Nothing in this loop changes ErStat, EOFile or Exitrun, so each Do_While
                        ' pass must leave one of them nonzero for the loop to end.
                        GoTo Start_Loop_1
                    End If
                End If
            End If
            ' This is set after any pass that returns normally, even when SelFil gave Abort or
            ' EOFile and nothing was opened. If an exception is caught, it is also set, so the
            ' caller's loop ends instead of calling Execute_Commands again.
            processed_quit = True

        Catch excep As Exception
            MsgBox("Execute_Commands rtn failed: " & excep.ToString)
            processed_quit = True
        End Try

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '****     'PrintDocument1_PrintPage' rtn


        Try
            Call Do_While(sender, e)

            ' When Do_While leaves HasMorePages False, both flags are set to -1. This ends the
            ' Start_Loop_1 test and the outer run loop.
            If e.HasMorePages = True Then

            Else
                EOFile = -1
                Exitrun = -1
            End If


        Catch excep As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & excep.ToString)
        End Try

    End Sub

End Class
