' Prints the parameter-detail section of a report as one text line per setting, drawn through the
' Graphics of the print argument e. Every line follows the same steps: build the text from Form4
' settings, set yPos from the running line count, call what_page_to_print, draw only when
' do_i_print_this_page is TRUE, then advance count. Because count and yPos are ByRef, the caller
' continues its layout from where this section stops. Card and item names come from the shared
' nc_card_name and nf_name arrays, and any exception is reported in a message box instead of being
' rethrown.
Imports System.Drawing.Printing

Imports System
Imports System.io
Imports System.Environment
Imports System.Collections.Generic

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

#Region "VARIABLES"
	''' <summary>
	''' Writes the mapping lines and then the general settings. count must arrive holding the
	''' caller's current line index, and it leaves holding the index after this section plus one
	''' blank line. All parameters are untyped and late-bound, so e only needs a usable Graphics
	''' member.
	''' </summary>
	Sub Print_Parm_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)

		' Holds the value text for the Yes/No and coded settings further down. It is reused from
		' line to line rather than cleared.
		Dim s As String = ""
		Try

			' A card type equal to FALSE (zero) means no card is assigned, so only the label
			' prints. Otherwise the card type and item number are one-based, and subtracting 1
			' gives the array index. For example, card type 3 and item 7 read nc_card_name(2) and
			' nf_name(2, 6).
			If Form4.ud_parm_parcel_id_card_type = FALSE Then
				line = Space(5) & "Parcel ID"
			Else
				' LSet pads the label to 20 characters so the Card and Item columns line up.
				' "Parcel ID" has 9 characters, so 11 spaces follow it.
				line = Space(5) & LSet("Parcel ID", 20) & "Card " & Form4.ud_parm_parcel_id_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_parcel_id_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_parcel_id_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_parcel_id_card_type - 1, Form4.ud_parm_parcel_id_item_nr - 1)) & ")"
			End If
			' The vertical position is derived from the line index, not from the previous yPos.
			' With topMargin 100, count 4 and a font height of 15, the line lands at 160.
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			' This must run before the flag is tested, because it sets do_i_print_this_page for
			' the current line.
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			' count advances even when the line was not drawn, so every later line keeps the same
			' position whatever was skipped.
			count += 1

			' Uses the same unassigned-card check and one-based indexing as the Parcel ID line.
			If Form4.ud_parm_sales_price_card_type = FALSE Then
				line = Space(5) & "Sale Price"
			Else
				line = Space(5) & LSet("Sale Price", 20) & "Card " & Form4.ud_parm_sales_price_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_sales_price_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_sales_price_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_sales_price_card_type - 1, Form4.ud_parm_sales_price_item_nr - 1)) & ")"
			End If
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_mra_value_card_type = FALSE Then
				line = Space(5) & "MRA Value"
			Else
				line = Space(5) & LSet("MRA Value", 20) & "Card " & Form4.ud_parm_mra_value_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_mra_value_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_mra_value_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_mra_value_card_type - 1, Form4.ud_parm_mra_value_item_nr - 1)) & ")"
			End If
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_nbhd_group_card_type = FALSE Then
				line = Space(5) & "Neighborhood Group"
			Else
				line = Space(5) & LSet("Neighborhood Group", 20) & "Card " & Form4.ud_parm_nbhd_group_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_nbhd_group_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_nbhd_group_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_nbhd_group_card_type - 1, Form4.ud_parm_nbhd_group_item_nr - 1)) & ")"
			End If
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_market_estimate_card_type = FALSE Then
				line = Space(5) & "Market Estimate"
			Else
				line = Space(5) & LSet("Market Estimate", 20) & "Card " & Form4.ud_parm_market_estimate_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_market_estimate_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_market_estimate_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_market_estimate_card_type - 1, Form4.ud_parm_market_estimate_item_nr - 1)) & ")"
			End If
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_weighted_estimate_card_type = FALSE Then
				line = Space(5) & "Weighted Estimate"
			Else
				line = Space(5) & LSet("Weighted Estimate", 20) & "Card " & Form4.ud_parm_weighted_estimate_card_type & Space(1) & "(" & nc_card_name(Form4.ud_parm_weighted_estimate_card_type - 1) & ")" & Space(4) & "Item " & Form4.ud_parm_weighted_estimate_item_nr & Space(1) & "(" & Trim(nf_name(Form4.ud_parm_weighted_estimate_card_type - 1, Form4.ud_parm_weighted_estimate_item_nr - 1)) & ")"
			End If
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			' Advancing by 2 leaves a blank line between the card/item mappings and the general
			' settings.
			count += 2

			' General settings use a 40-character label column, which is wider than the 20 used
			' for the mappings.
			line = Space(5) & LSet("Maximum Number of Comparables to Display", 40) & Space(2) & Form4.ud_parm_max_comps
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			' FALSE prints "No". Any other value prints the setting's own text rather than "Yes".
			If Form4.ud_parm_reject_subject = FALSE Then s = "No" Else s = Form4.ud_parm_reject_subject.ToString
			line = Space(5) & LSet("Reject Subject as a Comparable", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			line = Space(5) & LSet("Maximum Distance Points to Display", 40) & Space(2) & Form4.ud_parm_max_distance.ToString
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			' Output device codes map to a target (screen or printer) and a report format. Codes 0
			' to 2 are screen formats, and 4, 5 and 7 are printer formats.
			If Form4.ud_parm_output_device = 0 Then s = "Screen <report format 1>"
			If Form4.ud_parm_output_device = 1 Then s = "Screen <report format 2>"
			If Form4.ud_parm_output_device = 2 Then s = "Screen <report format 3>"

			If Form4.ud_parm_output_device = 4 Then s = "Printer <report format 1>"
			If Form4.ud_parm_output_device = 5 Then s = "Printer <report format 2>"
			If Form4.ud_parm_output_device = 7 Then s = "Printer <report format 4>"

			line = Space(5) & LSet("Output Device", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			' This line and the next two share the same pattern: FALSE prints "No", and any other
			' value prints "Yes".
			If Form4.ud_parm_print_weight_and_adj = FALSE Then s = "No" Else s = "Yes"
			line = Space(5) & LSet("Print Weights and Adjustments", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_print_parcel_adj = FALSE Then s = "No" Else s = "Yes"
			line = Space(5) & LSet("Print Parcel Adjustments", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			If Form4.ud_parm_list_undisplayed_comps = FALSE Then s = "No" Else s = "Yes"
			line = Space(5) & LSet("List Undisplayed Comparables", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			' The exponent number always prints. The bracketed name is added only for 1 (city
			' block) and 2 (Euclidean); any other exponent is followed by a blank.
			If Form4.ud_parm_minkowski = 1 Then s = "(city block)" Else If Form4.ud_parm_minkowski = 2 Then s = "(Euclidean)" Else s = " "
			line = Space(5) & LSet("Minkowski Exponent, Lambda", 40) & Space(2) & Form4.ud_parm_minkowski.ToString & " " & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			count += 1

			' Only 0 selects the market estimate. Every other value is shown as the MRA estimate.
			If Form4.ud_parm_comp_ratio_factor = 0 Then s = "MKT Estimate" Else s = "MRA Estimate"
			line = Space(5) & LSet("Comparison Ratio Factor", 40) & Space(2) & s
			yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
			what_page_to_print()
			If do_i_print_this_page = TRUE Then
				e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat())
			End If
			' The extra increment leaves a blank line after the section before the caller's next
			' output.
			count += 2

		Catch ex As Exception
			' A failure such as an out-of-range card or item index stops the section here. Lines
			' drawn before the failure stay on the page, and count keeps the value it had reached.
			MsgBox("Print_Parm_Detail rtn failed: " & ex.ToString)
		End Try

	End Sub

#End Region

End Class
