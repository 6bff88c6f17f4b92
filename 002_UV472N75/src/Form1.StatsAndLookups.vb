' Statistical helpers for the main form: a Mann-Whitney rank test over scored records read from
' file number 16, summary statistics of a 1-based array, a null-terminator trim, and lookups that
' turn a statistic into "Passed" or "Failed". MannWhitneyTest ranks the records and sums the ranks
' of flagged records. It then passes the resulting U either to zTableLookup or to uTableLookup,
' depending on the group sizes. Each routine catches its own exceptions and shows them in a
' message box, leaving ByRef outputs as they were on entry.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Partial Public Class Form1
	Inherits System.Windows.Forms.Form
	
	'012606
	Sub MannWhitneyTest(ByVal SalesInStudy, ByRef AssessmentDiffTestResult)
		
		' File number 16 must already be open and must hold SalesInStudy records before this is
		' called.
		Dim _AssessmentCount As Integer 'AssessmentCount is number of assessments
		Dim _UnorderedCount As Integer 'UnorderedCount is number of unordered assessments
		Dim OrderedAssessment As Byte
		Dim NextScore As Single
		Dim k As Integer
		Dim _PrevScore As Single
		Dim Rank As Single
		Dim TieEnd As Integer
		
		_AssessmentCount = 0
		_UnorderedCount = 0
		
		NextScore = 0
		
		' The sentinel makes the first record start a new tie run unless its score happens to
		' equal this value.
		_PrevScore = -999999.0#
		
		Dim _Score As Single
		Dim n As Single, NS As Integer
		Dim NL As Integer
		Dim Ws As Single
		Dim Wl As Single
		Dim U As Single
		Dim UPrime As Single
		
		Dim z As Single
		
		Try
			
			' Each record is 5 bytes, a Single score followed by a Byte flag, so record k starts
			' at (k-1)*5+1. The Seek at the top of every pass is needed because the tie scan below
			' leaves the file position further along.
			For k = 1 To SalesInStudy
				
				Seek(16, ((k - 1) * 5) + 1)
				FileGet(16, _Score)
				FileGet(16, OrderedAssessment)
				
				' The rank is the record's position, so ranks follow file order. A run of equal
				' scores shares the average of its positions: a record with the previous record's
				' score keeps that record's rank.
				If _Score <> _PrevScore Then
					' Example: if records 3, 4 and 5 share a score, at k=3 the scan finds records
					' 4 and 5 equal and record 6 different. That gives 3+0.5+0.5 = 4, the mean of
					' 3, 4 and 5, and k=4 and k=5 then keep 4. Ties are only found between
					' adjacent records.
					Rank = k
					TieEnd = k
					Do While TieEnd < SalesInStudy
						' This reads the score of the record after the run. Each equal score moves
						' the run's rank up half a step.
						Seek(16, ((TieEnd) * 5) + 1)
						FileGet(16, NextScore)
						If _Score <> NextScore Then Exit Do
						Rank = Rank + 0.5
						TieEnd = TieEnd + 1
					Loop 
				End If 
				
				' Ws sums the ranks of records flagged 1, and every other flag value counts toward
				' the second group.
				If OrderedAssessment = 1 Then
					
					'perform some actions with an ordered assessment, such as...
					
					Ws = Ws + Rank
					_AssessmentCount = _AssessmentCount + 1
					
				Else
					
					'perform some actions with an UNordered assessment, such as...
					Wl = Wl + Rank
					_UnorderedCount = _UnorderedCount + 1
					
				End If 
				
				_PrevScore = _Score
				
			Next k
			
			' NS and NL are the smaller and larger group sizes; they choose the method below, but
			' U itself is built from the flagged group.
			If _AssessmentCount < _UnorderedCount Then
				NS = _AssessmentCount
				NL = _UnorderedCount
			Else
				NS = _UnorderedCount
				NL = _AssessmentCount
			End If 
			
			' Example: with 2 flagged records at ranks 1 and 2 and 3 other records, U = 6 + 3 - 3
			' = 6.
			U = (_AssessmentCount * _UnorderedCount) + (_AssessmentCount * (_AssessmentCount + 1) / 2#) - Ws
			
			' Over 8 in the smaller group or over 20 in the larger uses the normal approximation.
			' Otherwise a larger group of 9 to 20 uses the critical-value table with the smaller
			' of U and its complement. Anything smaller gets a message instead of Passed or
			' Failed.
			If NS > 8 Or NL > 20 Then
				'calculate standardized test statistic
				z = (U - (_AssessmentCount * _UnorderedCount) / 2#) / Math.Sqrt( (_AssessmentCount * _UnorderedCount * (_AssessmentCount + _UnorderedCount + 1)) / 12#)
				zTableLookup(z, AssessmentDiffTestResult)
			ElseIf NL > 8 Then 
				UPrime = (_AssessmentCount * _UnorderedCount) - U
				If U < UPrime Then
					n = U
				Else
					n = UPrime
				End If 
				uTableLookup(n, NS, NL, AssessmentDiffTestResult)
			Else
				AssessmentDiffTestResult = "Test not performed due to small sample size"
			End If 
			
			
		Catch excep As Exception
			MsgBox("MannWhitneyTest rtn failed: " & excep.ToString)
		End Try
		
	End Sub
	
	''' <summary>
	''' Works on elements 1 through UBound, ignores element 0, and insertion-sorts the array in
	''' place; since arrays are reference types, the caller's array ends up sorted. Min and Max are
	''' taken from the sorted ends.
	''' </summary>
	Sub Stats(ByVal NumArray() As Single, ByRef Mean As Single, ByRef Median As Single, ByRef StanDev As Single, ByRef Min As Single, ByRef Max As Single)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim cnt As Integer
		Dim tmp As Single
		Dim TmpSum As Single
		Dim TmpPow As Single
		
		Try
			
			cnt = UBound(NumArray)
			' An array with nothing past index 0 returns without setting any output.
			If cnt < 1 Then Exit Sub
			
			'sort Array Value in ascending order
			For j = 2 To cnt
				tmp = NumArray(j)
				k = j - 1
				Do While ((tmp < NumArray(k)) And (k > 0))
					NumArray(k + 1) = NumArray(k)
					k = k - 1
				Loop 
				NumArray(k + 1) = tmp
			Next j
			
			For j = 1 To cnt
				TmpSum = TmpSum + NumArray(j)
				TmpPow = TmpPow + (NumArray(j) ^ 2)
			Next j
			
			Min = NumArray(1)
			Max = NumArray(cnt)
			
			' True only for even cnt: cnt=4 gives 2 and 2, so elements 2 and 3 are averaged. cnt=5
			' gives 3 and 2, so element 3 is taken.
			If ((cnt + 1) \ 2) = (cnt \ 2) Then
				i = cnt \ 2
				Median = ((NumArray(i) + NumArray(i + 1)) / 2)
			Else
				Median = NumArray((cnt + 1) \ 2)
			End If 
			
			Mean = TmpSum / cnt
			
			
			If cnt = 1 Then
				StanDev = 0
			Else
				' Sample standard deviation from running sums: (sum of squares -
				' cnt*mean^2)/(cnt-1); values 1, 2, 3 give (14-12)/2 = 1, so 1.
				StanDev = Math.Sqrt(((TmpPow) - ((cnt * Mean * Mean))) / (cnt - 1))
			End If 
			
		Catch excep As Exception
			
			MsgBox("Stats rtn failed: " & excep.ToString)
			
		End Try
		
	End Sub
	
	''' <summary>
	''' Cuts A at its first null character, so "AB" followed by nulls becomes "AB". InStr gives 0
	''' when there is no null, leaving A unchanged, and a leading null yields an empty string.
	''' </summary>
	Sub TruncTrailZeros(ByRef A As String)
		
		Try
			
			If InStr(A, vbNullChar) Then
				A = Mid(A, 1, InStr(A, vbNullChar) - 1)
			End If 
			
		Catch excep As Exception
			
			MsgBox("TruncTrailZeros rtn failed: " & excep.ToString)
			
		End Try
		
	End Sub
	
	''' <summary>
	''' Compares |tTestValue| with a threshold chosen by v, one less than SalesInStudy. v of 1 to 30
	''' indexes t directly, while larger v falls into bands sharing slots 31 to 34. Example: 50
	''' sales gives v=49, slot 32 and threshold 2.0.
	''' </summary>
	Sub tTableLookup(ByVal tTestValue As Single, ByVal SalesInStudy As Integer, ByRef tTestResult As String)
		
		Dim t(34) As Single
		Dim v As Integer
		Dim n As Integer
		
		Try
			
			t(1) = 12.706
			t(2) = 4.303
			t(3) = 3.182
			t(4) = 2.776
			t(5) = 2.571
			t(6) = 2.447
			t(7) = 2.365
			t(8) = 2.306
			t(9) = 2.262
			t(10) = 2.228
			t(11) = 2.201
			t(12) = 2.179
			t(13) = 2.16
			t(14) = 2.145
			t(15) = 2.131
			t(16) = 2.12
			t(17) = 2.11
			t(18) = 2.101
			t(19) = 2.093
			t(20) = 2.086
			t(21) = 2.08
			t(22) = 2.074
			t(23) = 2.069
			t(24) = 2.064
			t(25) = 2.06
			t(26) = 2.056
			t(27) = 2.052
			t(28) = 2.048
			t(29) = 2.045
			t(30) = 2.042
			t(31) = 2.021
			t(32) = 2.0
			t(33) = 1.98
			t(34) = 1.96
			
			v = SalesInStudy - 1
			
			Select Case v
				' Fewer than two sales report Failed without any comparison.
				Case Is < 1
					tTestResult = "Failed"
					Exit Sub
				Case 1 To 30
					n = v
				Case 31 To 40
					n = 31
				Case 41 To 60
					n = 32
				Case 61 To 120
					n = 33
				Case Else
					n = 34
			End Select 
			
			If (Math.Abs(tTestValue) <= t(n)) Then
				tTestResult = "Passed"
			Else
				tTestResult = "Failed"
			End If 
			
		Catch excep As Exception
			
			MsgBox("tTableLookup rtn failed: " & excep.ToString)
			
		End Try
		
	End Sub
	
	Sub uTableLookup(ByVal SmallerU As Single, ByVal SmallerCount As Integer, ByVal LargerCount As Integer, ByRef AssessmentDiffTestResult As String)
		
		' Rows are indexed by SmallerCount and hold twelve 3-character columns for LargerCount 9
		' through 20. Entries of 100 or more fill all three characters, so some appear run
		' together.
		Dim UTable(20) As String
		Dim CriticalU As Single
		
		Try
			
			UTable(2) = "  0  0  0  1  1  1  1  1  2  2  2  2"
			UTable(3) = "  2  3  3  4  4  5  5  6  6  7  7  8"
			UTable(4) = "  4  5  6  7  8  9 10 11 11 12 13 13"
			UTable(5) = "  7  8  9 11 12 13 14 15 17 18 19 20"
			UTable(6) = " 10 11 13 14 16 17 19 21 22 24 25 27"
			UTable(7) = " 12 14 16 18 20 22 24 26 28 30 32 34"
			UTable(8) = " 15 17 19 22 24 26 29 31 34 36 38 41"
			UTable(9) = " 17 20 23 26 28 31 34 37 39 42 45 48"
			UTable(10) = " 20 23 26 29 33 36 39 42 45 48 52 55"
			UTable(11) = " 23 26 30 33 37 40 44 47 51 55 58 62"
			UTable(12) = " 26 29 33 37 41 45 49 53 57 61 65 69"
			UTable(13) = " 28 33 37 41 45 50 54 59 63 67 72 76"
			UTable(14) = " 31 36 40 45 50 55 59 64 67 74 78 83"
			UTable(15) = " 34 39 44 49 54 59 64 70 75 80 85 90"
			UTable(16) = " 37 42 47 53 59 64 70 75 81 86 92 98"
			UTable(17) = " 39 45 51 57 63 67 75 81 87 93 99105"
			UTable(18) = " 42 48 55 61 67 74 80 86 93 99106112"
			UTable(19) = " 45 52 58 65 72 78 85 92 99106113119"
			UTable(20) = " 48 55 62 69 76 83 90 98105112119127"
			
			' This check also keeps the unfilled rows 0 and 1 from being read; an NS of 0 or 1
			' from MannWhitneyTest ends here as Failed.
			If (SmallerCount < 2 Or SmallerCount > 20) Or (LargerCount < 9 Or LargerCount > 20) Then
				AssessmentDiffTestResult = "Failed"
				Exit Sub
			End If 
			
			'1) retrieve criticalU from the Utable
			'2) if smallerU is less than or equal to criticalU, reject Ho, i.e., there is significance difference.
			
			CriticalU = Val(Mid(UTable(SmallerCount), ((LargerCount - 9) * 3) + 1, 3))
			
			' The column starts at (LargerCount-9)*3+1. For SmallerCount 5 and LargerCount 12 that
			' is character 10 of row 5, " 11", so CriticalU is 11, and a U at or below it reports
			' Failed.
			If SmallerU <= CriticalU Then
				AssessmentDiffTestResult = "Failed"
			Else
				AssessmentDiffTestResult = "Passed"
			End If 
			
		Catch excep As Exception
			
			MsgBox("uTableLookup rtn failed: " & excep.ToString)
			
		End Try
		
	End Sub
	
	''' <summary>
	''' Uses one fixed cutoff of 1.96 for every input; an absolute zValue at or below it is Passed.
	''' </summary>
	Sub zTableLookup(ByVal zValue As Single, ByRef BinomialTestResult As String)
		
		Dim z As Single
		
		Try
			
			z = 1.96 '99% confidence 2.58, 95% confidence 1.96, 90% confidence 1.645
			
			If (Math.Abs(zValue) <= z) Then
				BinomialTestResult = "Passed"
			Else
				BinomialTestResult = "Failed"
			End If 
			
		Catch excep As Exception
			
			MsgBox("zTableLookup rtn failed: " & excep.ToString)
			
		End Try
		
	End Sub
	
End Class
