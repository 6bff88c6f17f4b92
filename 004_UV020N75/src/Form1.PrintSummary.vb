' Draws a printed summary of nine cards on a print page: a top header, a column title line, a
' rule, one text row per card, and a footer rule with a page label. Each item's vertical position
' comes from a running line counter, `screens`, times the font's line height, plus a top offset.
' Before each draw, `what_page_to_print` is called, and the item is drawn only when
' `do_i_print_this_page` is then True. After the footer, shared page counters advance and are
' checked against the print dialog's page range, which decides whether the layout repeats.
Partial Public Class Form1
    Inherits Form

    Public Sub Print_Summary(ByRef sender As Object, ByRef e As Object)
        ' Print the file summary.

        Try
            Dim this_y_position As Single
            Dim this_x_position As Single
            Dim last_y_position As Single
            Dim screens As Integer
            Dim totpages As Single

            this_y_position = 0
            last_y_position = 0
            screens = 0
            this_x_position = 10
            ' `totpages` is the fixed top offset in page units, so y = 50 + screens × line height.
            totpages = 50

            Using blackPen As New Pen(Color.Black, 1)
            Do
                e.HasMorePages = False
                this_y_position = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                Print_Top_Header(e, last_y_position, screens, this_x_position, totpages, blackPen)
                line = "CARD   NAME FACTORS  LENGTH   UNUSED    UPDATED       CREATED"
                ' The title line sits at whatever line count `Print_Top_Header` leaves in
                ' `screens`.
                last_y_position = totpages + screens * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, this_x_position, last_y_position, New StringFormat)
                End If
                screens = screens + 1
                last_y_position = totpages + (screens * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(blackPen, this_x_position, last_y_position, this_x_position + 775, last_y_position)
                End If
                screens = screens + 1
                Dim current_card_number As Integer = 0
                ' Rows are spaced two lines apart, so the nine rows use eighteen lines below the
                ' rule.
                Do
                    ' Each date is read from the character codes of its first three characters,
                    ' and 1900 is added to the third before joining. For example, codes 3, 15 and
                    ' 85 give "3/15/1985", right-aligned to 10 columns.
                    line = "  " & current_card_number + 1 & Space(4) & nc_card_name(current_card_number) & Space(4) & RSet(nc_nr_of_factors(current_card_number), 3) & Space(4) & _
                        RSet(Format$(nc_rcd_length(current_card_number), "###0"), 4) & Space(4) & RSet(Format$(nc_nr_of_unused_bytes(current_card_number), "###0"), 4) & Space(4) & _
                        RSet(Asc(Mid(nc_last_mod_date(current_card_number), 1, 1)) & "/" & Asc(Mid(nc_last_mod_date(current_card_number), 2, 1)) & "/" & Asc(Mid(nc_last_mod_date(current_card_number), 3, 1)) + 1900, 10) & Space(4) & _
                           RSet(Asc(Mid(nc_creation_date(current_card_number), 1, 1)) & "/" & Asc(Mid(nc_creation_date(current_card_number), 2, 1)) & "/" & Asc(Mid(nc_creation_date(current_card_number), 3, 1)) + 1900, 10)

                    last_y_position = totpages + (screens * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, this_x_position, last_y_position, New StringFormat)
                    End If
                    screens = screens + 2
                    current_card_number = current_card_number + 1

                Loop While current_card_number < 9
                e.HasMorePages = False
                screens = 80
                ' Draw print_page base_card_file_summary_form.
                last_y_position = totpages + (screens * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(blackPen, this_x_position, last_y_position, this_x_position + 775, last_y_position)
                End If
                screens = screens + 1
                line = "CARD FACTOR SUMMARY     " & Space(87) & "Page " & Format$(print_page_count, "##")
                last_y_position = totpages + (screens * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, this_x_position, last_y_position, New StringFormat)
                End If
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1
                ' A `FromPage` of 0 ends the loop after one pass, and `ToPage` below the new count
                ' also stops further pages. When the page index passes `FromPage`, the sub
                ' returns.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then Exit Do
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then e.HasMorePages = False : Exit Do
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then Exit Sub
                ' These resets match the initial values, so a repeated pass lays out the same
                ' positions.
                this_y_position = 0
                last_y_position = 0
                screens = 0
                this_x_position = 10
                totpages = 50
            Loop
            End Using
        Catch ex As Exception
            ' Any failure shows the full exception text and ends this call.
            MsgBox("Print_Summary rtn failed: " & ex.ToString())
        End Try
    End Sub

End Class
