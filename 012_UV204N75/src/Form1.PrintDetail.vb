' Print_Detail lays out one page of a value table report on each pass of its loop, using
' late-bound print event arguments. Each page carries a header, the table's title, column, row and
' element-type lines, one segment of the table's cells, and a footer with the page number. The
' segment's starting cell is kept in the form fields RBase and CBase, along with the page counters
' print_page_count and what_page_am_i_on, so that repeated print events walk through the table.
' Every draw call first runs what_page_to_print, and only draws when do_i_print_this_page is True.
' Pages before the requested starting page are therefore laid out without being drawn, and the
' loop moves past them within a single event.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Drawing.Printing


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Because sender and e are typed Object, e.MarginBounds, e.Graphics and e.HasMorePages are
    ''' resolved by late binding at run time. The mixed-case spelling e.hasmorepages further down
    ''' reaches the same member.
    ''' </summary>
    Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        ' The pen is declared outside the Try block so that the Finally clause can dispose of it
        ' on every exit path.
        Dim myPen As Pen = Nothing

        Try
            Dim ht_ud As Single = 0
            Dim line_ypos_ud As Single = 0
            Dim line_count As Integer = 0
            Dim xpos_ud As Single = 10
            ' Each line's vertical position is ypos_ud plus line_count times the font height. For
            ' example, with a font height of 15 and line_count 3, a line is drawn at 50 + 45 = 95.
            Dim ypos_ud As Single = 050
            myPen = New Pen(Drawing.Color.Black, 1)
            Dim field_text As String
            Dim search_text As String
            Dim idx As Integer

            Do

                ' The page is assumed to be the last one until the segment logic further down
                ' decides otherwise.
                e.HasMorePages = False


                'What we are doing here is we are dividing the
                'HasMorePages is subroutines bottom bound ie e.MarginBounds.Height by GetHeight which is
                'printFont.GetHeight (e.Graphics)
                'That way we get an idea of the number of liness that we can print on each page.
                'This number is called the pagesize and that is per page
                ht_ud = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

                '---------------------------------
                Call Print_Top_Header(e, line_ypos_ud, line_count, xpos_ud, ypos_ud, myPen)
                '---------------------------------

                Table_Nbr = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                ' The table number is taken from characters 2 to 4 of the selected list entry and
                ' shown as three digits. It is followed by the first 40 characters of that table's
                ' index line, passed through rtn.WipeOut.
                line = Space(35) & "Table: " & Format(Table_Nbr, "000") & " " & rtn.WipeOut(Mid(univers_index_line(Table_Nbr), 1, 40))
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                ' line_count advances whether or not the line is drawn, so a skipped page keeps
                ' exactly the same layout as a printed one.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1
                ' Header type codes 1, 2 and 3 are named Integer, Single and Text; any other code
                ' prints as Unknown.
                Select Case Form2.ud_col_hdr_type
                    Case 1
                        field_text = "Integer"
                    Case 2
                        field_text = "Single"
                    Case 3
                        field_text = "Text"
                    Case Else
                        field_text = "Unknown"
                End Select
                ' Search method codes run from 0 (Direct) to 4 (Interpolate); any other code
                ' prints as Unknown.
                Select Case Form2.ud_col_search_method
                    Case 0
                        search_text = "Direct"
                    Case 1
                        search_text = "Exact"
                    Case 2
                        search_text = "Nearest"
                    Case 3
                        search_text = "Equal or Next Highest"
                    Case 4
                        search_text = "Interpolate"
                    Case Else
                        search_text = "Unknown"
                End Select
                ' LSet pads or cuts the description to exactly 8 characters, which keeps the type
                ' and search labels in fixed columns.
                line = Space(30) & "Col Desc: " & LSet(RTrim(Form2.ud_col_desc), 8) & Space(2) & "Col Type: " & LSet(field_text, 8) & Space(2) & "Col Search: " & search_text
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1
                Select Case Form2.ud_row_hdr_type
                    Case 1
                        field_text = "Integer"
                    Case 2
                        field_text = "Single"
                    Case 3
                        field_text = "Text"
                    Case Else
                        field_text = "Unknown"
                End Select
                Select Case Form2.ud_row_search_method
                    Case 0
                        search_text = "Direct"
                    Case 1
                        search_text = "Exact"
                    Case 2
                        search_text = "Nearest"
                    Case 3
                        search_text = "Equal or Next Highest"
                    Case 4
                        search_text = "Interpolate"
                    Case Else
                        search_text = "Unknown"
                End Select
                line = Space(30) & "Row Desc: " & LSet(RTrim(Form2.ud_row_desc), 8) & Space(2) & "Row Type: " & LSet(field_text, 8) & Space(2) & "Row Search: " & search_text
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1
                ' The element-type line is centred in a width of 120 characters, at about 10
                ' characters per element. For 3 elements, (120 - 30) / 2 gives 45 leading spaces.
                element_space = (120 - (Form2.ud_cell_element_count * 10)) / 2
                line = Space(element_space) & "Element Type: "
                For idx = 0 To Form2.ud_cell_element_count - 1
                    line = line & idx + 1 & "="
                    Select Case Form2.ud_cell_element_type(idx)
                        Case 1
                            line = line & "Integer "
                        Case 2
                            line = line & "Single  "
                        ' Text element types are codes above 99. A code from 3 to 99 contributes
                        ' only its "n=" prefix.
                        Case Is > 99
                            line = line & "Text    "
                    End Select
                Next

                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                ' Adding 2 leaves a blank line between the description block and the table grid.
                line_count += 2
30100:

                ' Print each CROSS-SEGMENT of the table.
                ' -----------------------------------

                ' Compute column limit.
                If CBase + NbrCols < Form2.ud_col_count Then
                    ' ColLimit is NbrCols unless fewer columns remain. For example, with 25
                    ' columns, NbrCols 10 and CBase 20, the test 30 < 25 fails, so ColLimit
                    ' becomes 25 - 20 = 5.
                    ColLimit = NbrCols
                Else
                    ColLimit = Form2.ud_col_count - CBase
                End If

                ' Compute row limit.
                If RBase + NbrRows < Form2.ud_row_count Then
                    ' RowLimit follows the same rule: NbrRows rows per segment, or whatever
                    ' remains after RBase.
                    RowLimit = NbrRows
                Else
                    RowLimit = Form2.ud_row_count - RBase
                End If

                ' Get count of dependent variables.
                LstElm = Form2.ud_cell_element_count

                ' This line numbers the columns of the segment from CBase + 1, each formatted with
                ' ColNbr, after UMargin spaces.
                line = Space(UMargin) & " "
                For idx = 0 To ColLimit - 1
                    line = line & Format(CBase + (idx + 1), ColNbr)
                Next idx
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1

                ' Print column header row.
                line = Space(UMargin) & " "
                ' Str puts a leading space before non-negative numbers, which LTrim removes. Each
                ' header value is then padded to the width of ColFmt so it lines up under its
                ' column number.
                ITyp = Form2.ud_col_hdr_type
                For idx = 0 To ColLimit - 1
                    ' Get column header value.
                    IVal = Form2.ud_col_hdr_value(CBase + idx)
                    ' Convert column header value to proper type.
                    If ITyp = 1 Then
                        ' Format Integer column value.
                        Valu = LTrim(Str(CShort(IVal)))
                    ElseIf ITyp = 2 Then
                        ' Format Single column value.
                        Valu = LTrim(Str(CSng(IVal)))
                    Else
                        ' Format Text column value.
                        Valu = IVal
                    End If
                    ' Add field to line of output.
                    line = line & LSet(Valu, Len(ColFmt))
                Next idx
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1
                ' Print column separator line.
                line = Space(UMargin) & "+"
                ' One Dash string is added per column, closing off the header beneath the "+"
                ' corner.
                For idx = 0 To ColLimit - 1
                    line = line & Dash
                Next idx
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If
                line_count += 1
                ' Initialize line count.
                Lin = 12

                ' Print each ROW of the table.
                ' -------------------------
                For Row = 0 To RowLimit - 1

                    ' Print each ELEMENT of the table.
                    ' ---------------------------
                    For Ele = 0 To LstElm - 1

                        ' Print each COLUMN of the table.
                        ' ------------------------
                        For Col = 0 To ColLimit - 1

                            ' Get table data from array.
                            TblBuf = Form2.ud_element(RBase + Row, CBase + Col, Ele)

                            ' The first column of each element line starts a new line. Element 0
                            ' gets the row number, element 1 gets the row header value, and later
                            ' elements get blanks as wide as RowNbr. After that comes the
                            ' element's description.
                            If Col = 0 Then

                                If Ele = 0 Then
                                    ' Variable row field.
                                    line = Format(RBase + (Row + 1), RowNbr)
                                Else
                                    If Ele = 1 Then
                                        ITyp = Form2.ud_row_hdr_type
                                        ' Get row header value.
                                        IVal = Form2.ud_row_hdr_value(RBase + Row)
                                        ' Convert row header value to proper type.
                                        If ITyp = 1 Then
                                            ' Format Integer row value.
                                            Valu = LTrim(Str(CShort(IVal)))
                                        ElseIf ITyp = 2 Then
                                            ' Format Single row value.
                                            Valu = LTrim(Str(CSng(IVal)))
                                        Else
                                            ' Format Text row value.
                                            Valu = IVal
                                        End If
                                        ' Add field to line of output.
                                        line = LSet(Valu, Len(RowFmt))
                                    Else
                                        ' Variable row field.
                                        line = Space(Len(RowNbr))
                                    End If
                                End If

                                ' Append name of dependent variable.
                                line = line & LSet(rtn.WipeOut(Form2.ud_cell_element_desc(Ele)), Len(EdFmt) - 2) & " |"

                            End If

                            ' Check for no data accumulated.
                            If TblBuf = Nothing Then

                                ' Load default value into element buffer.
                                If Form2.ud_cell_element_type(Ele) = 1 Then
                                    ' Buffer Integer zero into buffer.
                                    TblBuf = CShort(0)
                                ElseIf Form2.ud_cell_element_type(Ele) = 2 Then
                                    ' Buffer floating point zero into buffer.
                                    TblBuf = 0.0!
                                Else
                                    ' Buffer blank text into buffer.
                                    TblBuf = " "
                                End If

                            End If

                            ' Output value for each element type.
                            If Form2.ud_cell_element_type(Ele) = 1 Then

                                ' Integer element type.
                                field_text = Format(Ele + 1, ElmFmt)
                                ' field_text starts as the element number in ElmFmt. The Mid
                                ' statement then overwrites it from position 5 without changing
                                ' its length, so a long value is cut at the field's end.
                                Mid(field_text, 5, Len(field_text)) = CStr(TblBuf)
                                line = line & field_text

                            ElseIf Form2.ud_cell_element_type(Ele) = 2 Then

                                ' Floating point element type.
                                field_text = Format(Ele + 1, ElmFmt)
                                Mid(field_text, 5, Len(field_text)) = CStr(TblBuf)
                                line = line & field_text


                            Else

                                ' Alpha-numeric element type.
                                field_text = Format(Ele + 1, ElmFmt)
                                ' Text cell values pass through rtn.WipeOut before they are placed
                                ' into the field, whereas numeric values are converted with CStr.
                                Mid(field_text, 5, Len(field_text)) = rtn.WipeOut(TblBuf)
                                line = line & field_text

                            End If

                            '<-Next Col
                        Next Col

                        ' One line is printed per element of each row, so a row with three
                        ' elements takes three lines plus a separator.
                        line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                        End If
                        line_count += 1
                        ' Increment line counter.
                        Lin = Lin + 1

                        '<-Next Ele
                    Next Ele

                    ' With a single element, the element line carries only the row number. The
                    ' separator line below therefore shows the row header value, padded to the
                    ' width of RowFmt, then spaces up to the "+" at the edge of the description
                    ' column.
                    If LstElm = 1 Then

                        ITyp = Form2.ud_row_hdr_type
                        ' Get row header value.
                        IVal = Form2.ud_row_hdr_value(RBase + Row)
                        ' Convert row header value to proper type.
                        If ITyp = 1 Then
                            ' Format Integer row value.
                            Valu = LTrim(Str(CShort(IVal)))
                        ElseIf ITyp = 2 Then
                            ' Format Single row value.
                            Valu = LTrim(Str(CSng(IVal)))
                        Else
                            ' Format Text row value.
                            Valu = IVal
                        End If
                        ' Add field to line of output.
                        line = LSet(Valu, Len(RowFmt))

                        ' This keeps the "+" aligned with the " |" that ends the description on
                        ' the element lines.
                        line = line & Space(Len(EdFmt) - 1) & "+"

                    Else

                        ' Print column trailer line.
                        line = Space(UMargin) & "+"

                    End If
                    ' The trailer receives one Dash per column in the segment, matching the
                    ' separator under the column headers.
                    For Col = 0 To ColLimit - 1
                        line = line & Dash
                    Next Col
                    line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                    End If
                    line_count += 1
                    ' Increment line counter.
                    Lin = Lin + 1

                    '<-Next Row
                Next Row

                ' Update row base.
                RBase = RBase + RowLimit

                ' Segments advance down the rows first and only then across the columns. For
                ' example, with 25 rows and NbrRows 10, RBase takes the values 0, 10 and 20, then
                ' returns to 0 while CBase moves on by ColLimit.
                If RBase >= Form2.ud_row_count Then
                    RBase = 0
                    ' Update column base.
                    CBase = CBase + ColLimit

                    ' Once both rows and columns are used up, the GoTo skips setting HasMorePages
                    ' to True, so the footer still prints on this final page.
                    If CBase >= Form2.ud_col_count Then
                        ' Done printing table.
                        e.hasmorepages = False
                        GoTo 30200
                    End If

                End If
                ' Indicate another page is required.
                e.hasmorepages = True
30200:
                '-------------------------
                line_count = 80
                '-------------------------
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    ' The footer rule runs 775 units across, starting from the left offset of 10.
                    e.Graphics.DrawLine(myPen, xpos_ud, line_ypos_ud, xpos_ud + 775, line_ypos_ud)
                End If
                line_count += 1
                '-------------------------

                line = "VALUE TABLE DETAIL" & Space(87) & "Page " & Format(print_page_count, "##")
                line_ypos_ud = ypos_ud + line_count * printFont.GetHeight(e.Graphics)
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xpos_ud, line_ypos_ud, New StringFormat())
                End If

                ' Both counters advance once per laid-out page, whether or not the page was drawn.
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1

                ' When FromPage is 0, no page range was chosen. Exactly one page is produced per
                ' event, and HasMorePages keeps the value set by the segment logic.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    Exit Do
                End If

                ' Once the count passes ToPage, the job ends, even if segments of the table remain
                ' unprinted.
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Do
                End If

                ' Having passed FromPage means this page was actually drawn, so the event returns.
                ' Exit Sub still runs the Finally clause, which disposes of the pen.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub
                End If

                ' A page before the range has only been laid out. The position variables return to
                ' their starting values so that the next page is laid out from the top within this
                ' same event.
                ht_ud = 0
                line_ypos_ud = 0
                line_count = 0
                xpos_ud = 10
                ypos_ud = 50

            Loop

        Catch exp As Exception
            ' Any failure, such as an unselected list entry or an out-of-range array index, is
            ' reported in a message box. The event then returns normally.
            MsgBox("Print_Detail rtn failed: " & exp.ToString)
        Finally
            ' The Finally clause runs on every exit, including Exit Do and Exit Sub, so the pen is
            ' never left undisposed.
            If myPen IsNot Nothing Then myPen.Dispose()


        End Try

    End Sub

End Class
