Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Sub Print_Top_Header(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try

            line = Space(20) & "C L T   U N I V E R S   S Y S T E M (c) 1986-" & Form1.rtn.end_copyright_year & Space(8) & "Ver " & Form1.rtn.z_rpt_version
            ' Row position is topMargin plus count font heights, so starting from count 0 the rows
            ' land at 0, 1 and 2 heights and count returns as 3.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If (do_i_print_this_page = True) Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
            End If
            ' Count advances even when the row is not drawn, so later rows keep their positions.
            count = count + 1

            line = DateString & Space(32) & Form1.univers_user_name & " " & Form1.display_program_name & " REPORT" & Space(27) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))

            what_page_to_print()
            If (do_i_print_this_page = True) Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())

            End If

            count = count + 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If (do_i_print_this_page = True) Then
                ' The rule extends 775 units to the right of leftMargin.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1
            line_count = 1
        Catch ex As Exception
            ' The exception is shown in a message box and not rethrown, so printing continues.
            MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
