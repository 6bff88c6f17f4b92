' Builds the report page header for detail and summary printouts and handles mouse actions on the
' table list. Each header routine emits a banner line, a date/title/time line and a horizontal
' rule. It computes each line's vertical position from the shared line counter, which it advances
' through the ByRef count. Double-clicking a list entry opens that table in Form2 and hides this
' form; right-clicking clears the selection.
Option Strict Off
Option Explicit On

Imports System.Diagnostics.Process
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math

Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The parameters are untyped, so they are late-bound under Option Strict Off; yPos and count
    ''' are written back to the caller.
    ''' </summary>
    Public Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Dim nbr_of_chars As Integer
        Dim title_line As String

        Try

            line = Space(30) + "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' what_page_to_print sets do_i_print_this_page, and count advances even when nothing
            ' is drawn, so later lines keep the same row positions whether or not this page is
            ' output.
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count = count + 1

            title_line = " "
            ' Only the "d" selection gets a title; otherwise title_line stays a single space and
            ' the date and time are simply spread apart.
            Select Case which_to_print
                Case "d"
                    title_line = RTrim(rtn.z_user_name) + "  CROSS TABULATION                   "
            End Select
            ' Centres the title in the remaining width: a 50-character title gives (109 - 50) / 2
            ' = 29.5, which rounds to 30 on the implicit conversion to Integer.
            nbr_of_chars = ((119 - 10) - (Len(title_line))) / 2

            line = DateString + Space(nbr_of_chars) + title_line + Space(nbr_of_chars) + TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                ' Draws a rule 775 units wide from the left margin under the two text lines.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " + ex.ToString)
        End Try

    End Sub
    Public Sub Print_Top_Header_Summary(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)

        Try

            line = Space(30) + "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count = count + 1

            ' Unlike the detail header, the user name is placed with fixed padding rather than
            ' centred by length.
            line = DateString + Space(41) + rtn.z_user_name + Space(42) + TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1


        Catch ex As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " + ex.ToString)
        End Try

    End Sub

    Private Sub ListBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick

        Try

            ' Any pending add is cancelled before the list interaction proceeds.
            If add_in_progress = True Then
                Add_Canceled()
            End If

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
            Else
                ' Characters 2–4 of the entry are read as the table number, and a non-numeric
                ' value throws into the handler below. That number indexes univers_index_line,
                ' whose 30 characters from position 395 become the label text after rtn.WipeOut.
                ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
                Form2.Label2.Text = "Table : " & Mid(ListBox1.SelectedItem.ToString, 2, 3) & "   " & rtn.WipeOut(Mid(univers_index_line(ul), 395, 30))
                Form2.SetDesktopLocation(0, 0)
                Form2.Visible() = True
                Form2.Activate()
                Me.Visible() = False
            End If

        Catch ex As Exception
            MsgBox("ListBox1_MouseDoubleClick rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown

        Try

            If add_in_progress = True Then
                Add_Canceled()
            End If

            ' Clearing the selection on a right click means a right-button double-click finds
            ' nothing selected and shows the prompt instead of opening a table.
            If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
                ListBox1.SelectedItem = Nothing
            End If


        Catch ex As Exception
            MsgBox("ListBox1_MouseDown rtn failed: " + ex.ToString)
        End Try

    End Sub
End Class
