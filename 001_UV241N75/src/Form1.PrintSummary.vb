Imports System.Drawing.Printing 'for printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' e is used late-bound and must expose HasMorePages, MarginBounds and Graphics, as
  ''' PrintPageEventArgs does. One call can lay out several pages, drawing only those inside the
  ''' dialog's range.
  ''' </summary>
  Public Sub Print_Summary(ByRef sender As System.Object, ByRef e As System.Object)
    'Use an Integer to keep track of how far down the page the
    '  lines will be printed.  This is a measure of the number of lines
    '  printed so far.
    Try


      Dim number_of_rows As Single
      Dim number_of_lines_printed_so_far As Single
      Dim j As Integer
      Dim xpos As Single
      Dim ypos As Single
      Dim j_year As Integer
      Dim j_month As Integer
      number_of_rows = 0
      number_of_lines_printed_so_far = 0
      j = 0
      xpos = 10
      ypos = 50
      Using blackpen As New Pen(Color.Black, 1), line_format As New StringFormat 'Used to display lines at the top of each col


      Do
        'Tell the print program that you have no more pages to print after
        '  these lines, unless later we notice that you have more lines to
        '  print.
        e.HasMorePages = False

        'Calculate how many lines can be printed on a page
        'MarginBounds.Height = the number of vertical pixels on each page.
        number_of_rows = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
        Print_Top_Header_Summary(e, number_of_lines_printed_so_far, j, xpos, ypos, blackpen)

        line = "Table Description                            Creation Date"
        ' Row j sits one font height below row j-1. With ypos 50 and a 15-unit font, row 2 is at
        ' 80.
        number_of_lines_printed_so_far = ypos + (j * printFont.GetHeight(e.Graphics))
        what_page_to_print()
          If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, xpos, number_of_lines_printed_so_far, line_format)

        j = j + 1

        number_of_lines_printed_so_far = ypos + (j * printFont.GetHeight(e.Graphics))
        what_page_to_print()
        If do_i_print_this_page = True Then e.Graphics.DrawLine(blackpen, xpos, number_of_lines_printed_so_far, xpos + 775, number_of_lines_printed_so_far)
        j = j + 1

        'Print out as many lines on a page as the printer allows
        While j < number_of_rows - 3
          'bumping up against a blank line.
          '  something needs to be printed
          If univers_index_line(ul) <> Nothing Then
            ' Characters 41 and 42 of the entry hold the packed creation date.
            j_year = Asc(Mid(univers_index_line(ul), 41, 1))
            j_month = Asc(Mid(univers_index_line(ul), 42, 1))

            ' Take year code 190 and day code 133: the year is 1900+95=1995, the month is 0*8+4=4
            ' and the day is 133 mod 32=5, so 04/05/1995. A year 128 or more before this one was
            ' stored from 2028 on, when the 7 bits of the year started again, and gets them back.
            univers_index_date_yr = 1900 + Int(j_year / 2)
            If univers_index_date_yr + 128 <= CInt(Mid(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
            univers_index_date_mo = ((j_year Mod 2) * 8) + Int(j_month / 32)
            univers_index_date_da = (j_month Mod 32)
            line = " " & Format(ul, "000").ToString & "  " & rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)) & "  " & Format(univers_index_date_mo, "00") & "/" & Format(univers_index_date_da, "00") & "/" & univers_index_date_yr

            number_of_lines_printed_so_far = ypos + (j * printFont.GetHeight(e.Graphics))
            what_page_to_print()
              If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, xpos, number_of_lines_printed_so_far, line_format)
            j = j + 1
          End If

            ' ul advances past blank entries too; only non-blank ones use a row.
            ul = ul + 1
            ' Entries run from 0 to 999, which keeps the "000" number format three digits wide.
            ' Clearing line ends the job.
            If ul = 1000 Then
              line = Nothing
              Exit While
            End If
          End While

        'If a line was still being printed when you ran out of space
        '  on the page, print it on the next page.
        'simplest way:  Assume there is more data to print.  If you
        '  run out of data and there is actually nothing left,
        '  find out when you have run out of data.
        '  Think this way:  I have data still to print.  What if I run
        '  out of room on this page?  Then I have to print the rest
        '  of the line on the next page.

        If line <> Nothing Then
          'There is stuff left to print, so I have to run this again to
          '  print it.
          e.HasMorePages = True
        Else
          'There is nothing left to print; I presume another routine will
          '  start to print all over again.
          e.HasMorePages = False
        End If


        ' The footer always sits at row 80, whatever number_of_rows came to.
        j = 80
        number_of_lines_printed_so_far = ypos + (j * printFont.GetHeight(e.Graphics))
        what_page_to_print()
          If do_i_print_this_page = True Then e.Graphics.DrawLine(blackpen, xpos, number_of_lines_printed_so_far, xpos + 775, number_of_lines_printed_so_far)

        j = j + 1
        line = "COMPARABLE SALES SUMMARY    " & Space(83) & "Page " & Format(print_page_count, "##")

        number_of_lines_printed_so_far = ypos + (j * printFont.GetHeight(e.Graphics))
        what_page_to_print()
        If do_i_print_this_page = True Then e.Graphics.DrawString(line, printFont, Brushes.Black, xpos, number_of_lines_printed_so_far, line_format)
        what_page_am_i_on = what_page_am_i_on + 1
        print_page_count = print_page_count + 1 'what page to print next
        ' With no page range, one page is drawn per call and HasMorePages decides if another call
        ' follows.
        If PrintDialog1.PrinterSettings.FromPage = 0 Then 'no page numbers at all
          Exit Do
        Else
          If PrintDialog1.PrinterSettings.ToPage < print_page_count OrElse e.HasMorePages = False Then
            e.HasMorePages = False
              Exit Do
          Else
            If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
              'we have printed the selected pages, so stop
            Exit Sub
            Else
              'continue
              number_of_rows = 0
              ' Pages before FromPage are laid out undrawn in this same call. Only the layout
              ' resets here, so ul keeps its place.
              number_of_lines_printed_so_far = 0
              j = 0
              xpos = 10
              ypos = 50
            End If
          End If
        End If
      Loop
      End Using


    Catch ex As Exception
      MsgBox("Print_Summary rtn failed: " + ex.ToString)
    End Try
  End Sub
  ''' <summary>
  ''' A page prints when no range is set, or when FromPage &lt;= what_page_am_i_on &lt;= ToPage.
  ''' </summary>
  Sub what_page_to_print()
    Try
    'global var        do_i_print_this_page  
    'set according to dialog box settings
    do_i_print_this_page = True
    If PrintDialog1.PrinterSettings.FromPage = 0 Then Exit Sub 'no page numbers are set, so print all pages

      If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then
        If PrintDialog1.PrinterSettings.ToPage < what_page_am_i_on Then
          do_i_print_this_page = False
        End If
      Else
        do_i_print_this_page = False
      End If
    Catch ex As Exception
      MsgBox("what_page_to_print rtn failed: {0} " + ex.ToString + " ABORTING")
    End Try
  End Sub
End Class
