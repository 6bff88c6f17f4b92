' Draws the three-row page header for printed listings and handles mouse actions on the table
' list. Both header routines follow the same steps for each row. They compute its vertical
' position from the running row count, call what_page_to_print, draw only when
' do_i_print_this_page is True, and then advance count either way. The caller's ByRef count and
' yPos therefore stay in step for the rows that follow. The list handlers first cancel any pending
' add, copy or rename, then either open Form2 for the chosen table or clear the selection.
Imports system
Imports System.Drawing.Printing
Imports System.io
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The arguments are late-bound Objects passed ByRef, so the caller sees the advanced count and
    ''' the last yPos after the banner, title row and rule are produced.
    ''' </summary>
    Public Sub Print_Top_Header_Detail(ByRef e As Object, _
                      ByRef yPos As Object, _
                      ByRef count As Object, _
                      ByRef leftMargin As Object, _
                      ByRef topMargin As Object, _
                      ByRef blackPen As Object)

        Dim x As Integer
        Dim ly_title As String

        Try

            line = Space(30) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version

            ' Each row's position is the top margin plus count line heights, so with count at 0
            ' the banner sits exactly at topMargin.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            ' count rises even when the page is not drawn, so later rows land at the same
            ' positions on every page pass.
            count += 1

            ly_title = " "
            ' If which_to_print matches no case, the title stays a single space, so x becomes 54
            ' on each side.
            Select Case which_to_print
                Case "c"
                    ly_title = RTrim(rtn.z_user_name) & "  Temporary Calculations Listing"
                Case "d"
                    ly_title = RTrim(rtn.z_user_name) & "  Static Index Report       "
                Case "o"
                    ly_title = RTrim(rtn.z_user_name) & "  Options Listing"
            End Select
            ' Half the spare width of a 109-column line pads each side of the title. A
            ' 40-character title gives 34.5, which the Integer assignment rounds to 34. A title
            ' over 109 characters makes x negative, Space raises an error, and the message box
            ' reports it.
            x = (109 - Len(ly_title)) / 2

            line = DateString & Space(x) & ly_title & Space(x) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page = True Then
                ' The rule spans 775 units to the right of the left margin, on the row after the
                ' title.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

        Catch exp As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " & exp.ToString)
        End Try

    End Sub

    Public Sub Print_Top_Header_Summary(ByRef e As Object, _
                                    ByRef yPos As Object, _
                                    ByRef count As Object, _
                                    ByRef leftMargin As Object, _
                                    ByRef topMargin As Object, _
                                    ByRef blackPen As Object)

        Try

            line = Space(30) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            ' The padding here is fixed, so the user name is not centred by its length the way the
            ' detail title is.
            line = DateString & Space(41) & rtn.z_user_name & Space(42) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1

        Catch exp As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " & exp.ToString)
        End Try

    End Sub



    Private Sub ListBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        Try
            ' Each of the three pending operations is cancelled through the same Add_Canceled
            ' before the new selection is used.
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If
            ' Characters 2 to 4 of the chosen entry select the univers_index_line entry. With
            ' nothing selected, SelectedItem is Nothing and ToString fails into the Catch.
            ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
            ' Two-character fields at columns 75 and 77 of that index line are converted to the
            ' data and calc record maximums.
            univers_index_max_data_rcds = rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 75, 2))
            univers_index_max_calc_rcds = rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2))
            Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))
            ' Form2 opens at the top-left of the desktop and this form hides, handing control to
            ' Form2.
            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            Me.Visible = False

        Catch exp As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " & exp.ToString)
        End Try
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        Try
            If add_in_progress = True Then
                Add_Canceled()
            End If
            If copy_in_progress = True Then
                Add_Canceled()
            End If
            If rename_in_progress = True Then
                Add_Canceled()
            End If
            ' A right click clears the selection instead of choosing an item.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ListBox1.SelectedItem = Nothing
            End If

        Catch exp As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " & exp.ToString)
        End Try
    End Sub

End Class
