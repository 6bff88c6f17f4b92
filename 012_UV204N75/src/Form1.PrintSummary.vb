' Lays out printed pages for the form's print job. Prep_Detail_Print sizes padding strings and
' page geometry from Form2's row, column and cell-element settings, so detail output can line up
' within 132 characters by 66 lines. Print_Summary draws pages of the value-table index, resuming
' from the shared counter ul on each call and setting e.HasMorePages so the print framework calls
' it again. Before each draw it asks what_page_to_print whether what_page_am_i_on falls in the
' dialog's page range, so out-of-range pages are laid out but not drawn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Drawing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Sub Prep_Detail_Print()
        Try
            LstElm = Form2.ud_cell_element_count
            ' Type 1 (row number) and type 2 (date) get fixed widths of 6 and 9; any other type is
            ' sized from the header texts.
            If Form2.ud_row_hdr_type = 1 Then
                ' row num
                RowFmt = "      "
            ElseIf Form2.ud_row_hdr_type = 2 Then
                ' date
                RowFmt = "         "
            Else
                RowFmt = "  "
                ' builds a rowfmt string that is as long as the longest value
                ' in the rowhdrvalues array
                For i = 0 To Form2.ud_row_count - 1
                    Do While Len(RowFmt) < Len(Form2.ud_row_hdr_value(i))
                        ' Mid(RowFmt, 2) drops one character and two are added, so each pass grows
                        ' RowFmt by one until it matches the longest header.
                        RowFmt = "  " + Mid(RowFmt, 2)
                    Loop
                Next
            End If
            If Form2.ud_col_hdr_type = 1 Then
                ' col num
                ColFmt = "      "
            ElseIf Form2.ud_col_hdr_type = 2 Then
                ' date
                ColFmt = "         "
            Else
                ColFmt = "  "
                ' builds a colfmt string that is as long as the longest value
                ' in the colhdrvalues array
                For i = 0 To Form2.ud_col_count - 1
                    Do While Len(ColFmt) < Len(Form2.ud_col_hdr_value(i))
                        ColFmt = "  " + Mid(ColFmt, 2)
                    Loop
                Next
            End If
            ElmFmt = "  "
            EdFmt = "  "
            ' Widths only ever grow, so ElmFmt ends as wide as the widest element type. With types
            ' 1 and 112 it becomes 6 spaces, then 12.
            For i = 0 To LstElm - 1
                If Form2.ud_cell_element_type(i) = 1 _
                    And Len(ElmFmt) < 6 Then
                    ElmFmt = "      "
                ElseIf Form2.ud_cell_element_type(i) = 2 _
                    And Len(ElmFmt) < 9 Then
                    ElmFmt = "         "
                ElseIf Form2.ud_cell_element_type(i) > 99 _
                    And Len(ElmFmt) < Form2.ud_cell_element_type(i) - 100 Then
                    Do While Len(ElmFmt) < Form2.ud_cell_element_type(i) - 100
                        ElmFmt = "  " + Mid(ElmFmt, 2)
                    Loop
                End If
                Do While Len(EdFmt) < Len(Form2.ud_cell_element_desc(i))
                    EdFmt = "  " + Mid(EdFmt, 2)

                Loop
            Next
            ' With ElmFmt at 12 spaces this gives "00: " plus 12 plus one space, 17 characters,
            ' padded to ColFmt and closed by "|".
            ElmFmt = "00: " + ElmFmt + " "
            Do While Len(ElmFmt) < Len(ColFmt)
                ElmFmt = ElmFmt + " "
            Loop
            ElmFmt = ElmFmt + "|"
            EdFmt = EdFmt + " |"
            ColNbr = "Col 00"
            Do While Len(ColNbr) < Len(ElmFmt)
                ColNbr = ColNbr + " "
            Loop
            Do While Len(ColFmt) < Len(ElmFmt)
                ColFmt = ColFmt + " "
            Loop
            ' The dash rule is one character shorter than the padded column so that the "+" sits
            ' under the "|" column divider.
            Dash = StrDup(Len(ColFmt) - 1, "-") + "+"
            RowNbr = "Row 00"
            Do While Len(RowNbr) < Len(RowFmt)
                RowNbr = RowNbr + " "
            Loop
            ' UMargin is taken before RowNbr gets its trailing space.
            UMargin = Len(RowNbr) + Len(EdFmt)
            RowNbr = RowNbr + " "
            Do While Len(RowFmt) < Len(RowNbr)
                RowFmt = RowFmt + " "
            Loop
            ' Columns that fit across a 132-character line after the row label and element
            ' description. Each row uses LstElm lines plus one, so with 3 elements 66 \ 4 gives 16
            ' rows per page.
            NbrCols = (132 - Len(RowNbr) - Len(EdFmt)) \ Len(ColNbr)
            NbrRows = 66 \ (LstElm + 1)
            Pg = 1
            CBase = 0
            RBase = 0
            UIn = ""
        Catch ex As Exception
            MsgBox("Prep_Detail_Print rtn failed: " + ex.ToString)
        End Try
    End Sub

    Sub Print_Summary(ByRef sender, ByRef e)
        Dim blackPen As System.Drawing.Pen = Nothing
        Try
            Dim vertical_lines As Single
            Dim start_this_page As Single
            Dim ypos As Single
            Dim xposl As Single
            Dim line_count As Integer
            Dim max_vertical_lines As Single
            blackPen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
            Dim fiscal_start_month As Integer
            Dim this_fiscal_year As Integer
            Dim first_friday_in_this_fiscal_year As Integer
            vertical_lines = 0
            ypos = 0
            line_count = 0
            xposl = 10
            start_this_page = 50


            Do
                e.HasMorePages = False
                ' Number of text lines that fit in the margin height; entries stop 3 lines short
                ' of this.
                max_vertical_lines = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                Print_Top_Header(e, ypos, line_count, xposl, start_this_page, blackPen)
                line = "Table Description                            Creation Date"
                ypos = start_this_page + (line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xposl, ypos, New StringFormat)
                End If
                line_count = line_count + 1
                ypos = start_this_page + (line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(blackPen, xposl, ypos, xposl + 775, ypos)
                End If
                line_count = line_count + 1

                ' ul is not reset here, so each page picks up where the previous one stopped.
                ' Empty entries are skipped without using a line.
                Do Until line_count >= max_vertical_lines - 3
                    If univers_index_line(ul) <> Nothing Then
                        fiscal_start_month = Asc(Mid(univers_index_line(ul), 41, 1))
                        first_friday_in_this_fiscal_year = Asc(Mid(univers_index_line(ul), 42, 1))
                        ' Two character codes pack the date. Char 41 holds (year - 1900) * 2 plus
                        ' the top month bit. Char 42 holds the low three month bits * 32 plus the
                        ' day. Codes 247 and 101 give 2023, month 8 + 3 = 11 and day 5, printed as
                        ' 11/05/2023. A year 128 or more before this one was stored from 2028 on,
                        ' when the 7 bits of the year started again, and gets the 128 years back.
                        univers_index_date_yr = 1900 + Int(fiscal_start_month / 2) ' =year
                        ' DateString is mm-dd-yyyy, so characters 7 to 10 are the current year.
                        If univers_index_date_yr + 128 <= CInt(Mid(DateString, 7, 4)) Then univers_index_date_yr = univers_index_date_yr + 128
                        univers_index_date_mo = (fiscal_start_month Mod 2) * 8 + Int(first_friday_in_this_fiscal_year / 32) ' =month
                        univers_index_date_da = first_friday_in_this_fiscal_year Mod 32
                        ' Entry line: a three-digit index, the first 40 characters of the entry
                        ' run through rtn.WipeOut, then the date as mm/dd/yyyy.
                        line = " " & Format(ul, "000").ToString & "  " & rtn.WipeOut((Mid(univers_index_line(ul), 1, 40))) & " " & Format(univers_index_date_mo, "00") & "/" & Format(univers_index_date_da, "00") & "/" & univers_index_date_yr
                        ypos = start_this_page + (line_count * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, Brushes.Black, xposl, ypos, New StringFormat)
                        End If
                        line_count = line_count + 1
                    End If
                    ul = ul + 1
                    ' When ul reaches 1000, line is cleared so the check below sees the end of the
                    ' table.
                    If ul = 1000 Then
                        line = Nothing
                        Exit Do
                    End If
                Loop
                ' line still holds the last text set on this page. Only the ul = 1000 case leaves
                ' it Nothing, which ends the job.
                If line <> Nothing Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If
                line_count = 80
                ypos = start_this_page + (line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawLine(blackPen, xposl, ypos, xposl + 775, ypos)
                End If
                line_count = line_count + 1
                line = "VALUE TABLE SUMMARY     " + Space(87) + "Page " + Format(print_page_count, "##")
                ypos = start_this_page + (line_count * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, Brushes.Black, xposl, ypos, New StringFormat)
                End If
                what_page_am_i_on = what_page_am_i_on + 1
                print_page_count = print_page_count + 1
                ' With no range selected, one page is drawn per call and the framework calls again
                ' while HasMorePages is True.
                If PrintDialog1.PrinterSettings.FromPage = 0 Then
                    Exit Do ' NOT PRINTING A SPECIFIC RANGE. PRINTING IT ALL
                End If
                If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                    e.HasMorePages = False
                    Exit Do ' IF WE HAVE PAGED THROUGH THE TO PAGE, STOP AS WE ARE DONE. THIS IS MAINLY FOR THIS LAST PAGE 
                End If
                ' Pages before FromPage are looped through in this same call without drawing. Once
                ' the page just finished is in range, the routine returns so the framework can
                ' output it and call again.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub ' exit this rtn and do not execute the stuff below. Go back to form1 main program and do a return that will start this rtn off again 
                End If
                vertical_lines = 0
                ypos = 0
                line_count = 0
                xposl = 10
                start_this_page = 50

            Loop
        Catch ex As Exception
            MsgBox("Print_Summary rtn failed: " + ex.ToString)
        Finally
            ' Finally also runs on the Exit Sub above, so the pen is released on every path.
            If blackPen IsNot Nothing Then
                blackPen.Dispose()
            End If
        End Try
    End Sub

    Sub what_page_to_print()
        Try
            ' Returns True for every page when FromPage is 0; otherwise only for FromPage <=
            ' what_page_am_i_on <= ToPage. With a range of 2 to 3, page 1 and page 4 give False.
            do_i_print_this_page = True
            If PrintDialog1.PrinterSettings.FromPage = 0 Then
                Exit Sub ' this is not printing a range, it is printing it all , so print everything
            End If
            If PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on Then ' we are at least at the from p[age
                If PrintDialog1.PrinterSettings.ToPage < what_page_am_i_on Then ' we are past the to page, so stoped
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
