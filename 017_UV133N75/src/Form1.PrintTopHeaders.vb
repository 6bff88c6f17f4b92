' Draws page-header blocks for printed listings and handles mouse events on the table list box.
' Each header routine writes three rows (a banner, then date, title and time, then a rule). It
' advances the caller's ByRef count and yPos, and asks what_page_to_print before each row whether
' the current page is actually being output. The list box handlers cancel any pending add, copy or
' rename. A double-click loads the chosen table's record limits and switches to Form2.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region " Windows Form Designer generated code "
#End Region

#Region "Merge_Printing_Function"
    Public Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Dim twa As Integer
        Dim x As String

        Try

            line = Space(30) & "C L T   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version
            ' The row's vertical position is always recomputed from the running row count times
            ' the font height, so rows stay evenly spaced even when earlier rows were skipped.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            ' Sets do_i_print_this_page for the current row, so only rows on selected pages are
            ' drawn.
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Drawing.Brushes.Black, leftMargin, yPos, New Drawing.StringFormat())
            End If
            ' The count advances whether or not the row was drawn, which keeps row numbering
            ' consistent across skipped pages.
            count = count + 1
            x = " "
            ' If which_to_print matches none of these codes, x stays a single space and the title
            ' row holds only date and time.
            Select Case which_to_print
                Case "c"
                    x = RTrim(rtn.z_user_name) & "  Temporary Calculations Listing"
                Case "d"
                    x = RTrim(rtn.z_user_name) & "  REPORT GENERATOR REPORT       "
                Case "o"
                    x = RTrim(rtn.z_user_name) & "  Options Listing"
            End Select

            ' Centres the title within 109 characters by padding both sides equally. For example,
            ' a 6-character user name with "c" gives a length of 38, so (109-38)/2 = 35.5, which
            ' becomes 36 on conversion to Integer.
            twa = (109 - Len(x)) / 2

            line = DateString & Space(twa) & x & Space(twa) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Drawing.Brushes.Black, leftMargin, yPos, New Drawing.StringFormat())
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                ' Draws a 775-unit rule under the header at the next row position.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Print_Top_Header_Summary(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)

        Try

            line = Space(30) & "C L T   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Drawing.Brushes.Black, leftMargin, yPos, New Drawing.StringFormat())
            End If
            count = count + 1

            ' The summary header uses fixed padding instead of centring, so long user names push
            ' the time further right.
            line = DateString & Space(41) & rtn.z_user_name & Space(42) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Drawing.Brushes.Black, leftMargin, yPos, New Drawing.StringFormat())
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

        Catch ex As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Call_Add/Copy/Rename_Rtns"
    Private Sub ListBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        Try

            ' Any pending add, copy or rename is cancelled through the same Add_Canceled routine
            ' before the selection is used.
            If add_in_progress = True Then
                Add_Canceled()
            End If

            If copy_in_progress = True Then
                Add_Canceled()
            End If

            If rename_in_progress = True Then
                Add_Canceled()
            End If

            ' Characters 2 to 4 of the selected entry are the table number and index into
            ' univers_index_line. With no selection, SelectedItem is Nothing, and the resulting
            ' exception is reported by the Catch block.
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            ' Columns 75 to 76 and 77 to 78 of the index line hold the maximum data and
            ' calculation record counts.
            univers_index_max_data_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 75, 2)))
            univers_index_max_calc_rcds = CShort(rtn.Convert_String_to_Integer(Mid(univers_index_line(ul), 77, 2)))

            Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39))

            Form2.SetDesktopLocation(0, 0)
            Form2.Visible = True
            Form2.Activate()
            ' Form2 takes over at the top-left of the screen while this form is hidden.
            Me.Visible = False

        Catch ex As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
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

            ' A right-click clears the selection.
            If e.Button = MouseButtons.Right Then
                ListBox1.SelectedItem = Nothing
            End If

        Catch ex As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region

End Class
