' Draws the three-row page heading for printed listings and handles mouse actions on the file list
' box. Each header routine places a row at topMargin plus count times the font height. It calls
' what_page_to_print before each row so that do_i_print_this_page decides whether the row is
' drawn, and it advances the caller's count by reference either way. Double-clicking a list entry
' reads that file's record limits from its index line, fills Form2's label and switches to Form2.
Partial Public Class Form1c
    Inherits System.Windows.Forms.Form

    Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try

            Dim center_line As Integer
            Dim rpt_name As String


            line = Space(30) + "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" + _
            rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version

            ' yPos is recomputed from count rather than accumulated, so with a line height of 12
            ' and count 3 the row lands at topMargin + 36.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, _
                    Brushes.Black, leftMargin, _
                    yPos, New StringFormat())
            End If
            ' count advances even when the page is not drawn, so row positions on later pages stay
            ' the same whether or not earlier pages were output.
            count += 1

            ' rpt_name stays a single space when which_to_print is not c, d or o, giving a blank
            ' centred title.
            rpt_name = " "
            Select Case which_to_print
                Case "c"
                    rpt_name = RTrim(rtn.z_user_name) + "  Temporary Calculations Listing"
                Case "d"
                    rpt_name = RTrim(rtn.z_user_name) + "  REPORT GENERATOR REPORT       "
                Case "o"
                    rpt_name = RTrim(rtn.z_user_name) + "  Options Listing"
            End Select
            ' This centres the title in a 109-character line. A 41-character name gives (109 - 41)
            ' / 2 = 34 spaces on each side. For a 40-character name, 34.5 is rounded to an even
            ' number, giving 34.
            center_line = (109 - Len(rpt_name)) / 2
            line = DateString + Space(center_line) + rpt_name + _
            Space(center_line) + TimeString

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, _
                    Brushes.Black, leftMargin, _
                    yPos, New StringFormat())
            End If
            count += 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                ' The rule is drawn 775 units wide from the left margin on the third header row.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " + ex.ToString)
        End Try
    End Sub
    Sub Print_Top_Header_Summary(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try

            line = Space(30) + "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" + _
            rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, _
                    Brushes.Black, leftMargin, _
                    yPos, New StringFormat())
            End If
            count += 1

            ' The summary header pads the untrimmed user name with fixed runs of 41 and 42 spaces
            ' instead of computing a centre.
            line = DateString + Space(41) + rtn.z_user_name + Space(42) + TimeString

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, _
                    Brushes.Black, leftMargin, _
                    yPos, New StringFormat())
            End If
            count += 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " + ex.ToString)
        End Try

    End Sub
    Private Sub ListBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        Try

            ' Any pending add is cancelled before the selection changes the current table.
            If add_in_progress = True Then Add_Canceled()

            ' ul indexes univers_index_line, so the selected item must carry the file number in
            ' characters 2 to 4.
            ul = Mid(ListBox1.SelectedItem.ToString, 2, 3) 'this is the PHY FILE Number of the selected File

            ' The two-character fields at positions 75 and 77 of the index line are converted to
            ' integers for the record limits.
            univers_index_max_data_rcds = rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 75, 2))
            univers_index_max_calc_rcds = rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2))

            Form2.Label2.Text = "Table : " + Mid(ListBox1.SelectedItem.ToString, 2, 3) _
                + "   " + rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))

            ' Form2 is positioned and activated before this form hides, so a window stays visible
            ' during the switch.
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False

        Catch ex As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub ListBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        Try
            If add_in_progress = True Then Add_Canceled()
            ' A right-click clears the selection.
            If e.Button = Windows.Forms.MouseButtons.Right Then ListBox1.SelectedItem = Nothing
        Catch ex As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
