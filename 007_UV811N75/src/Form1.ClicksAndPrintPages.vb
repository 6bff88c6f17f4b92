' Handles the buttons and list box of the table list, and draws the printed pages. The copy,
' rename, run and double-click handlers each first cancel a pending add, then take the table
' number from characters 2 to 4 of the selected list item. Rename, run and double-click store that
' number in the shared ul, which the other forms and the print code read. Copy and rename show
' entry boxes and set a pending flag. Run and double-click open another form and hide this one.
' PrintDocument2 prints a binary file of 48-byte records across pages, carrying its place from
' page to page in brk_line_count, while PrintDocument1 chooses a detail or summary print from
' which_to_print.
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unlike rename and run, copy does not set ul or return_ul here; the selected number is only
    ''' shown in the confirmation text.
    ''' </summary>
    Private Sub Button_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Copy.Click
        Dim answer As MsgBoxResult
        Try
            If add_in_progress = True Then
                Call Add_Canceled()
            End If


            ' With no selection SelectedItem is Nothing, so the handler stops before Mid is called
            ' on it.
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If

            ' Mid(text, 2, 3) takes characters 2 to 4 of the list item, the three-digit table
            ' number.
            answer = MsgBox("OK to Copy " + display_program_name + " number " + Mid(ListBox1.SelectedItem.ToString, 2, 3) + "? ", MsgBoxStyle.YesNo, "Copy Confirmation")
            If answer = MsgBoxResult.No Then
                MsgBox("Copy Canceled")
                Exit Sub
            End If

            txt_add_table_nr.Visible = True
            txt_add_table_description.Visible = True
            Label5.Visible = True
            Label6.Visible = True

            txt_add_table_nr.Focus()
            ' The flag is set only after the user confirms and the boxes are shown, so a canceled
            ' copy leaves nothing pending.
            copy_in_progress = True

            ' AcceptsReturn lets an Enter press reach the text boxes, and both Enter flags are
            ' cleared so any press seen during this copy is a new one.
            txt_add_table_nr.AcceptsReturn = True
            txt_add_table_description.AcceptsReturn = True
            pressed_enter_in_nr_box = False
            pressed_enter_in_description_box = False

        Catch ex As Exception
            MsgBox("Button_Copy_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub Button_Rename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Rename.Click
        Try
            If add_in_progress = True Then
                Call Add_Canceled()
            End If
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ' CInt throws if characters 2 to 4 are not numeric, and the Catch below reports it;
            ' return_ul keeps the list position as well as the table number.
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            return_ul = ListBox1.SelectedIndex

            ' Prefills the box with the first 40 characters of the table's index line, passed
            ' through rtn.WipeOut, with trailing spaces trimmed.
            txt_add_table_description.Text = RTrim(rtn.WipeOut(Mid(univers_index_line(ul), 1, 40)))
            txt_add_table_description.Visible = True
            Label6.Visible = True

            txt_add_table_description.Focus()
            rename_in_progress = True

            txt_add_table_description.AcceptsReturn = True
            pressed_enter_in_description_box = False

        Catch ex As Exception
            MsgBox("Button_Rename_Click rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub Button_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Run.Click

        Try
            If add_in_progress = True Then
                Call Add_Canceled()
            End If
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            return_ul = ListBox1.SelectedIndex

            ' Form3 is placed at the top left of the screen before it is shown.
            Form3.SetDesktopLocation(0, 0)
            Form3.Visible = True

            ' If setting Visible still leaves Form3 hidden, this form stays on screen rather than
            ' both forms being hidden.
            If Form3.Visible = False Then
                Exit Sub
            End If
            Form3.Activate()
            Me.Visible = False

        Catch ex As Exception
            MsgBox("Button_Run_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub ListBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        Try
            If add_in_progress = True Then
                Call Add_Canceled()
            End If
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            return_ul = ListBox1.SelectedIndex
            ' For table 7 the label reads "Table : 007" followed by three spaces and the table's
            ' description.
            Form2.Label2.Text = "Table : " + Mid(ListBox1.SelectedItem.ToString, 2, 3) + "   " + rtn.WipeOut(Mid(univers_index_line(ul), 1, 40))
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False
        Catch ex As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        Try
            If add_in_progress = True Then
                Call Add_Canceled()
            End If
            ' A right click clears the selection, so the buttons then report that an item must be
            ' selected first.
            If e.Button = MouseButtons.Right Then

                ListBox1.SelectedItem = Nothing
            End If
        Catch ex As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        Dim row As Int32
        Dim pen As System.Drawing.Pen
        Dim x_coordinate As Single
        Dim y_cordinate As Single
        Dim line As String
        Dim x_field As String
        Dim card_nr As Byte
        Dim card_name As String


        Dim reverse As Boolean
        Dim start_key As String
        Dim initial_length As Int16
        Dim found_key_length As Int16
        Dim characters As String
        Dim allows_lower_case As Byte
        Dim decimal_positions As Byte
        Dim total_line_count As Integer
        row = 0

        '---------------------------------------------------
        Dim rect As Rectangle = e.MarginBounds
        x_coordinate = rect.Left
        rect = e.MarginBounds
        y_cordinate = rect.Top
        line = Nothing
        pen = New Pen(Color.Black, 1)
        ' brk_line_count is 0 on the first page, so printing starts at record 1; on a later page
        ' it holds the last record printed, so the count resumes one past it.
        total_line_count = brk_line_count + 1
        Try
            e.HasMorePages = False
            ' The file name is rtn.m811dat followed by ul as three digits, so table 7 gives a name
            ' ending in 007.
            print_ud_file_id_2 = rtn.m811dat + Format(ul, "000")
            print_ud_pathfile_2 = data_path + print_ud_file_id_2
            ' A missing file ends the job after this page because HasMorePages was set False
            ' above, and the pen is still disposed in Finally.
            If (System.IO.File.Exists(print_ud_pathfile_2)) Then
            Else
                MsgBox(display_program_name + " Data file " + Chr(13) + Chr(34) + print_ud_pathfile_2 + Chr(34) + Chr(13) + " doesnt exist.  ABORT Print", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            rect = e.MarginBounds

            Dim yPos As Single = 0
            ' Rows that fit between the margins, for example a 900-unit margin height with a
            ' 15-unit font line gives 60 rows.
            Dim linesPerPage As Single = rect.Height / printFont.GetHeight(e.Graphics)
            line = Space(17) + "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) + "Ver " & rtn.z_rpt_version

            ' Every row is drawn at the margin top plus row times the font's line height, so row
            ' alone sets the vertical position.
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
            row = row + 1
            line = DateString + Space(23) + display_program_name + " FILE" + Space(26) + TimeString
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
            row = row + 1
            line = Space(30) + univers_index_user_name
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
            row = row + 1
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawLine(pen, x_coordinate, yPos, x_coordinate + 500, yPos)
            row = row + 1
            ' With doing_multi_pages_2 set, the detail and column headings are left out, and only
            ' the header and footer are drawn.
            If doing_multi_pages_2 = True Then
                GoTo multi_pages
            End If      'on multi pages, do not print (dont see segments)


            line = ("Print Line Detail")    'for printing  has to be here to do it only once
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
            row = row + 1


            line = (" Line   Card     Item   Name                    Format               Size  Position")
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
            row = row + 1
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawLine(pen, x_coordinate, yPos, x_coordinate + 500, yPos)
            row = row + 1

            ' reverse marks file 1 as open from here until it is closed, so the Catch closes it
            ' only when it is actually open.
            FileOpen(1, print_ud_pathfile_2, OpenMode.Binary)
            reverse = True

            ' The first 48-byte block of the file is not a detail record; the seek below places
            ' record n at byte n*48+1, so record 1 starts at byte 49.
            x_field = Space(48)
            FileGet(1, x_field)
            ' A later page starts at the first record the page before had no room for.
            Seek(1, total_line_count * 48 + 1)
            ' Detail lines stop 3 rows short of linesPerPage, where the footer goes.
            Do While Not EOF(1) And row < linesPerPage - 3

                ' The fields read here take 1+1+20+21+2+2+1 bytes, exactly one 48-byte record, so
                ' each loop pass lands on the next record.
                FileGet(1, card_nr)
                FileGet(1, decimal_positions)
                characters = Space(20)
                FileGet(1, characters)
                start_key = Space(21)
                FileGet(1, start_key)
                FileGet(1, initial_length)
                FileGet(1, found_key_length)
                FileGet(1, allows_lower_case)
                ' Card numbers 1 to 9 map to nc_card_name entries 0 to 8; any other value prints
                ' four blanks instead of a name.
                If card_nr > 0 And card_nr < 10 Then
                    card_name = nc_card_name(card_nr - 1)
                Else
                    card_name = Space(4)
                End If
                line = Space(2) + Format(total_line_count, "00") + Space(4) + Format(card_nr, "00") + "=" + card_name + Space(3) + Format(decimal_positions, "000") + Space(3) + rtn.WipeOut(characters) + Space(4) + rtn.WipeOut(start_key) + Space(1) + Format(initial_length, "00") + Space(6) + Format(found_key_length, "000")
                yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())
                ' Each record uses two rows, leaving a blank row between detail lines.
                row = row + 2
                total_line_count = total_line_count + 1
            Loop
            ' At end of file the count is reset to 0 so the next print job starts at record 1.
            ' Otherwise a page that printed records 1 to 25 leaves total_line_count at 26 and
            ' stores 25, and the next page starts again at record 26.
            If EOF(1) Then
                brk_line_count = 0
            Else
                ' The records left when the page is full go on the next page.
                brk_line_count = total_line_count - 1
                e.HasMorePages = True
            End If

            FileClose(1)
            reverse = False
multi_pages:
            ' The footer goes on the first row past the detail rows, which stop 3 short of
            ' linesPerPage.
            row = CInt(Math.Ceiling(linesPerPage - 3))
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawLine(pen, x_coordinate, yPos, x_coordinate + 500, yPos)
            row = row + 1
            ' The footer repeats the table number and description, and the page counter advances
            ' once for each page drawn, including pages that skip the detail.
            line = "  " + Format(ul, "000") + "  -  " + rtn.WipeOut(Mid(univers_index_line(ul), 1, 40)) + Space(27) + "Page " + Format(print_page_count_2, "##")
            print_page_count_2 = print_page_count_2 + 1
            yPos = y_cordinate + (row * printFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, x_coordinate, yPos, New StringFormat())

        Catch ex As Exception
            ' An error ends printing of this page after the message, and HasMorePages keeps
            ' whatever value it held when the error was raised.
            MsgBox("PrintDocument2_PrintPage rtn failed: " + ex.ToString)
            If reverse = True Then
                FileClose(1)
            End If

        Finally
            ' Finally disposes the pen on every path, including the early Exit Sub when the data
            ' file is missing.
            pen.Dispose()
        End Try

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try

            ' Any value other than "d" or "s" draws nothing, and HasMorePages keeps its default of
            ' False, so the job ends.
            Select Case which_to_print
                Case "d"
                    Call Print_Detail(sender, e)

                Case "s"
                    Call Print_Summary(sender, e)

            End Select
        Catch ex As Exception
            MsgBox("PrintDocument1_PrintPage rtn failed: " + ex.ToString)
        End Try
    End Sub

End Class
