Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Sub Print_Top_Header(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)
        Try

            line = Space(20) & "A C M E   U N I V E R S   S Y S T E M (c) 1986-" & Form1.rtn.end_copyright_year & Space(8) & "Ver " & Form1.rtn.z_rpt_version

            ' With count 0 the banner sits exactly at topMargin.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            ' count advances even when drawing is skipped, keeping later rows aligned.
            count = count + 1

            line = DateString & Space(32) & Form1.univers_user_name & " " & Form1.display_program_name & " REPORT" & Space(27) & TimeString

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1

            'print top line
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                ' Example: count 2 with a 15-unit font height places this 775-unit rule at
                ' topMargin + 30.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

            ' Shared line_count restarts at 1 once the header is done.
            line_count = 1
        Catch ex As Exception
            ' The exception is reported but not rethrown.
            MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
