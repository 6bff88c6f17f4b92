' Draws a single printed page that lists thirteen report option settings read from Form4, then a
' footer near the bottom margin. Print_Options lays out rows by counting lines, where y = x_height
' + line_count × font height. Each draw is gated by the shared do_i_print_this_page flag, which
' what_page_to_print sets just before it. The header comes from Print_Top_Header_Detail, and the
' page counters move forward once per call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class Form1c
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' With Option Strict Off, e is reached late-bound, so e.HasMorePages, e.MarginBounds and
	''' e.Graphics resolve at run time on whatever object the caller passes.
	''' </summary>
	Public Sub Print_Options(ByRef sender As Object, ByRef e As Object) ' Printpagehandler
		
		' assumes Print_Edit_Listing is opening the page
		
		Dim y_loc As Single
		Dim x_height As Single
		Dim xx_height, y_loc_margin As Single
		Dim line_count As Integer
		Dim mar_left As Single
		Dim Top_Margin As Single
		Dim p As Pen = Nothing
		
		Try
			
			xx_height = 0
			y_loc = 0
			line_count = 0
			Top_Margin = 10
			x_height = 50
			p = New Pen(Color.Black, 1)
			e.HasMorePages = False
			' This is how many text lines fit in the margin height, used for the footer. For
			' example, 900 / 18 gives 50.
			y_loc_margin = e.MarginBounds.Height / printFont.GetHeight(e.Graphics) ' lines allowed
			
			' The body's positions are computed from line_count as it stands after this call.
			Call Print_Top_Header_Detail(e, y_loc, line_count, Top_Margin, x_height, p)
			
			line = Space(1)
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			' Only the drawing waits on the flag. line_count still advances, so every row keeps
			' the same position whether or not this page is actually drawn.
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 1
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				' The rule runs 775 units from the left offset, so with Top_Margin 10 it ends at x
				' = 785.
				e.Graphics().DrawLine(p, Top_Margin, y_loc, Top_Margin + 775, y_loc)
			End If
			line_count = line_count + 1
			
			' This call comes before any ud_opt_ value is read, so the rows below show whatever it
			' leaves in Form4's fields.
			Call Form4.Update_UD_Opt_Items_From_Table()
			
			' LSet pads or cuts the label to 55 characters, so each value starts at the same
			' character position.
			line = LSet("1.  Characters Per Inch", 55) & Form4.ud_opt_cpi.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			' Adding two leaves a blank line between options. With a font height of 16, option 1
			' at line_count 4 lands at y = 50 + 64 = 114.
			line_count = line_count + 2
			
			line = LSet("2.  Lines Per Inch", 55) & Form4.ud_opt_lpi.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("3.  Inches Per Page", 55) & Form4.ud_opt_ipp.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("4.  Records Per Page", 55) & Form4.ud_opt_rpp.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("5.  Print Landscape / Paper Size", 55) & Form4.ud_opt_print_landscape
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("6.  Date / Time in Upper Left Corner", 55) & Form4.ud_opt_date_in_corner
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("7.  Print Duplex (Long / Short Binding)", 55) & Form4.ud_opt_print_duplex
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			' nc_card_name and nf_name are indexed from zero (card - 1, item - 1).
			line = LSet("8.  Card, Item and Lines for Sketch Vector", 55) & "Card " & Form4.ud_opt_sketch_card.ToString & " (" & nc_card_name(Form4.ud_opt_sketch_card - 1) & "), Item " & Form4.ud_opt_sketch_item.ToString & " (" & RTrim(nf_name(Form4.ud_opt_sketch_card - 1, Form4.ud_opt_sketch_item - 1)) & "), # of Lines " & _
			Form4.ud_opt_sketch_lines.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			' This uses the same zero-based lookup as item 8. An exception here, such as an index
			' out of range, jumps to the Catch, and the rest of the page is not drawn.
			line = LSet("9.  Card, Item and Lines for Additions", 55) & "Card " & Form4.ud_opt_addition_card.ToString & " (" & nc_card_name(Form4.ud_opt_addition_card - 1) & "), Item " & Form4.ud_opt_addition_item.ToString & " (" & RTrim(nf_name(Form4.ud_opt_addition_card - 1, Form4.ud_opt_addition_item - 1)) & "), # of Lines " & _
			Form4.ud_opt_addition_lines.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("10. Width of Sketch on Report", 55) & Form4.ud_opt_sketch_width.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("11. Height of Sketch on Report", 55) & Form4.ud_opt_sketch_height.ToString
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = LSet("12. Display Sketch Errors (Y or N)", 55) & Form4.ud_opt_display_sketch_errors
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			' This setting is numeric, so it is shown as N for 0 and Y for any other value.
			If Form4.ud_opt_page_in_corner = 0 Then ' no
				line = LSet("13. Page Number in Upper Right Corner", 55) & "N"
			Else
				line = LSet("13. Page Number in Upper Right Corner", 55) & "Y"
			End If
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 2
			
			line = " "
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			line_count = line_count + 1
			
			e.HasMorePages = False
			' The footer is pinned to the bottom, not placed after the last option. Int truncates
			' first, so 50.6 lines gives line_count 48 for the rule and 49 for the footer text.
			line_count = CInt(Int(y_loc_margin)) - 2
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawLine(p, Top_Margin, y_loc, Top_Margin + 775, y_loc)
			End If
			line_count = line_count + 1
			
			' Characters 2 to 4 of the selected list entry are taken as the index number. An entry
			' beginning " 012" gives 12. A non-numeric slice throws and is caught below.
			ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
			
			' The footer is two spaces, then the index as three digits, then 39 columns of its
			' description line, 75 spaces, and "Page" with the count left-justified in three
			' columns.
			line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
			
			y_loc = x_height + (line_count * printFont.GetHeight(e.Graphics))
			
			Call what_page_to_print()
			If do_i_print_this_page = True Then
				e.Graphics().DrawString(line, printFont, Brushes.Black, Top_Margin, y_loc, New StringFormat)
			End If
			
			' Both counters advance only after the footer is built, so the page number printed is
			' the value from before this increment.
			what_page_am_i_on = what_page_am_i_on + 1
			
			print_page_count = print_page_count + 1
			
			' The handler always reports no further pages, so each call produces exactly one page.
			e.HasMorePages = False
			
		Catch ex As Exception
			MsgBox("Print_Options rtn failed: " & ex.ToString)
		Finally
			' The pen is disposed even when drawing failed partway through.
			If p IsNot Nothing Then p.Dispose()
		End Try
		
	End Sub
End Class
