' Renders a card-by-card factor detail report onto print pages: a summary line for each card, then
' one row per item, read from the shared nc_ and nf_ tables. The report position lives in the form
' fields print_nf_card and print_nf_item, so each call resumes where the previous page stopped.
' The counters what_page_am_i_on and print_page_count advance once per rendered page. Each draw is
' preceded by what_page_to_print and happens only while do_i_print_this_page is True. The
' PrintDialog1 page range decides whether a call renders one page or loops over several on the
' same Graphics.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e is typed Object, so HasMorePages, MarginBounds and Graphics are resolved late; the caller
    ''' must pass an object exposing those members, such as a PrintPageEventArgs.
    ''' </summary>
    Public Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        Try
            Dim linesPerPage As Single = 0
            Dim yPos As Single = 0
            Dim count As Integer = 0
            Dim leftMargin As Single = 10
            Dim topMargin As Single = 50
            Using myPen As New Pen(Color.Black, 1)
            Dim lf_format As String
            Dim lf_type As String
            Do
                ' Defaults to no further pages; only the paths that stop mid-card or move to a new
                ' card set it back to True.
                e.HasMorePages = False
                ' Calculate the number of lines per page.
                linesPerPage = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                Print_Top_Header(e, yPos, count, leftMargin, topMargin, myPen)
                ' Each date field is read as three characters whose character codes are printed,
                ' with 1900 added to the third; codes 3, 15 and 95 print as "3/15/1995". The card
                ' number is shown 1-based.
                line = "CARD=" & nc_card_name(print_nf_card) & "(" & Format(print_nf_card + 1, "0") & ")" & Space(2) & _
                    "FACTORS=" & Format(nc_nr_of_factors(print_nf_card), "000") & Space(2) & _
                    "TOTAL LENGTH=" & Format(nc_rcd_length(print_nf_card), "0000") & Space(2) & _
                    "RSVD LENGTH=" & RSet(Format(nc_nr_of_unused_bytes(print_nf_card), "000"), 3) & Space(2) & _
                    "UPDATED=" & RSet(CStr(Asc(Mid(nc_last_mod_date(print_nf_card), 1, 1))) & "/" & CStr(Asc(Mid(nc_last_mod_date(print_nf_card), 2, 1))) & "/" & CStr(Asc(Mid(nc_last_mod_date(print_nf_card), 3, 1)) + 1900), 10) & Space(4) & _
                    "CREATED=" & RSet(CStr(Asc(Mid(nc_creation_date(print_nf_card), 1, 1))) & "/" & CStr(Asc(Mid(nc_creation_date(print_nf_card), 2, 1))) & "/" & CStr(Asc(Mid(nc_creation_date(print_nf_card), 3, 1)) + 1900), 10)

                ' Rows are placed by count, so the summary line lands on whatever row count holds
                ' after Print_Top_Header returns.
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
                End If
                count += 1
                line = "ITEM  NAME                  TYPE    SIZE   POS   SEGMENT   FACTOR   FORMAT" & Space(19) & "KEY  DUP MOD CS"
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
                End If
                count += 1
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, leftMargin, yPos, leftMargin + 775, yPos)
                End If
                count += 1

                ' Item rows continue until count exceeds linesPerPage - 6, which leaves the bottom
                ' rows of the margin area free.
                Do
                    ' A card whose first item name is Nothing has no items, and the report ends
                    ' there.
                    If nf_name(print_nf_card, 0) = Nothing Then
                        GoTo detail_done
                    End If
                    ' Past the card's last item, the report moves to the next card. Cards run from
                    ' 0 to 8, and each new card is started on a fresh page by jumping to the
                    ' footer with more pages requested.
                    If nf_name(print_nf_card, print_nf_item) = Nothing Then
                        print_nf_card += 1
                        If print_nf_card > 8 Then
                            GoTo detail_done
                        End If
                        print_nf_item = 0
                        e.HasMorePages = True
                        GoTo print_footer
                    End If
                    ' Labels are padded to eight characters to keep the TYPE column aligned; codes
                    ' 6, 8 and any others print as Unknown.
                    Select Case nf_type(print_nf_card, print_nf_item)
                        Case 0
                            lf_type = "System  "
                        Case 1
                            lf_type = "Text    "
                        Case 2
                            lf_type = "Integer "
                        Case 3
                            lf_type = "Single  "
                        Case 4
                            lf_type = "Double  "
                        Case 5
                            lf_type = "Category"
                        Case 7
                            lf_type = "Byte    "
                        Case 9
                            lf_type = "LongInt "
                        Case Else
                            lf_type = "Unknown "
                    End Select
                    ' Text items show their justification. For other types, format 0 leaves the
                    ' column blank, and a nonzero format shows its number plus the nr_format
                    ' entry, so format 3 gives " 3-" followed by nr_format(3).
                    If nf_type(print_nf_card, print_nf_item) = 1 Then
                        If nf_format(print_nf_card, print_nf_item) = 0 Then
                            lf_format = "   Left Justified"
                        Else
                            lf_format = "   Right Justified"
                        End If
                    ElseIf nf_format(print_nf_card, print_nf_item) = 0 Then
                        lf_format = " "
                    Else
                        lf_format = RSet(Format(nf_format(print_nf_card, print_nf_item), "##"), 2) & "-" & nr_format(CInt(nf_format(print_nf_card, print_nf_item)))
                    End If
                    Dim lf_level_seg As String
                    ' The segment column is filled only for Category (type 5) items.
                    If nf_type(print_nf_card, print_nf_item) = 5 Then
                        lf_level_seg = RSet(Format(nf_level_seg(print_nf_card, print_nf_item), "##"), 2)
                    Else
                        lf_level_seg = "  "
                    End If
                    Dim lf_key_area As String = Space(16)
                    ' On card 0, the eight nc_key_items entries hold 1-based item numbers. The
                    ' first match prints its key number and three flags.
                    If print_nf_card = 0 Then
                        For x1 As Integer = 0 To 7
                            If print_nf_item + 1 = nc_key_items(x1) Then
                                lf_key_area = Format(x1 + 1, "0") & "   "
                                ' Bits 1 and 2 print Y when set, while bit 32 is inverted.
                                ' Attributes of 3 give Y, Y, Y, and attributes of 35 give Y, Y, N.
                                If nc_key_attributes(x1) And 1 Then
                                    lf_key_area = lf_key_area & " Y  "
                                Else
                                    lf_key_area = lf_key_area & " N  "
                                End If
                                If nc_key_attributes(x1) And 2 Then
                                    lf_key_area = lf_key_area & " Y  "
                                Else
                                    lf_key_area = lf_key_area & " N  "
                                End If
                                If nc_key_attributes(x1) And 32 Then
                                    lf_key_area = lf_key_area & " N  "
                                Else
                                    lf_key_area = lf_key_area & " Y  "
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        ' On other cards, item 0 is key 1, and ppn_2 and series_card give the
                        ' 1-based items for keys 2 and 3. A later match overwrites an earlier one,
                        ' so key 3 wins if several apply.
                        If print_nf_item = 0 Then
                            lf_key_area = "1    Y   Y   Y   "
                        End If
                        If print_nf_item + 1 = ppn_2(print_nf_card) Then
                            lf_key_area = "2    Y   Y   Y   "
                        End If
                        If print_nf_item + 1 = series_card(print_nf_card) Then
                            lf_key_area = "3    Y   Y   Y   "
                        End If
                    End If
                    ' Fixed-width padding lines each field up under the column heading. RSet and
                    ' LSet pad or cut each field to its exact width.
                    line = " " & RSet(Format(print_nf_item + 1, "##0"), 3) & Space(2) & _
                        RSet(nf_name(print_nf_card, print_nf_item), 20) & Space(2) & _
                        lf_type & Space(2) & _
                        RSet(CStr(nf_size(print_nf_card, print_nf_item)), 2) & Space(2) & _
                        RSet(CStr(nf_position(print_nf_card, print_nf_item)), 4) & Space(6) & _
                        lf_level_seg & Space(8) & _
                        RSet(CStr(nf_factor(print_nf_card, print_nf_item)), 3) & Space(4) & _
                        LSet(lf_format, 23) & Space(2) & _
                        lf_key_area
                    yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
                    End If

                    count += 1
                    ' Advancing the shared item index here lets the next page continue with the
                    ' following item.
                    print_nf_item += 1
                Loop Until count > linesPerPage - 6
                ' A page filled mid-card asks for another page so the same card continues.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.HasMorePages = True
                End If
                GoTo print_footer
detail_done:
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.HasMorePages = False
                End If
print_footer:
                ' The footer is always drawn at row 80, independent of linesPerPage; with
                ' topMargin 50 it sits at 50 plus 80 font heights.
                count = 80
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, leftMargin, yPos, leftMargin + 775, yPos)
                End If
                count += 1
                line = "CARD FACTOR DETAIL      " & Space(87) & "Page " & Format(print_page_count, "##")
                yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
                End If

                ' Both counters advance for every rendered page, whether or not its contents were
                ' drawn.
                what_page_am_i_on += 1
                print_page_count += 1

                ' With FromPage at 0, each call renders one page and returns, leaving HasMorePages
                ' to decide whether another call follows.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    Exit Do
                End If
                ' Once the page count passes ToPage, printing stops even if items remain.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Do
                End If
                ' While what_page_am_i_on is still at or below FromPage, the loop renders the next
                ' page within this same call instead of returning.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub
                End If

                ' Layout values are reset so the next page in this call starts from the same
                ' margins as a fresh call.
                linesPerPage = 0
                yPos = 0
                count = 0
                leftMargin = 10
                topMargin = 50
            Loop
            End Using
        Catch myException As System.Exception
            ' Any failure is reported with the full exception text, and the method returns without
            ' changing HasMorePages further.
            MsgBox("Print_Detail rtn failed: " & myException.ToString)
        End Try
    End Sub

End Class
