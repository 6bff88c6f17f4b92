' Prints the option settings stored on Form4 as a single report page: a header, thirteen numbered
' option rows, and a footer pinned near the bottom of the page. Every row's vertical position is
' computed from a running row counter times the font height, offset by a fixed top margin. Before
' each draw, what_page_to_print is called, and the do_i_print_this_page flag it leaves decides
' whether that row is drawn. The method shares state with the rest of the form through fields such
' as line, ul, printFont, print_page_count and what_page_am_i_on, and it advances the page
' counters once per call.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both parameters are late-bound Objects. e must expose HasMorePages, MarginBounds and
    ''' Graphics, as print page event arguments do. X is the left edge of every row and Xb is the
    ''' top offset added to every row position.
    ''' </summary>
    Public Sub Print_Options(ByRef sender As Object, ByRef e As Object)

        Dim G_L_Pen As New Pen(Color.Black, 1)
        Try
            Dim Y As Single = 0.0F
            Dim yb As Single = 0.0F
            Dim vert As Integer = 0
            Dim X As Single = 10.0F
            Dim Xb As Single = 50.0F

            e.HasMorePages = False

            ' Y is how many text rows fit in the margin height. For example, a 900-unit margin
            ' height with a 15-unit font height gives 60 rows. This value is used only later, to
            ' place the footer.
            Y = (e.MarginBounds.Height) / _
                                        printFont.GetHeight(e.Graphics)

            ' The header is drawn first, and row placement below continues from the vert value as
            ' it stands after this call.
            Call Print_Top_Header_Detail(e, _
            yb, _
            vert, _
            X, _
            Xb, _
            G_L_Pen)

            line = Space(1)
            ' Row position is Xb + vert * fontHeight, so with a 15-unit font, vert 4 lands at 50 +
            ' 60 = 110. The same formula is repeated for every row below.
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            ' vert advances whether or not the row was drawn, so row positions stay the same
            ' regardless of the print flag.
            vert += 1


            ' Line between cards


            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                ' This separator rule is 775 units wide, starting at the left edge X.
                e.Graphics.DrawLine(G_L_Pen, _
                        X, _
                        yb, _
                        X + 775, _
                        yb)
            End If
            vert += 1
            ' This must run before any ud_opt_* value is read, so the printed values reflect the
            ' table rather than whatever Form4 last held.
            Form4.Update_UD_Opt_Items_From_Table()
            ' LSet pads or cuts each label to 55 characters, so every value starts in the same
            ' column.
            line = LSet("1.  Characters Per Inch", 55) + _
                                          Form4.ud_opt_cpi.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If

            ' Option rows are double spaced by advancing vert by 2.
            vert += 2
            line = LSet("2.  Lines Per Inch", 55) + _
                                          Form4.ud_opt_lpi.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("3.  Inches Per Page", 55) + _
                                          Form4.ud_opt_ipp.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("4.  Records Per Page", 55) + _
                                          Form4.ud_opt_rpp.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("5.  Print Landscape / Paper Size", 55) + _
                                          Form4.ud_opt_print_landscape
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("6.  Date / Time in Upper Left Corner", 55) + _
                                          Form4.ud_opt_date_in_corner
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("7.  Print Duplex (Long / Short Binding)", 55) + _
                                          Form4.ud_opt_print_duplex
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            ' The card and item numbers are 1-based on Form4, hence the minus 1 when indexing
            ' nc_card_name and nf_name. An index outside those arrays throws and ends up in the
            ' Catch below, so nothing after this row is drawn.
            vert += 2
            ' nc_card_name and nf_name take card and item minus 1.
            line = LSet("8.  Card, Item and Lines for Sketch Vector", 55) + _
                                          "Card " + _
                                          Form4.ud_opt_sketch_card.ToString + _
                                          " (" + _
                                          nc_card_name(Form4.ud_opt_sketch_card - 1) + _
                                          "), " + _
                                          "Item " + _
                                          Form4.ud_opt_sketch_item.ToString + _
                                          " (" + _
                                          RTrim(nf_name(Form4.ud_opt_sketch_card - 1, _
                                          Form4.ud_opt_sketch_item - 1)) + _
                                          "), " + _
                                          "# of Lines " + _
                                          Form4.ud_opt_sketch_lines.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            ' This row is built the same way as row 8, but from the addition card, item and line
            ' settings.
            line = LSet("9.  Card, Item and Lines for Additions", 55) + _
                                          "Card " + _
                                          Form4.ud_opt_addition_card.ToString + _
                                          " (" + _
                                          nc_card_name(Form4.ud_opt_addition_card - 1) + _
                                          "), " + _
                                          "Item " + _
                                          Form4.ud_opt_addition_item.ToString + _
                                          " (" + _
                                          RTrim(nf_name(Form4.ud_opt_addition_card - 1, _
                                          Form4.ud_opt_addition_item - 1)) + _
                                          "), " + _
                                          "# of Lines " + _
                                          Form4.ud_opt_addition_lines.ToString

            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("10. Width of Sketch on Report", 55) + _
                                          Form4.ud_opt_sketch_width.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("11. Height of Sketch on Report", 55) + _
                                          Form4.ud_opt_sketch_height.ToString
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            line = LSet("12. Display Sketch Errors (Y or N)", 55) + _
                                          Form4.ud_opt_display_sketch_errors
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            ' This value is shown as a flag: 0 prints N and any other value prints Y.
            If Form4.ud_opt_page_in_corner = 0 Then
                line = LSet("13. Page Number in Upper Right Corner", 55) + "N"
            Else
                line = LSet("13. Page Number in Upper Right Corner", 55) + "Y"
            End If

            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 2
            ' Line between cards

            line = " "
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If
            vert += 1

            ' The footer ignores how far the body reached and is placed by page capacity instead.
            ' With Y = 60, the rule goes at row 58, at 50 + 58 * 15 = 920, and the footer text
            ' goes at row 59.
            e.HasMorePages = False
            ' The footer goes on the last two rows of the computed page capacity.
            vert = CInt(Int(Y)) - 2

            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(G_L_Pen, _
                        X, _
                        yb, _
                        X + 775, _
                        yb)
            End If
            vert += 1
            ' ul is taken from characters 2 to 4 of the selected list entry. A non-numeric slice
            ' or no selection throws and is reported by the Catch.
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))

            ' The footer line holds two spaces, ul zero-padded to three digits (7 becomes "007"),
            ' and the first 39 characters of univers_index_line(ul) passed through rtn.WipeOut and
            ' padded to 39. It then adds 75 spaces and the page count formatted as ##0, padded to
            ' three characters.
            line = Space(2) + _
                   Format(ul, "000") + _
                   " " + _
                   LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) + _
                   Space(75) + _
                   "Page " + _
                   LSet(Format(print_page_count, "##0"), 3)
            yb = Xb + vert * printFont.GetHeight(e.Graphics)
            Call what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, X, yb, _
                    New StringFormat)
            End If

            ' Both counters advance once per call, including when do_i_print_this_page suppressed
            ' every row, so the next call sees the next page number.
            what_page_am_i_on += 1
            print_page_count += 1
            ' Each call renders exactly one page, so the print job stops after it.
            e.HasMorePages = False
            Exit Sub

        Catch ex As Exception
            ' Any failure during layout is shown to the user rather than propagated to the print
            ' caller. Rows drawn before the failure remain on the page.
            MsgBox("Print_Options rtn failed: " + ex.ToString)

        Finally
            ' The pen is released on every exit path, including the Exit Sub above and the
            ' exception path.
            G_L_Pen.Dispose()
        End Try

    End Sub

End Class
