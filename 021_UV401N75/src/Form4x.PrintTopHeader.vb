Imports UniversRtns

Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

    Dim T As Object

    Dim L As Object

    Dim S As Object

    Sub Print_Top_Header(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)

        Try

            line = Space(20) & "Q R N   U N I V E R S   S Y S T E M (c) 1986-" & _
                   Form1.rtn.end_copyright_year & _
                   Space(8) & "Ver " & Form1.rtn.z_rpt_version

            ' Each row's top is topMargin plus count rows of font height; count 2 with a 15-unit
            ' font height gives topMargin + 30.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' The row is drawn only if do_i_print_this_page is True after this call, but count
            ' advances either way.
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            line = DateString & Space(32) & Form1.univers_user_name & " " & Form1.display_program_name & _
            " REPORT" & Space(27) & TimeString

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count += 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                ' The rule starts at leftMargin and runs 775 units to the right along the row's y.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count += 1
            line_count = 1     'count of the lines on a page

        Catch ex As Exception
            ' Any exception shows its text in a message box and skips the remaining rows, while
            ' the rows already counted stay counted in the caller.
            MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
