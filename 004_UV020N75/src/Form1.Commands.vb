Option Strict Off
Option Explicit On
Imports Univers.ErrorLog
Imports Univers.BTRV
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            ' The common block parameter is written out before exiting. The returned status is not
            ' checked.
            rtn.z_cbf_param(1) = "000"
            return_value = rtn.Put_Common_Block_File
            Application.Exit()
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        Try
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ' Characters 2 to 4 of the item text are taken as a one-based card number and turned
            ' into a zero-based index. For example, "003" there gives index 2. Non-numeric text
            ' makes CInt throw, which ends up in the message box below.
            nc_index = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3)) - 1

            '2001-05-01 change made was to change "NC" to nc_card_name.
            Form2.Label1.Text = nc_card_name(nc_index) + " Factor Editor"   '2001-04-25
            '2001-05-01 change made was to put in next two lines
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Format_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Format.Click
        Try

            Form3.SetDesktopLocation(0, 0)
            Form3.Visible = True
            Form3.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Format_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Cats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cats.Click
        Try
            Call Process_Level_Names()
            Form4.SetDesktopLocation(0, 0)
            Form4.Visible = True
            Form4.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("Button_Cats_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A button raises no Click for the right button, so a right press here is the only path that
    ''' sets preview mode. A left click goes through Button_Print_Click and clears it.
    ''' </summary>
    Private Sub Button_Print_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Print.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                doing_preview = True
                Call Disable_For_Print()
            End If
        Catch ex As Exception
            MsgBox("Button_Print_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        Try
            doing_preview = False
            Call Disable_For_Print()
        Catch ex As Exception
            MsgBox("Button_Print_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Disable_For_Print()
        Try
            '2001-05-02 changes made to enable / disable some buttons
            ListBox1.Enabled = False
            Button_Format.Enabled = False
            Button_Print.Enabled = False
            Button_Modify.Enabled = False
            Button_Cats.Enabled = False
            Button_Quit.Enabled = False
            GB_Print_Selection.Visible = True
        Catch ex As Exception
            MsgBox("Disable_For_Print rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Enable_For_Maintenance()
        Try
            ListBox1.Enabled = True
            Button_Format.Enabled = True
            Button_Print.Enabled = True
            Button_Modify.Enabled = True
            Button_Cats.Enabled = True
            Button_Quit.Enabled = True
            GB_Print_Selection.Visible = False

        Catch ex As Exception
            MsgBox("Enable_For_Maintenance rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Process_Print_Button()
        Try


            ' Page counters restart for every job so a new print or preview begins at page 1.
            print_page_count = 1
            what_page_am_i_on = 1
            do_i_print_this_page = True

            '2001-04-23 change made was to change "Cmd_Print_Item" to use which_to_print
            'that way we can use "NC" as an index to an array of card names
            Select Case which_to_print     'set variable in Form3 that actived this sub
                ' Only detail and category reports accept a page range. A which_to_print value not
                ' listed keeps the previous AllowSomePages setting.
                Case "d"
                    PrintDialog1.AllowSomePages = True      '2001-04-16
                Case "c"
                    PrintDialog1.AllowSomePages = True      '2001-04-23
                Case "s"
                    PrintDialog1.AllowSomePages = False
                Case "f"
                    PrintDialog1.AllowSomePages = False
            End Select

            PrintDialog1.ShowHelp = True
            PrintDialog1.Document = PrintDocument1
            PrintDocument1.DocumentName = "Univers"

            If set_landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If

            ' Courier New is monospaced, so space-padded report lines keep their columns.
            printFont = New Font("Courier New", 7)
            ' Overwrites any card index chosen from the list before the job runs.
            nc_index = 1

            If doing_preview = True Then     'it was a RMB click
                'set_landscape instructions determine if the preview or print is
                'portrait or landscape.
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.SetDesktopLocation(0, 0)    '6JE2000
                ' Mono's preview keeps a controller the print dialog left, and leaves its own for the next Print.
                PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController
                PrintPreviewDialog1.ShowDialog()
                PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController

                '6JE2000 instruction uncommented
                '2001-05-07 change comments to allow Form2 to handle this.
                Form2.Close()
            Else
                ' On Cancel nothing prints and Form2 is left as it is.
                Dim result As DialogResult = PrintDialog1.ShowDialog()
                If result = DialogResult.OK Then      '2001-04-26
                    PrintDocument1.Print()      '2001-05-01
                    'need the next line to enable / disable keyboard to editting
                    '2001-05-03 comments were removed from the line below, to
                    'actually close Form2, moving form3.  Form2 closes, form3 opens.
                    Form2.Close()
                End If
            End If

            'trying these statements to get things to work correctly
            'on resetting the pages to print to defaults.
            PrintDialog1.PrinterSettings.FromPage = 0
            PrintDialog1.PrinterSettings.ToPage = 0
            PrintDialog1.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages

        Catch ex As Exception
            MsgBox("Process_Print_Button rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the in-memory card table back to nc_pathfile, keeping the existing header untouched.
    ''' </summary>
    Public Sub Unload_Table()       'was coded to not unload param_array.
        '2001-04-30 made change by comments out data elements that did not cause
        'changes to the number of records in the multi-record file.
        'Unfortunately, users change these data elements, and expect the multi file
        'to change when the factors in the category change

        Dim nc As Integer = 1
        Dim buff_pos As Integer = 0
        Try

            FileOpen(1, nc_pathfile, OpenMode.Binary)
            ' Binary FileGet of a string reads as many bytes as the string is long, so this skips
            ' the 48-byte header and leaves the file position on the first card record.
            bypass_buffer = Space(48)      '24 + 4 + 2 + 1 + 17
            'by pass the first record
            FileGet(1, bypass_buffer)

            'Now unload the other records
            For nc = 0 To 8
                ' Fields go out back to back with no separators: Short as 2 bytes, Byte as 1,
                ' strings as their raw characters. The order and each string's length must match
                ' the file layout, or every later record shifts.
                FilePut(1, nc_rcd_length(nc))
                FilePut(1, nc_max_card_factors(nc))
                FilePut(1, nc_creation_date(nc))
                FilePut(1, nc_last_mod_date(nc))
                ' The next two lines have to stay here, items get lost without them
                FilePut(1, nc_nr_of_factors(nc))
                FilePut(1, nc_nr_of_unused_bytes(nc))
                FilePut(1, nc_card_name(nc))
            Next nc

        Catch ex As Exception
            MsgBox("Unload_Table rtn failed: " & ex.ToString)
        Finally
            FileClose(1)
        End Try
    End Sub

    Private Sub ListBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        Try
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ' Same parsing as in Button_Modify_Click, so the two must follow the same list-item
            ' layout.
            nc_index = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3)) - 1

            'category selected, switch to Form2 (Cat editor)
            '2001-05-01 change made was to change "NC" to nc_card_name.
            Form2.Label1.Text = nc_card_name(nc_index) + " Factor Editor"   '2001-04-25
            '2001-05-01 change made was to put in next two lines
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False

        Catch ex As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        'when the user uses the RMB,
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Right-clicking clears the selection, so Modify or a double-click then shows the
                ' "select an item first" message.
                ListBox1.SelectedItem = Nothing
            End If

        Catch ex As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try
            ' When which_to_print matches none of these, nothing is drawn and HasMorePages stays
            ' False, giving a single empty page.
            Select Case which_to_print     'set in Form3 private var when coming here
                Case "d"
                    Call Print_Detail(sender, e)
                Case "s"
                    Call Print_Summary(sender, e)
                Case "c"
                    Call Print_Categoricals(sender, e)
                Case "f"
                    Call Print_Formats(sender, e)
            End Select

        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
