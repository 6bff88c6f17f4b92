Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Advances the caller's yPos and count by reference, adding one row each for the banner, the
    ''' title and the rule, so the caller resumes on the next free row.
    ''' </summary>
    Public Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        'send this rtn: e, yPos, count, leftMargin, topMargin, blackPen)
        Try
            line = Space(30) + "Q R S   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version

            ' The row position is topMargin plus count line heights of printFont, so count 0 lands
            ' exactly on topMargin.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            ' what_page_to_print sets this flag, but count still advances when nothing is drawn,
            ' which keeps the row numbering consistent across skipped pages.
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1

            'title of report 
            Dim cnt As Integer
            Dim st As String = " "
            ' Any other which_to_print value leaves the title as a single space.
            Select Case which_to_print
                Case "c"
                    st = (RTrim(rtn.z_user_name) + "  Temporary Calculations Listing")
                Case "d"
                    st = (RTrim(rtn.z_user_name) + "  Comparable Sales Report       ")
                Case "o"
                    st = (RTrim(rtn.z_user_name) + "  Options Listing")
            End Select

            ' Centres the title within 109 characters: a 39-character title gives (109-39)/2 = 35
            ' spaces on each side.
            cnt = CInt((109 - Len(st)) / 2)
            line = DateString + Space(cnt) + st + Space(cnt) + TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                ' Draws a rule 775 units wide under the header.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

        Catch ex As Exception
            ' Errors are reported and not rethrown, so count keeps only the rows added before the
            ' failure.
            MsgBox("Print_Top_Header_Detail rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
