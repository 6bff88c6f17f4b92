' Draws one printed page: a header from Print_Top_Header_Detail, blank and ruled lines near the
' top, then a rule and footer at a fixed line far down. Each drawing step calls what_page_to_print
' first and then reads do_i_print_this_page, so that shared flag decides whether anything reaches
' the Graphics. HasMorePages stays False, so each call yields one page.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' e is typed Object, so e.Graphics and e.MarginBounds are resolved at run time.
    ''' </summary>
    Public Sub Print_Options(ByRef sender As Object, _
     ByRef e As Object)


        Dim Lpp As Integer 'lines printed on this page
        Dim leftMargin As Single
        Dim topMargin As Single
        Dim Pen1 As System.Drawing.Pen
        Dim lineHeight As Single
        Dim yPos As Single

        Try

            lineHeight = 0
            yPos = 0.0
            Lpp = 0 'lines printed on this page

            leftMargin = 10
            topMargin = 50
            Pen1 = New System.Drawing.Pen(Color.Black, 1.0F)

            'next line tells program not to print another page after it returns
            'Printing is controlled with these routines.
            e.HasMorePages = False


            'Print Line 1:
            lineHeight = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
            Print_Top_Header_Detail(e, yPos, Lpp, leftMargin, topMargin, Pen1)

            'line 2 is blank
            line = Space(1)
            ' Vertical position is topMargin plus Lpp font heights; for example, Lpp 3 with a
            ' 15-unit font gives 50 + 45 = 95.
            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            ' This call must come before the flag is read, because it sets do_i_print_this_page.
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If

            Lpp = Lpp + 1

            'print 3rd line
            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(Pen1, leftMargin, yPos, leftMargin + 775, yPos)
            End If

            Lpp = Lpp + 1

            'print 4th line
            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If

            'skip 5th line print 6th line
            Lpp = Lpp + 2

            'print 6th line
            line = " "
            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If

            Lpp = Lpp + 1

            e.HasMorePages = False
            ' Setting Lpp to 80 fixes the footer rule's position whatever was drawn above; with a
            ' 15-unit font it sits at 50 + 1200 = 1250.
            Lpp = 80

            'print a rule
            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(Pen1, leftMargin, yPos, leftMargin + 775, yPos)
            End If

            Lpp = Lpp + 1

            ' Characters 2 to 4 of the selected entry become the key into univers_index_line.
            ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)

            ' Padding the name to 39 characters keeps "Page" in a fixed column.
            line = Space(2) + Format(ul, "000") + " " + LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) + Space(75) + "Page " + LSet(Format(print_page_count, "##0"), 3)

            yPos = topMargin + (Lpp * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            End If


            ' The footer already shows print_page_count from before this increment.
            what_page_am_i_on = what_page_am_i_on + 1
            print_page_count = print_page_count + 1

            e.HasMorePages = False

        Catch ex As System.Exception
            ' The exception is shown and does not propagate out of this routine.
            MsgBox("Print_Options rtn failed: " & ex.ToString)
        End Try

    End Sub


End Class
