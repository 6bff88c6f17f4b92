' Renders one printed page per call for a print-page handler, listing the compiled field
' definitions held on Form2 as a table with a heading row, a rule, detail rows, a closing rule and
' a footer with the selected list entry's title and a page number. The read position Form2.ud and
' the counters what_page_am_i_on and print_page_count are shared fields, so each call resumes
' where the previous page stopped. Every draw is gated by do_I_print_this_page after
' what_page_to_print runs, so skipped pages are still laid out and still advance the position. The
' PrintDialog1 page range decides whether the method returns after one page or keeps laying out
' further pages.
Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Text

Imports System.Windows.Forms
Imports UniversRtns.rtn
Imports System.IO.File
Imports System.IO.Path
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "print detail/meters block"

    ''' <summary>
    ''' The arguments are late-bound Objects, so e is used like PrintPageEventArgs (HasMorePages,
    ''' MarginBounds, Graphics) without compile-time checks.
    ''' </summary>
    Public Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        Dim myPen As Pen

        Dim lines_printed As Integer

        Dim CheckInt As Integer
        Dim CheckChr As String
        Dim Low_Value As String
        Dim High_Value As String
        Dim Default_Value As String
        Dim Card_Name As String
        Dim Item_Name As String

        Dim lines_per_page As Single
        Dim line_height As Single
        Dim top_margin As Single
        Dim left_margin As Single
        Dim Current_ud As Integer

        Try
            lines_per_page = 0
            line_height = 0
            lines_printed = 0
            left_margin = 10
            top_margin = 50

            myPen = New Pen(Drawing.Color.Black, 1)

            ' The condition is never true, so this loop ends only through Exit Do or Exit Sub in
            ' the page-range checks at the bottom; each pass lays out one page.
            Do Until 1 <> 1
                e.HasMorePages = False

                ' Rows that fit between the margins; for example a 1000 unit margin height with a
                ' 15 unit font line gives 66.67, a fractional value used again for the detail
                ' limit and the footer row.
                lines_per_page = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                Print_Top_Header_Detail(e, line_height, lines_printed, left_margin, top_margin, myPen)

                line = " Field  Position  Length   Form   Card     Item/Name                  Low Range   High Range  Default"
                ' Every row's vertical position is top_margin plus the row count times the font
                ' height, so row 3 of a 15 unit font sits at 50 + 45 = 95.
                line_height = top_margin + (lines_printed * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_I_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, left_margin, line_height, New StringFormat())
                End If

                lines_printed = lines_printed + 1

                line_height = top_margin + (lines_printed * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_I_print_this_page = True Then
                    ' The rule spans a fixed 775 units from the left margin, independent of the
                    ' page width.
                    e.Graphics.DrawLine(myPen, left_margin, line_height, left_margin + 775, line_height)
                End If
                lines_printed = lines_printed + 1

                ' Detail rows stop three short of lines_per_page to leave room for the closing
                ' rule and footer; with 66.67 the last detail row is row 63.
                Do While lines_printed < lines_per_page - 3
                    Current_ud = Form2.ud
                    ' Empty entries are skipped without using a row but still advance Form2.ud
                    ' below.
                    If Form2.univers_data(Form2.ud) <> vbNullString Then

                        'update the form2 data items before printing header data lines
                        Form2.Update_ud_Items_From_Table()

                        'format some constants as the array contains so do not have to deal with them when printing detail line item
                        If Form2.ud_card_type > 0 And Form2.ud_card_type < 10 Then
                            ' Only card types 1 to 9 have a name in nc_card_name; any other type
                            ' prints four blanks in its place.
                            Card_Name = nc_card_name(Form2.ud_card_type - 1)
                        Else
                            Card_Name = Space(4)
                        End If
                        Item_Name = nf_name(Form2.ud_card_type - 1, Form2.ud_item_nr - 1)
                        Low_Value = vbNullString
                        High_Value = vbNullString
                        Default_Value = vbNullString
                        CheckChr = vbNullString

                        'now handle which item type, putting the four values before we print the detail line.
                        Select Case nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1)
                            ' Type 1 limits are printed as text, except that a leading NUL is
                            ' shown as "Low Value" and a leading Chr(255) as "High Value"; the
                            ' default may carry either marker.
                            Case 1
                                If Mid(Form2.ud_low_limit, 1, 1) = vbNullChar Then
                                    Low_Value = "Low Value"
                                Else
                                    Low_Value = Form2.ud_low_limit
                                End If
                                If Mid(Form2.ud_high_limit, 1, 1) = Chr(255) Then
                                    High_Value = "High Value"
                                Else
                                    High_Value = Form2.ud_high_limit
                                End If
                                If Mid(Form2.ud_default_limit, 1, 1) = vbNullChar Then
                                    Default_Value = "Low Value"
                                ElseIf Mid(Form2.ud_default_limit, 1, 1) = Chr(255) Then
                                    Default_Value = "High Value"
                                Else
                                    Default_Value = Form2.ud_default_limit
                                End If
                                CheckChr = " "
                            Case 2 'integer 2 byte
                                ' Only the first two characters of each limit are decoded for this
                                ' type; types 3, 4 and 9 decode four, eight and four characters
                                ' the same way.
                                Low_Value = rtn.Convert_String_to_Integer(Mid(Form2.ud_low_limit, 1, 2)).ToString
                                High_Value = rtn.Convert_String_to_Integer(Mid(Form2.ud_high_limit, 1, 2)).ToString
                                Default_Value = rtn.Convert_String_to_Integer(Mid(Form2.ud_default_limit, 1, 2)).ToString
                                ' A data format above 127 is labelled packed, otherwise unpacked,
                                ' followed by the format number, so format 2 gives "Unp .2".
                                If Form2.ud_data_format > 127 Then
                                    CheckChr = "Pkd ." & Form2.ud_data_format
                                Else
                                    CheckChr = "Unp ." & Form2.ud_data_format
                                End If
                            Case 3 'float/single 4 bytes
                                Low_Value = rtn.Convert_String_to_Single(Mid(Form2.ud_low_limit, 1, 4)).ToString
                                High_Value = rtn.Convert_String_to_Single(Mid(Form2.ud_high_limit, 1, 4)).ToString
                                Default_Value = rtn.Convert_String_to_Single(Mid(Form2.ud_default_limit, 1, 4)).ToString
                                If Form2.ud_data_format > 127 Then
                                    CheckChr = "Pkd ." & Form2.ud_data_format
                                Else
                                    CheckChr = "Unp ." & Form2.ud_data_format
                                End If
                            Case 4 'double 8 bytes
                                Low_Value = rtn.Convert_String_to_Double(Mid(Form2.ud_low_limit, 1, 8)).ToString
                                High_Value = rtn.Convert_String_to_Double(Mid(Form2.ud_high_limit, 1, 8)).ToString
                                Default_Value = rtn.Convert_String_to_Double(Mid(Form2.ud_default_limit, 1, 8)).ToString
                                If Form2.ud_data_format > 127 Then
                                    CheckChr = "Pkd ." & Form2.ud_data_format
                                Else
                                    CheckChr = "Unp ." & Form2.ud_data_format
                                End If
                            Case 5, 7 'character (unsigned 7 bit ascii), message
                                ' Character and message types print the character code of the
                                ' first limit character rather than the character itself.
                                CheckInt = Asc(Mid(Form2.ud_low_limit, 1, 1))
                                Low_Value = CheckInt.ToString
                                CheckInt = Asc(Mid(Form2.ud_high_limit, 1, 1))
                                High_Value = CheckInt.ToString
                                CheckInt = Asc(Mid(Form2.ud_default_limit, 1, 1))
                                Default_Value = CheckInt.ToString
                                CheckChr = " "
                            Case 9  'unsigned integer
                                Low_Value = rtn.Convert_String_to_True_Integer(Mid(Form2.ud_low_limit, 1, 4)).ToString
                                High_Value = rtn.Convert_String_to_True_Integer(Mid(Form2.ud_high_limit, 1, 4)).ToString
                                Default_Value = rtn.Convert_String_to_True_Integer(Mid(Form2.ud_default_limit, 1, 4)).ToString
                                If Form2.ud_data_format > 127 Then
                                    CheckChr = "Pkd ." & Form2.ud_data_format
                                Else
                                    CheckChr = "Unp ." & Form2.ud_data_format
                                End If
                        End Select

                        ' Fixed-width columns line up under the heading row: numbers are zero
                        ' padded by Format and the text columns are padded or cut to width by
                        ' LSet.
                        line = Space(2) & _
                                Format(Form2.ud, "000") & _
                                Space(5) & _
                                Format(Form2.ud_data_starting_pos, "000") & _
                                Space(7) & _
                                Format(Form2.ud_data_field_size, "00") & _
                                Space(4) & LSet(CheckChr, 6) & _
                                Space(2) & Format(Form2.ud_card_type, "00") & "=" & Card_Name & Space(2) & Format(Form2.ud_item_nr, "000") & "=" & _
                                Item_Name & Space(3) & LSet(Low_Value, 10) & Space(2) & LSet(High_Value, 10) & Space(2) & LSet(Default_Value, 10)

                        line_height = top_margin + (lines_printed * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_I_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, left_margin, line_height, New StringFormat())
                        End If
                        lines_printed = lines_printed + 1
                    End If
                    ' Form2.ud outlives this call, so the next page starts at the entry after the
                    ' last one read here.
                    Form2.ud = Form2.ud + 1
                    If Form2.ud > Form2.ud_max_compiled Then
                        ' Clearing line marks that every entry up to ud_max_compiled has been
                        ' printed; the HasMorePages test below depends on it.
                        line = vbNullString
                        Exit Do
                    End If
                Loop
                ' line still holds the last row drawn when the page filled before the entries ran
                ' out, so another page is requested; it is Nothing only after the Exit Do above.
                If line IsNot Nothing Then e.HasMorePages = True Else e.HasMorePages = False

                ' The footer goes on the first row past the detail rows, which stop 3 short of
                ' lines_per_page.
                lines_printed = CInt(Math.Ceiling(lines_per_page - 3))

                ' With lines_per_page of 66.67 the closing rule lands on row 64, just past the
                ' last possible detail row, and the footer text on row 65.
                line_height = top_margin + (lines_printed * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_I_print_this_page = True Then
                    e.Graphics.DrawLine(myPen, left_margin, line_height, left_margin + 775, line_height)
                End If
                lines_printed = lines_printed + 1


                ' Characters 2 to 4 of the selected list item give the entry number used to look
                ' up its index line for the footer title.
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                ' The title is the first 40 characters of the index line passed through
                ' rtn.WipeOut and padded to 40, followed by 75 spaces and the page number.
                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 40)), 40) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)

                line_height = top_margin + (lines_printed * printFont.GetHeight(e.Graphics))

                what_page_to_print()
                If do_I_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, left_margin, line_height, New StringFormat())
                End If


                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1
                ' A FromPage of 0 is treated as printing all pages, so the method returns after
                ' this one page and leaves HasMorePages as set above.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then 'print ALL pages
                    Exit Do
                ElseIf PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Do
                Else
                    ' Inside a range, the method returns as soon as the page counter moves past
                    ' FromPage; until then the loop lays out the next page in this same call.
                    If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then Exit Sub
                End If

                ' The layout values are reset so the next pass through the loop starts a fresh
                ' page at the top margin.
                lines_per_page = 0
                line_height = 0
                lines_printed = 0
                left_margin = 10
                top_margin = 50
            Loop

        Catch ex As Exception
            ' Any failure while printing is reported in a message box with the full exception
            ' text, and the method then returns normally.
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        Finally
            ' The pen is disposed on every exit path, including the early Exit Sub and after an
            ' exception.
            If myPen IsNot Nothing Then myPen.Dispose()
        End Try

    End Sub

#End Region

End Class
