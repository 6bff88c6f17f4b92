' Draws one printed page of a cross-tab's setup, reading the chosen factors, breaks and frequency
' options from Form2. Print_Top_Header_Detail draws the page header first, then the body rows and
' a footer. Each row follows the same pattern: compute its vertical position from a running line
' counter, call what_page_to_print, and draw only when do_i_print_this_page is True. The shared
' counters what_page_am_i_on and print_page_count, together with the PrintDialog1 page range,
' decide whether the loop draws the page again or stops.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Because e is Object and Option Strict is Off, HasMorePages, MarginBounds and Graphics are
	''' resolved at run time. The caller must pass an object that has them, such as a
	''' PrintPageEventArgs.
	''' </summary>
	Public Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
		Dim one_pen As Pen
		Dim line_nr As Integer
		Dim vf_cardtype As String
		Dim vf_itemtype As String
		Dim rm8 As Integer
		Dim next_print_begin As Single
		Dim height_of_line As Single
		Dim begin_here As Single = 0
		Dim hf_cardtype As String
		Dim hf_itemtype As String
		Dim begin_here_2 As Single = 0
		Dim sf_cardtype As String
		Dim sf_itemtype As String
		line_nr = 0
		' Left margin of 10 and top offset of 50. Every row's Y position is built from these two
		' values.
		next_print_begin = 10
		height_of_line = 50
		one_pen = New Pen(Color.Black, 1)
		Try
			
			Do 
				e.HasMorePages = False
				begin_here = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
				Call Print_Top_Header_Detail(e, begin_here_2, line_nr, next_print_begin, height_of_line, one_pen)
				line = VB.Space(11) & "Vertical Factor" & VB.Space(25) & "Horizontal Factor" & VB.Space(22) & "Statistics Factor"
				' Y = 50 + line_nr * font height. For example, with a font height of 15 and
				' line_nr 2, the row is drawn at 80.
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawLine(one_pen, next_print_begin, begin_here_2, next_print_begin + 775, begin_here_2)
				line_nr = line_nr + 1
				
				' A card type of 0 means no factor was chosen. Card and item numbers start at 1,
				' so 1 is subtracted to index the name arrays. Unset factors get blanks so the row
				' keeps its layout.
				If Form2.ud_vertical_card_type > 0 Then
					vf_cardtype = nc_card_name(Form2.ud_vertical_card_type - 1)
					vf_itemtype = nf_name(Form2.ud_vertical_card_type - 1, Form2.ud_vertical_item_nr - 1)
				Else
					vf_cardtype = VB.Space(4)
					vf_itemtype = VB.Space(20)
				End If 
				If Form2.ud_horizontal_card_type > 0 Then
					hf_cardtype = nc_card_name(Form2.ud_horizontal_card_type - 1)
					hf_itemtype = nf_name(Form2.ud_horizontal_card_type - 1, Form2.ud_horizontal_item_nr - 1)
				Else
					hf_cardtype = VB.Space(4)
					hf_itemtype = VB.Space(20)
				End If 
				If Form2.ud_statistics_card_type > 0 Then
					sf_cardtype = nc_card_name(Form2.ud_statistics_card_type - 1)
					sf_itemtype = nf_name(Form2.ud_statistics_card_type - 1, Form2.ud_statistics_item_nr - 1)
				Else
					sf_cardtype = VB.Space(4)
					sf_itemtype = VB.Space(20)
				End If 
				' Each factor prints as number(card name),item number followed by the trimmed item
				' name. LSet pads or cuts that name to 20 characters, which keeps the three
				' columns aligned.
				line = VB.Space(11) & Form2.ud_vertical_card_type & "(" & vf_cardtype & ")," & Form2.ud_vertical_item_nr & VB.LSet("(" & RTrim(vf_itemtype) & ")", 20) & VB.Space(10) & Form2.ud_horizontal_card_type & "(" & hf_cardtype & ")," & Form2.ud_horizontal_item_nr & VB.LSet("(" & RTrim(hf_itemtype) & ")", 20) & VB.Space(10) & Form2.ud_statistics_card_type & "(" & sf_cardtype & ")," & Form2.ud_statistics_item_nr & VB.LSet("(" & RTrim(sf_itemtype) & ")", 20)
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 2
				
				' Seven vertical break rows are printed. The horizontal break is added only for
				' indices 0 to 5, so the seventh row holds only a vertical break.
				For rm8 = 0 To 6 
					line = "Break # " & rm8 + 1 & VB.Space(2) & VB.LSet(Form2.ud_vertical_break(rm8), 30) & VB.Space(10)
					If rm8 < 6 Then
						line = line & VB.LSet(Form2.ud_horizontal_break(rm8), 30)
					End If 
					begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
					Call what_page_to_print()
					If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
					line_nr = line_nr + 1
					
				Next rm8
				' Skipping one line leaves a blank row between the breaks and the frequency line.
				line_nr = line_nr + 1
				line = "Frequency = "
				For rm8 = 0 To 6 
					If Form2.ud_frequency(rm8) > 0 Then
						line = line & Form2.ud_frequency(rm8) & ","
					End If 
				Next rm8
				' Drops the last character. With frequencies 1,0,3 and the rest 0, "Frequency =
				' 1,3," becomes "Frequency = 1,3". If no frequency is above 0, the trailing space
				' is removed instead.
				line = VB.Mid(line, 1, VB.Len(line) - 1)
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "1=Count"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "2=Percentage"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "3=Percentage by Row"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "4=Percentage by Column"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "5=Total of Third Factor"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "6=Mean of Third Factor"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				line = VB.Space(12) & "7=Percentage Aggregate of Third Factor"
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				line_nr = line_nr + 1
				
				' Setting this lets the loop end. The page-range branch below clears it again when
				' the page must be drawn once more.
				finished_detail = True
				e.HasMorePages = False
				' The footer is always placed at row 80, however many body rows were used.
				line_nr = 80
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				
				If do_i_print_this_page = True Then Call e.Graphics.DrawLine(one_pen, next_print_begin, begin_here_2, next_print_begin + 775, begin_here_2)
				line_nr = line_nr + 1
				ul = VB.Mid(ListBox1.SelectedItem.ToString, 2, 3)
				' Format "000" pads the number to three digits. Characters 395 to 424 of the index
				' line are cleaned by WipeOut and padded to 39 characters. The page number is
				' left-aligned in three characters.
				line = VB.Space(2) & VB.Format(ul, "000") & " " & VB.LSet(rtn.WipeOut(VB.Mid(univers_index_line(ul), 395, 30)), 39) & VB.Space(75) & "Page " & VB.LSet(VB.Format(print_page_count, "##0"), 3)
				begin_here_2 = height_of_line + (line_nr * printFont.GetHeight(e.Graphics))
				Call what_page_to_print()
				If do_i_print_this_page = True Then Call e.Graphics.DrawString(line, printFont, Brushes.Black, next_print_begin, begin_here_2, New StringFormat)
				what_page_am_i_on = what_page_am_i_on + 1
				
				print_page_count = print_page_count + 1
				' A FromPage of 0 means no page range was set, so the page is drawn once. With a
				' range, printing stops after print_page_count passes ToPage.
				If (PrintDialog1.PrinterSettings.FromPage <> 0) Then
					If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
						e.HasMorePages = False
						Exit Try
					End If
				Else
					Exit Try
				End If
				' While what_page_am_i_on has not passed FromPage, the layout is reset and
				' finished_detail is cleared. The same page content is then drawn again for the
				' next page number.
				If what_page_am_i_on <= PrintDialog1.PrinterSettings.FromPage Then
					begin_here = 0
					begin_here_2 = 0
					finished_detail = False
					line_nr = 0
					next_print_begin = 10
					height_of_line = 50
				Else
					' Exit Sub skips the loop test, but the Finally block still disposes the pen.
					Exit Sub
				End If 
			Loop Until finished_detail = True
			
		Catch Errorstr As System.Exception
			' Errors are reported in a message box and not rethrown, so the caller's print job
			' continues.
			MsgBox("Print_Detail rtn failed: " & Errorstr.ToString)
		Finally
			one_pen.Dispose()
		End Try
	End Sub
End Class
