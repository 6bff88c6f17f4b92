' Computes summary statistics from running totals and counts kept on Form4 and draws them, one
' labelled line at a time, onto a print page. Means come from a total divided by a case count.
' Standard deviations come from a sum term minus count times mean squared, divided by count minus
' one. Each of these is guarded against a zero divisor. Every output line follows one pattern:
' place it at topMargin plus count line heights, call what_page_to_print, draw only if
' do_i_print_this_page is true, then advance count by two, so the caller's count ends past the
' summary.
Partial Public Class Form4
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' All parameters are late-bound Object passed ByRef, so e must expose Graphics at run time,
	''' and the changes to count and yPos are seen by the caller.
	''' </summary>
	sub Print_Statistical_Summary(byref e as Object, byref yPos as Object, _
				byref count as Object, byref leftMargin as Object, _
				byref topMargin as Object, byref blackPen as Object)

		' These are Single, so the Double results of Math.Sqrt are narrowed on assignment.
		Dim AVAL, BVAL, SVA, SVB, DELT, ARATIO, BRATIO, SDEL, TVAL As Single 
		

		try
19860:
		' Every result starts at 0, so any statistic whose guard fails prints as 0.00, and all of
		' them do when KS is 0.
		BVAL = 0
		ARATIO = 0
		SVB = 0
		BRATIO = 0
		AVAL = 0
		SVA = 0
		DELT = 0
		SDEL = 0
		TVAL = 0

' With KS equal to 0 nothing is computed, yet the whole summary below is still printed with zero
' values.
IF KS = 0 Then 
'''do not print
Else
		
' Example: with VF12 = 2, TDIFF = 6 and SDAD = 20, AVAL = 3 and SVA = Sqrt((20 - 2*9)/1) = 1.41.
' Each line tests its own divisor, so a count of 1 gives a mean but leaves the standard deviation
' at 0.
IF VF12 <> 0 Then AVAL = TDIFF / VF12
' If the term under the root is negative, Math.Sqrt returns NaN instead of raising an error, and
' that NaN is what gets formatted.
IF VF12 - 1  <> 0 Then SVA = Math.Sqrt((SDAD - (VF12) * ((AVAL)^2)) / (VF12 - 1))
' The factor #1 figures use KS less INVF1 as their count, and the factor #2 figures below use KS
' less INVF2.
IF KS - INVF1 <> 0 Then BVAL = TDENO / (KS - INVF1)
IF KS - INVF1 -  1 <> 0 Then SVB = Math.Sqrt((F1OBS - ((KS - INVF1) * (BVAL^2))) / ((KS - INVF1) - 1))
IF KS - INVF2 <> 0 Then ARATIO = TNUMO / (KS - INVF2)
IF KS - INVF2 - 1 <> 0 Then BRATIO = Math.Sqrt((F2OBS - ((KS - INVF2) * (ARATIO^2))) / ((KS - INVF2) - 1))
' The percentage figures divide by VF12 less INV12, the same count printed as the valid cases for
' percentage difference.
IF VF12 - INV12 <> 0 Then DELT = TPDIF / (VF12 - INV12)
IF VF12 - INV12 - 1 <> 0 Then SDEL = Math.Sqrt((SDPD - ((VF12 - INV12) * (DELT^2))) / ((VF12 - INV12) - 1))
' The t-value is Sqrt(n)*mean/SD. With the numbers above, Sqrt(2)*3/1.41 = 3.00. It stays 0 when
' SVA is 0, and n-1 is the degrees of freedom printed last.
If SVA <> 0 Then TVAL = Math.Sqrt(VF12) * AVAL / (SVA)

End If

19970:
		line = "STATISTICAL SUMMARY"
		' The position is derived from the line counter, e.g. count = 5 with a 14-unit font height
		' puts the line at topMargin + 70.
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		' The flag is tested right after what_page_to_print. A line is drawn only when it is true,
		' so lines meant for other pages are skipped but still take up space.
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		' count advances whether or not the line was drawn, which keeps later line positions the
		' same on every pass through the report.
		count = count + 2

		' LSet pads or cuts the label to 60 characters and RSet right-aligns the value in 14,
		' giving a 74-character line with values in one column.
		line = LSet("Total Number of Cases", 60) + RSet(CStr(KS), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Valid Cases for Calculating Absolute   Difference", _
				60) + RSet(CStr(VF12), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Valid Cases for Calculating Percentage Difference", _
				60) + RSet(CStr(VF12 - INV12), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2


		' The format gives grouped thousands and two decimals, e.g. 1234.5 prints as 1,234.50 and
		' 0 as 0.00.
		line = LSet("Mean of Comparison Factor #1 ", 60) + RSet(Format$(BVAL, _
				"###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Standard Deviation of Comparison Factor #1 ", 60) + RSet( _
					Format$(SVB, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		' ARATIO and BRATIO are the values printed as the mean and standard deviation of factor
		' #2.
		line = LSet("Mean of Comparison Factor #2 ", 60) + RSet(Format$(ARATIO, _
				"###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Standard deviation of Comparison Factor #2 ", 60) + RSet( _
					Format$(BRATIO, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Mean of Absolute Difference ", 60) + RSet(Format$(AVAL, _
				"###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Standard Deviation of Absolute Difference ", 60) + RSet( _
					Format$(SVA, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Mean of Absolute Percentage Difference ", 60) + RSet( _
					Format$(DELT, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Standard Deviation of Percentage Difference ", 60) + RSet( _
					Format$(SDEL, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		' The AH and PH counts are printed with CStr and no number format.
		line = LSet("Number of Absolute Highlights  -  1", 60) + RSet(CStr(AH1), _
				14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Absolute Highlights  -  2", 60) + RSet(CStr(AH2), _
				14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Absolute Highlights  -  3", 60) + RSet(CStr(AH3), _
				14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Absolute Percentage Highlights  -  1", 60) + RSet( _
					CStr(PH1), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Absolute Percentage Highlights  -  2", 60) + RSet( _
					CStr(PH2), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		line = LSet("Number of Absolute Percentage Highlights  -  3", 60) + RSet( _
					CStr(PH3), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		' TVAL keeps its sign, so a negative AVAL prints a negative figure here.
		line = LSet("Absolute t - Value for Absolute Difference ", 60) + RSet( _
					Format$(TVAL, "###,###,##0.00"), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

		' This value comes straight from VF12 and is outside the KS check, so it prints even when
		' no statistics were computed.
		line = LSet("Degrees of Freedom ", 60) + RSet(CStr(VF12 - 1), 14)
		yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
		what_page_to_print
		if do_i_print_this_page = true then 
		e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
				leftMargin, _
				yPos, New System.Drawing.StringFormat)
		end if
		count = count + 2

	catch ex as Exception
		' Any exception shows the full exception text and stops the summary, leaving count at the
		' last line reached.
		msgbox("Print_Statistical_Summary rtn failed: " & ex.ToString)
	End Try
	End Sub

End Class
