' Prints a three-line page header for a recap or summary report, and decides whether the current
' page is inside the page range chosen in the print dialog. Each header routine places a row at
' topMargin plus the row counter times the font height. It then calls what_page_to_print to
' refresh the shared do_i_print_this_page flag and draws only when that flag is set. The counter
' advances whether or not the row is drawn. what_page_am_i_on is only read here, so it must hold
' the current page before the headers are printed.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Sub what_page_to_print()
        Try
            do_i_print_this_page = True
            ' A FromPage of 0 means no range was chosen, so the flag stays True and every page
            ' prints.
            If PrintDialog1.PrinterSettings.FromPage = 0 Then Exit Sub
            ' A page prints only when FromPage <= page <= ToPage; for example, with a range of
            ' 2–3, page 4 clears the flag.
            If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
                If PrintDialog1.PrinterSettings.ToPage >= what_page_am_i_on Then
                Else
                    do_i_print_this_page = False
                End If
            Else
                do_i_print_this_page = False
            End If
        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " + ex.ToString + " ABORTING")
            Exit Sub
        End Try
    End Sub

    Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try
            line = Space(30) + "Q R S   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            ' yPos and count are ByRef, so the caller's layout position moves on with each row
            ' here.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            ' The counter advances even on skipped pages, so rows keep the same positions on every
            ' page.
            count += 1
            Dim s As String = RTrim(rtn.z_user_name) + "  Recap"
            ' Converting to Integer rounds half to even: a 20-character name gives 89/2 = 44.5,
            ' which becomes 44 spaces on each side.
            Dim center As Integer = (109 - Len(s)) / 2
            line = File_DateString + Space(center) + s + Space(center) + File_TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            count += 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            count += 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " + ex.ToString())
            Exit Sub
        End Try
    End Sub
    Sub Print_Top_Header_Summary(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try
            line = Space(30) + "Q R S   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            count += 1
            Dim s As String = RTrim(rtn.z_user_name) + "  Summary"
            ' Same centering as the detail header; only the label after the user name differs.
            Dim center As Integer = (109 - Len(s)) / 2
            line = File_DateString + Space(center) + s + Space(center) + File_TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            count += 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            count += 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " + ex.ToString())
            Exit Sub
        End Try
    End Sub

End Class
