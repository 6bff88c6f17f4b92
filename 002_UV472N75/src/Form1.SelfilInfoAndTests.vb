' Reads a fixed-layout selection record held in temp_selfil_line into form controls and the
' selfil_* arrays, lists sales-ratio entries in ListBox1, and runs three statistical tests over
' ratios read from file number 16. Populate_Selfil_Info is the entry point for the record: it
' fills the card-type, card-number and access-key displays, decodes the low and high values, find
' count and read/write flag, then calls Populate_selfil_srch_info. That routine first reloads the
' five search criteria into the selfil_srch_* arrays and then formats them into ListBox2. The test
' routines read 5-byte records from file 16 and write "Passed" or "Failed" into a ByRef result.
' Most routines catch their own exceptions and report them in a message box.
Partial Public Class Form1

    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Walks slots 1 to 49 of sales_ratio_data. Each entry is a fixed-layout string: bytes 1 and 2
	''' are codes shown as two and three digits, bytes 3-22 a 20-character name shown in proper
	''' case, bytes 23-43 a 21-character text, byte 44 the field size and byte 46 the starting
	''' position.
	''' </summary>
	Public Sub Populate_lb_sales_ratio_report()

		Try

			ListBox1.BeginUpdate()

            srd = 1

			Do
				' Comparing a String with Nothing treats Nothing as an empty string, so both unset
				' and empty slots are skipped.
				If sales_ratio_data(srd) = Nothing Then

				Else

					' Size and position are stored as single character codes. An entry shorter
					' than 46 characters makes Mid return "" and Asc throw, so the catch stops the
					' listing at that entry.
					srd_data_field_size = Asc(Mid(sales_ratio_data(srd), 44, 1))
					srd_data_starting_pos = Asc(Mid(sales_ratio_data(srd), 46, 1))

					ListBox1.Items.Add(" " & _
					   Format(Asc(Mid(sales_ratio_data(srd), 1, 1)), "00") & "  " & _
					   Format(Asc(Mid(sales_ratio_data(srd), 2, 1)), "000") & "  " & _
					   StrConv(rtn.WipeOut(Mid(sales_ratio_data(srd), 03, 20)), VbStrConv.ProperCase) & " " & _
					   rtn.WipeOut(Mid(sales_ratio_data(srd), 23, 21)) & "  " & _
					   Format(srd_data_field_size, "00") & "   " & _
					   Format(srd_data_starting_pos, "000"))

				End If

				srd = srd + 1

			Loop Until srd > 49

			ListBox1.EndUpdate()

		Catch ex As Exception
			MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
		End Try

	End Sub

    ''' <summary>
    ''' Clearing the selection on every click keeps ListBox1 display-only.
    ''' </summary>
    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        'disable selection of lb1 entries
        ListBox1.SelectedItem = Nothing
    End Sub

    ''' <summary>
    ''' temp_selfil_line must already hold the record. The search part runs last because
    ''' Populate_selfil_srch_info reloads the criteria arrays from the same line before listing
    ''' them.
    ''' </summary>
    Public Sub Populate_Selfil_Info()


		Populate_gb_ct()
		Populate_gb_cn()
		Populate_lb_selfil_access_key()

        selfil_low_value = Mid(temp_selfil_line, 45, 30)
        ' A leading Chr(0) marks the lowest possible value, and a leading Chr(255) marks the
        ' highest. Otherwise the text runs up to the first Chr(0), or takes all 30 characters
        ' when there is none.
        If Mid(selfil_low_value, 1, 1) = Chr(0) Then
            txt_selfil_low_value.Text = "Low Value"
        Else
            ' Appending one Chr(0) guarantees InStr finds a terminator: "ABC" followed by 27
            ' Chr(0) gives 4, so Left keeps "ABC", while 30 printable characters give 31 and keep
            ' all 30.
            txt_selfil_low_value.Text = Strings.Left(selfil_low_value & Chr(0), InStr(selfil_low_value & Chr(0), Chr(0)) - 1)
        End If
        selfil_high_value = Mid(temp_selfil_line, 75, 30)
		' Only a leading Chr(255) means the top value; a leading Chr(0) here gives an empty box,
		' since the text ends at the first Chr(0).
		If Mid(selfil_high_value, 1, 1) = Chr(255) Then
			txt_selfil_high_value.Text = "High Value"
		Else
			txt_selfil_high_value.Text = Strings.Left(selfil_high_value & Chr(0), InStr(selfil_high_value & Chr(0), Chr(0)) - 1)
		End If

		' Bytes 301 and 302 hold a 16-bit count, low byte first: 16 and 1 give 16 + 1 * 256 = 272.
		' Zero shows "All".
		selfil_nr_of_finds = Asc(Mid(temp_selfil_line, 301, 1))
        selfil_nr_of_finds = selfil_nr_of_finds + (Asc(Mid(temp_selfil_line, 302, 1)) * 256)
		If selfil_nr_of_finds = 0 Then
			txt_selfil_nr_of_finds.Text = "All"
		Else
			txt_selfil_nr_of_finds.Text = selfil_nr_of_finds
		End If

		' Any nonzero byte at 303 selects read/write.
		selfil_read_write_flag = Asc(Mid(temp_selfil_line, 303, 1))
		If selfil_read_write_flag = 0 Then
			rb_rw_read_only.Checked = True
		Else
			rb_rw_read_write.Checked = True
		End If

		Populate_selfil_srch_info()

	End Sub
	Public Sub Populate_gb_ct()

        Try
            ' The boxes are cleared first because check_ct only ever sets boxes and never unchecks
            ' them.
            cb_ct1.Checked = False
            cb_ct2.Checked = False
            cb_ct3.Checked = False
            cb_ct4.Checked = False
            cb_ct5.Checked = False
            cb_ct6.Checked = False
            cb_ct7.Checked = False
            cb_ct8.Checked = False
            cb_ct9.Checked = False

            ' Bytes 105 to 109 hold up to five card types, each kept in selfil_card_type and
            ' ticking its box. A value of 0 or above 9 ticks nothing, and a repeated type ticks
            ' the same box once.
            selfil_card_type(0) = Asc(Mid(temp_selfil_line, 105, 1))
            Dim ct1 As Integer = Asc(Mid(temp_selfil_line, 105, 1))
            check_ct(ct1)
            selfil_card_type(1) = Asc(Mid(temp_selfil_line, 106, 1))
            Dim ct2 As Integer = Asc(Mid(temp_selfil_line, 106, 1))
            check_ct(ct2)
            selfil_card_type(2) = Asc(Mid(temp_selfil_line, 107, 1))
            Dim ct3 As Integer = Asc(Mid(temp_selfil_line, 107, 1))
            check_ct(ct3)
            selfil_card_type(3) = Asc(Mid(temp_selfil_line, 108, 1))
            Dim ct4 As Integer = Asc(Mid(temp_selfil_line, 108, 1))
            check_ct(ct4)
            selfil_card_type(4) = Asc(Mid(temp_selfil_line, 109, 1))
            Dim ct5 As Integer = Asc(Mid(temp_selfil_line, 109, 1))
            check_ct(ct5)

        Catch ex As Exception
            MsgBox("Populate_gb_ct rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' ct is untyped, so it arrives as Object and is compared numerically with each constant. At
    ''' most one box is set per call.
    ''' </summary>
    Public Sub check_ct(ByVal ct)
        If ct = 1 Then cb_ct1.Checked = True
        If ct = 2 Then cb_ct2.Checked = True
        If ct = 3 Then cb_ct3.Checked = True
        If ct = 4 Then cb_ct4.Checked = True
        If ct = 5 Then cb_ct5.Checked = True
        If ct = 6 Then cb_ct6.Checked = True
        If ct = 7 Then cb_ct7.Checked = True
        If ct = 8 Then cb_ct8.Checked = True
        If ct = 9 Then cb_ct9.Checked = True
    End Sub
	Public Sub Populate_gb_cn()

        Try
            ' Only the first card-number byte, at 123, is read. Zero selects "all" and any other
            ' value selects "select".
            selfil_card_nr(0) = Asc(Mid(temp_selfil_line, 123, 1))

            If selfil_card_nr(0) = 0 Then
                rb_cn_all.Checked = True
            Else
                rb_cn_select.Checked = True
            End If

        Catch ex As Exception
            MsgBox("Populate_gb_cn rtn failed: " & ex.ToString)
        End Try

    End Sub
    Public Sub Populate_lb_selfil_access_key()

		Try
			' Byte 43 picks the access-key label, and every code from 9 up shares the "Static"
			' label.
			selfil_access_key = Asc(Mid(temp_selfil_line, 43, 1))
			Select Case selfil_access_key
				Case 0
					txt_selfil_access_key.Text = "0=Unknown"
				Case 1
					txt_selfil_access_key.Text = "1 P.P.N"
				Case 2
					txt_selfil_access_key.Text = "2 Parcel ID"
				Case 3
					txt_selfil_access_key.Text = "3 Owners Name 1"
				Case 4
					txt_selfil_access_key.Text = "4 Routing No"
				Case 5
					txt_selfil_access_key.Text = "5 Map/Block/Lot #"
				Case 6
					txt_selfil_access_key.Text = "6 Sort Property Loc"
				Case 7
					txt_selfil_access_key.Text = "7 Side/Card No"
				Case 8
					txt_selfil_access_key.Text = "8 GIS Plan Code"
				Case Else
					txt_selfil_access_key.Text = "9-999 Static"
			End Select

		Catch ex As Exception
			MsgBox("Populate_lb_selfil_access_key rtn failed: " & ex.ToString)
		End Try

	End Sub
	Public Sub Populate_selfil_srch_info()

		Dim relation_code As Byte

		Try

			' The arrays are reloaded first, so the list always reflects the current
			' temp_selfil_line.
			Populate_lb_selfil_srch_criteria()

			Dim item_cmd As String

			ListBox2.BeginUpdate()
			ListBox2.Items.Clear()
			ListBox2.EndUpdate()
			ListBox2.BeginUpdate()

			For item_cmd_loop As Integer = 0 To 4

				item_cmd = Nothing

				' A card type of zero ends the list, and later slots are not shown even if they
				' hold data.
				If selfil_srch_card_type(item_cmd_loop) = 0 Then

					Exit For

				Else

					' Card type and item number are 1-based codes, so both are reduced by one to
					' index nc_card_name and nf_name. Type 2, item 5, condition 3, relation 1
					' gives "2 <card>  005 <field>  >  <text> And".
					item_cmd = Format(selfil_srch_card_type(item_cmd_loop), "0") & " " & _
								nc_card_name(selfil_srch_card_type(item_cmd_loop) - 1) & "  " & _
								Format(selfil_srch_item_nr(item_cmd_loop), "000") & " " & _
								nf_name(selfil_srch_card_type(item_cmd_loop) - 1, selfil_srch_item_nr(item_cmd_loop) - 1) & "  "


					' Codes 1 to 6 become comparison symbols padded to three characters so the
					' search text lines up. Other codes leave three blanks.
					Select Case selfil_srch_condition(item_cmd_loop)
						Case 1
							item_cmd = item_cmd & "=  "
						Case 2
							item_cmd = item_cmd & "<> "
						Case 3
							item_cmd = item_cmd & ">  "
						Case 4
							item_cmd = item_cmd & "<  "
						Case 5
							item_cmd = item_cmd & ">= "
						Case 6
							item_cmd = item_cmd & "<= "
						Case Else
							item_cmd = item_cmd & "   "
					End Select

					item_cmd = item_cmd & rtn.WipeOut(selfil_srch_string(item_cmd_loop)) & " "

					' Only the low three bits carry the link to the next criterion: a byte of 9
					' gives 1, "And". Codes 3 to 7 append nothing.
					relation_code = selfil_srch_relation(item_cmd_loop) And 7

					Select Case relation_code
						Case 0
							item_cmd = item_cmd & "End"
						Case 1
							item_cmd = item_cmd & "And"
						Case 2
							item_cmd = item_cmd & "Or "
					End Select

					ListBox2.Items.Add(item_cmd)

				End If

			Next

			ListBox2.EndUpdate()

		Catch ex As Exception
			MsgBox("Populate_selfil_srch_info rtn failed: " & ex.ToString)
		End Try

	End Sub
	Public Sub Populate_lb_selfil_srch_criteria()

		Try

			' Each criterion occupies a 33-byte block from byte 136: card type, item number,
			' condition, relation and a 29-character search string. Block 4 ends at 136 + 132 + 32
			' = 300, just before the find count at 301.
			For loop_row As Object = 0 To 4

				selfil_srch_card_type(loop_row) = Asc(Mid(temp_selfil_line, (loop_row * 33) + 136, 1))
				selfil_srch_item_nr(loop_row) = Asc(Mid(temp_selfil_line, (loop_row * 33) + 137, 1))
                selfil_srch_condition(loop_row) = Asc(Mid(temp_selfil_line, (loop_row * 33) + 138, 1))
				selfil_srch_relation(loop_row) = Asc(Mid(temp_selfil_line, (loop_row * 33) + 139, 1))
				selfil_srch_string(loop_row) = Mid(temp_selfil_line, (loop_row * 33) + 140, 29)

			Next

		Catch ex As Exception
			MsgBox("Populate_lb_srch_lines rtn failed: " & ex.ToString)
		End Try

	End Sub

	''' <summary>
	''' Sorts each ratio into one of eight bands cut at the mean and at 0.52, 1.04 and 1.65 standard
	''' deviations either side. In a normal distribution these bands hold 5, 10, 15, 20, 20, 15, 10
	''' and 5 percent. The routine then sums (observed - expected)^2 / expected over the bands,
	''' reading SalesInStudy consecutive records from FirstRecord in file 16, which must already be
	''' open.
	''' </summary>
	Public Sub ChiSquareTest(ByVal FirstRecord, ByVal SalesInStudy, ByVal MeanRatio, ByVal StandardDeviation, ByRef NormalityTestResult)
        Dim ChiThresholds(7) As Single
        Dim ThresholdFrequencies(8) As Int32
        Dim ObservedFrequencies(8) As Int32
        Dim ChiUnderlyingFrequency As Single
        Dim RecordBreak, IndexFraLoop As Int32
        Dim LoadedRatio, IndividualChiSquare, ChiTestTotal As Single

        Try
            'Create Chi Test Frequency Thresholds
            ChiThresholds(1) = MeanRatio - (1.65 * StandardDeviation)
            ChiThresholds(2) = MeanRatio - (1.04 * StandardDeviation)
            ChiThresholds(3) = MeanRatio - (0.52 * StandardDeviation)
            ChiThresholds(4) = MeanRatio
            ChiThresholds(5) = MeanRatio + (0.52 * StandardDeviation)
            ChiThresholds(6) = MeanRatio + (1.04 * StandardDeviation)
            ChiThresholds(7) = MeanRatio + (1.65 * StandardDeviation)

            'Create underlying frequency table for ratios derived from a normal population
            ThresholdFrequencies(1) = 0.05 * SalesInStudy
            ThresholdFrequencies(2) = 0.1 * SalesInStudy
            ThresholdFrequencies(3) = 0.15 * SalesInStudy
            ThresholdFrequencies(4) = 0.2 * SalesInStudy
            ThresholdFrequencies(5) = 0.2 * SalesInStudy
            ThresholdFrequencies(6) = 0.15 * SalesInStudy
            ThresholdFrequencies(7) = 0.1 * SalesInStudy
            ThresholdFrequencies(8) = 0.05 * SalesInStudy

            For RecordBreak = FirstRecord To (FirstRecord + SalesInStudy - 1)
                ' Each record is 5 bytes, a 4-byte Single ratio followed by a 1-byte group code,
                ' so record 3 starts at byte 11.
                Seek(16, ((RecordBreak - 1) * 5) + 1)
                FileGet(16, LoadedRatio)
                IndexFraLoop = 0
                ' The first threshold the ratio falls below picks bands 1 to 7, and a ratio at or
                ' above mean + 1.65 SD falls to band 8. A ratio equal to the mean lands in band 5.
                For NormalFraIndex As Integer = 1 To 7
                    If LoadedRatio < ChiThresholds(NormalFraIndex) Then
                        IndexFraLoop = NormalFraIndex
                        Exit For
                    End If
                Next NormalFraIndex
                If IndexFraLoop = 0 Then IndexFraLoop = 8
                ObservedFrequencies(IndexFraLoop) = ObservedFrequencies(IndexFraLoop) + 1
            Next

            'Calculate Chi Square Test
            ChiTestTotal = 0
            'NORMAL FRA INDEX STARTS AT 1 NOT ZERO SO NEED 8 NOT 7 FRA TOTALS
            For NormalFraIndex As Integer = 1 To 8
                IndividualChiSquare = ((ObservedFrequencies(NormalFraIndex) - ThresholdFrequencies(NormalFraIndex)) ^ 2) / ThresholdFrequencies(NormalFraIndex)
                ChiTestTotal = ChiTestTotal + IndividualChiSquare
            Next

            'Test for normality on Chi Table
            ChiUnderlyingFrequency = 14.07
            If ChiTestTotal <= ChiUnderlyingFrequency Then
                NormalityTestResult = "Passed"
            Else
                NormalityTestResult = "Failed"
            End If

        Catch ex As Exception
            MsgBox("ChiSquareTest rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Compares the smaller of the below-mean and above-mean counts with a minimum count for the
    ''' study size. For example, 12 sales with 5 below and 7 above pass, since 3 &lt; 5. With 3
    ''' below they fail, because the table entry must be strictly smaller.
    ''' </summary>
    Public Sub DirectNormalityLookup(ByVal SalesInStudy, ByVal RatiosLTMean, ByVal RatiosGTMean, ByRef NormalityTestResult)

		Dim index As Integer
		Dim LookupTable(25) As Integer

		Try

			LookupTable(1) = 0
			LookupTable(2) = 0
			LookupTable(3) = 0
			LookupTable(4) = 0
			LookupTable(5) = 0
			LookupTable(6) = 1
			LookupTable(7) = 1
			LookupTable(8) = 1
			LookupTable(9) = 2
			LookupTable(10) = 2
			LookupTable(11) = 2
			LookupTable(12) = 3
			LookupTable(13) = 3
			LookupTable(14) = 3
			LookupTable(15) = 4
			LookupTable(16) = 4
			LookupTable(17) = 4
			LookupTable(18) = 5
			LookupTable(19) = 5
			LookupTable(20) = 6
			LookupTable(21) = 6
			LookupTable(22) = 6
			LookupTable(23) = 7
			LookupTable(24) = 7
			LookupTable(25) = 8

            ' When the two counts are equal either one serves. A SalesInStudy above 25 indexes
            ' past the table and throws, so the catch shows a message and leaves
            ' NormalityTestResult unchanged.
            If (RatiosLTMean > RatiosGTMean) Then index = RatiosGTMean Else index = RatiosLTMean

            ' SalesInStudy must be between 1 and 25 to have a table entry. The test passes when
            ' the smaller of the below-mean and above-mean counts exceeds that entry.
            If LookupTable(SalesInStudy) < index Then
                NormalityTestResult = "Passed"
            Else
                NormalityTestResult = "Failed"
            End If

        Catch ex As Exception
            MsgBox("DirectNormalityLookup rtn failed: " & ex.ToString)
        End Try

	End Sub

	''' <summary>
	''' Each ratio's rank is its record position, so the file must already be in ascending ratio
	''' order. A run of equal ratios, which the sort leaves side by side, shares its average rank.
	''' </summary>
	Public Sub KruskalWallisTest(ByVal SalesInStudy, ByVal GroupsInStudy, ByRef AssessmentDiffTestResult)

		' Group codes index arrays sized by GroupsInStudy, so codes run from 1 to GroupsInStudy. A
		' code of 0 accumulates in slot 0, which the size check and the statistic ignore, and a
		' larger code throws into the catch.
		Dim SortedByCodeFra(GroupsInStudy) As Int32
		Dim KruskalThresholds(30) As Single
		Dim SalesRecord As Int32
		Dim IndivRecord As Int32
		Dim LoadedRatio As Single
		Dim PreviousLoadedRatio As Single
		Dim NextLoadedRatio As Single
		Dim CardInputCode As Byte
		Dim AdjRank As Single
		Dim TieEnd As Int32
		Dim SmallestFra As Int32
		Dim RankTotal(GroupsInStudy) As Single
		Dim KruskalTestValue, TotalAdjRank As Single

		Try

			' These are chi-square critical values at the 5% level for 1 to 30 degrees of freedom.
			' They are looked up by GroupsInStudy - 1, so 2 to 31 groups have an entry.
			KruskalThresholds(1) = 3.84F
			KruskalThresholds(2) = 5.99F
			KruskalThresholds(3) = 7.82F
			KruskalThresholds(4) = 9.49F
			KruskalThresholds(5) = 11.07F
			KruskalThresholds(6) = 12.59F
			KruskalThresholds(7) = 14.07F
			KruskalThresholds(8) = 15.51F
			KruskalThresholds(9) = 16.92F
			KruskalThresholds(10) = 18.31F
			KruskalThresholds(11) = 19.68F
			KruskalThresholds(12) = 21.03F
			KruskalThresholds(13) = 22.36F
			KruskalThresholds(14) = 23.68F
			KruskalThresholds(15) = 25.0F
			KruskalThresholds(16) = 26.3F
			KruskalThresholds(17) = 27.59F
			KruskalThresholds(18) = 28.87F
			KruskalThresholds(19) = 30.14F
			KruskalThresholds(20) = 31.41F
			KruskalThresholds(21) = 32.67F
			KruskalThresholds(22) = 33.92F
			KruskalThresholds(23) = 35.17F
			KruskalThresholds(24) = 36.42F
			KruskalThresholds(25) = 37.65F
			KruskalThresholds(26) = 38.88F
			KruskalThresholds(27) = 40.11F
			KruskalThresholds(28) = 41.34F
			KruskalThresholds(29) = 42.56F
			KruskalThresholds(30) = 43.77F

			For index1 As Integer = 1 To GroupsInStudy
				SortedByCodeFra(index1) = 0
				RankTotal(index1) = 0
			Next


			' The sentinel makes the first record start a new run.
			PreviousLoadedRatio = -999999
			For SalesRecord = 1 To SalesInStudy
				Seek(16, ((SalesRecord - 1) * 5) + 1)
				FileGet(16, LoadedRatio)
				FileGet(16, CardInputCode)
				'Adjacent Record Tie Averaging
				' A pair of equal neighbours at positions 4 and 5 both get 4.5. A run of three at
				' positions 1-3 gets 2 each: a ratio equal to the previous one keeps its rank.
				If LoadedRatio <> PreviousLoadedRatio Then
					AdjRank = SalesRecord
					TieEnd = SalesRecord
					' Seeking to TieEnd * 5 + 1 reads record TieEnd + 1, the neighbour after the
					' run so far. Each equal neighbour raises the shared rank by half, so a run of
					' k starting at position p gets p + (k - 1) / 2.
					Do While TieEnd < SalesInStudy
						Seek(16, ((TieEnd) * 5) + 1)
						FileGet(16, NextLoadedRatio)
						If LoadedRatio <> NextLoadedRatio Then Exit Do
						AdjRank = AdjRank + 0.5
						TieEnd = TieEnd + 1
					Loop
				End If

				'Accumulate Adjusted Ranks by Individual Fra
				RankTotal(CardInputCode) = RankTotal(CardInputCode) + AdjRank

				'Accumulate number of ratios by individual Fra
				SortedByCodeFra(CardInputCode) = SortedByCodeFra(CardInputCode) + 1

				PreviousLoadedRatio = LoadedRatio

			Next SalesRecord

			'Find lowest number of ratios by individual Fra
			SmallestFra = SortedByCodeFra(1)
			' Finds the smallest group, since every group needs at least six ratios before the
			' statistic is computed.
			For IndivRecord = 2 To GroupsInStudy
				If SortedByCodeFra(IndivRecord) < SmallestFra Then
					SmallestFra = SortedByCodeFra(IndivRecord)
				End If
			Next

			'Continue with Krushall-Wallis Test if lowest number is 6 or more
			If SmallestFra > 5 Then

				TotalAdjRank = 0
				For IndivRecord = 1 To GroupsInStudy
					TotalAdjRank = TotalAdjRank + ((RankTotal(IndivRecord) ^ 2) / SortedByCodeFra(IndivRecord))
				Next

				' Computes H = 12 / (N(N+1)) * sum of R^2/n - 3(N+1). For example, 12 sales in two
				' groups of 6 holding ranks 1-6 and 7-12 give rank sums 21 and 57, so the sum is
				' 73.5 + 541.5 = 615. Then H = 615 * 12/156 - 39 ≈ 8.31, which is above 3.84, so
				' the result is Failed.
				KruskalTestValue = (((12 / (SalesInStudy * (SalesInStudy + 1))) * TotalAdjRank) - (3 * (SalesInStudy + 1)))

				'Test for different assessment divergence
				If KruskalTestValue <= KruskalThresholds(GroupsInStudy - 1) Then
					AssessmentDiffTestResult = "Passed"
				Else
					AssessmentDiffTestResult = "Failed"
				End If
			Else AssessmentDiffTestResult = "Test not performed due to small sample size in one or more groups"
			End If

		Catch ex As Exception
			MsgBox("KruskalWallisTest rtn failed: " & ex.ToString)
		End Try

	End Sub

End Class
