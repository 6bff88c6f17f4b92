' Checks a range of parcels in a Btrieve file and writes one report line through sw for each
' problem it finds. Get_Bottom_Half drives the scan: for each parcel number it builds the
' three-character PPN with GetPPNStr, builds a key for each card type and series, and calls
' ReadBRecord, which copies the key into shared fields and passes control to Process_Get for the
' read. The result comes back in Form1.rtn.BStat and Form1.rtn.DBuf. Card 1 must be read first in
' every parcel, because its fields set MaxSubCard and LCI, and these decide how many series of
' cards 2 to 6 are read and whether cards 3-4 or 5-6 are read at all. Problems are tallied in
' shared counters, and PrintLine formats each message from the current Parcel, which_card,
' Serieswhich_card and print_msg.
Option Strict Off
Option Explicit On

Partial Public Class Form8
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the Btrieve_Direct_Read call in Process_Get and tested there as a truth value;
    ''' Process_Get clears it before every read.
    ''' </summary>
    Public Abort As Integer
    Public EOFile As Integer
    ''' <summary>
    ''' Reset to False by Process_Get before every read; record_not_found is passed to the read, and
    ''' a True result stops Process_Get before Export_Data.
    ''' </summary>
    Public record_not_found, user_abort As Boolean
    ''' <summary>
    ''' Search key for the next read: the parcel key in ReadBRecord, or a 20-character fill in
    ''' Get_First and Get_Last.
    ''' </summary>
    Public u011_low_value As String
    Public op_code As Short
    ''' <summary>
    ''' Card type and series number handed to the read; ReadBRecord copies them from which_card and
    ''' Serieswhich_card.
    ''' </summary>
    Public b_which_card As Integer
    Public num_series_card As Integer

    ''' <summary>
    ''' Loop counter over StartPPN..EndPPN, kept at class level so PrintLine can print the current
    ''' parcel number.
    ''' </summary>
    Dim Parcel As Long
    ''' <summary>
    ''' Set to -1 when the condition is met and never cleared during a pass, so they record whether
    ''' the condition occurred anywhere in the run.
    ''' </summary>
    Dim DbCorrupt, MaxSubCardErr, LCIErr As Integer
    ''' <summary>
    ''' MaxSubCard is read from card 1 and then sets how many series of cards 2 to 6 are read for
    ''' the same parcel; the other maxima are checked against it.
    ''' </summary>
    Dim LastSeriesCard, MaxSubCard, MaxLandCard, MaxResBldgCard As Integer
    Dim MaxResObyCard, MaxComBldgCard, MaxComObyCard As Integer
    Dim CardxPPN_Double As Double
    Dim CardxPPN As Object
    ''' <summary>
    ''' ExitParcelFlag is -1 when card 1 failed, which ends all further card reads for that parcel.
    ''' </summary>
    Dim Serieswhich_card, ProcessCard, ExitParcelFlag As Integer
    Dim Card1PPN As String
    Dim Card1PPN_Double As Double
    Dim ParcelKeyValue As String
    ''' <summary>
    ''' SetNbr is the first key byte, set to 1 at the start of each pass.
    ''' </summary>
    Dim ParcelKeyNum, SetNbr As Object
    Dim FactorPosition As Integer
    ''' <summary>
    ''' Counts parcels since the last display refresh.
    ''' </summary>
    Dim how_many_cycled As Integer
    Dim print_msg As String
	
	Sub Get_Bottom_Half()
        Dim i As Integer
        Try


            ' Clear every counter and flag so totals cover only this pass.
            ResParcel = 0
            ComParcel = 0
            how_many_cycled = 0

            For i = 1 To 6
                InvalidSubCardCount(i) = 0
            Next i
            For i = 1 To 10
                RecordNotFound(i) = 0
                InvalidRecordAddr(i) = 0
                WrongPPN(i) = 0
            Next i
            InvalidLCI = 0
            DbCorrupt = 0
            MaxSubCardErr = 0
            LCIErr = 0

            SetNbr = 1
            ' Report header: message text starts at column 24 after the indent, and PrintLine pads
            ' to match.
            sw.WriteLine("")
            sw.WriteLine(Space(indent) & "  PPN     CARD  SERIES  MESSAGE")
            sw.WriteLine(Space(indent) & "--------  ----  ------  -------")


90:         For Parcel = StartPPN To EndPPN
                ' Convert the numeric parcel to the three-byte PPN used in every key. The display
                ' refreshes once per max_cycle parcels: with max_cycle 100 the count reaches 101
                ' on parcel 101, so Update_Display runs and the count restarts at 1; it runs again
                ' on parcel 201.
                PPN = CStr(GetPPNStr(Parcel))
                how_many_cycled = how_many_cycled + 1
                If how_many_cycled > max_cycle Then
                    Call Update_Display()
                    how_many_cycled = 1
                End If

95:             For which_card = 1 To Form1.nc_total_card_types_created
                    ' Card 1 has a single series, and so do card types above 6. Cards 2 to 6 use
                    ' MaxSubCard, which card 1 of this same parcel has just set, because card 1
                    ' comes first in the loop.
                    ExitParcelFlag = 0
                    If which_card < 2 Or which_card > 6 Then
                        LastSeriesCard = 1
                    Else
                        LastSeriesCard = MaxSubCard
                    End If

100:                For Serieswhich_card = 1 To LastSeriesCard
                        ' Cards 3-4 are read only for LCI "R" and cards 5-6 only for LCI "C"; an
                        ' invalid LCI is stored as "X", so neither pair is read.
                        ProcessCard = -1
                        If which_card = 3 Or which_card = 4 Then
                            If LCI <> "R" Then ProcessCard = 0
                        End If
                        If which_card = 5 Or which_card = 6 Then
                            If LCI <> "C" Then ProcessCard = 0
                        End If
110:                    If ProcessCard <> 0 Then
                            ' Key layout: card 1 is keyed by the PPN alone. Every other card uses
                            ' set byte, PPN, series byte and card byte, and cards 7 to 9 always
                            ' use series byte 1. Example: card 3, series 2 gives Chr(1) & PPN &
                            ' Chr(2) & Chr(3).
                            If which_card = 1 Then
                                ParcelKeyValue = PPN
                            ElseIf which_card = 7 Or which_card = 8 Or which_card = 9 Then
                                ParcelKeyNum = 1
                                ParcelKeyValue = Chr(CInt(SetNbr)) & PPN & Chr(&H1S) & Chr(which_card)
                            Else
                                ParcelKeyNum = 1
                                ParcelKeyValue = _
                                    Chr(CInt(SetNbr)) & PPN & Chr(Serieswhich_card) & Chr(which_card)
                            End If

120:                        Call ReadBRecord()

                            ' Btrieve status 4 (key not found) and 43 (invalid record address) are
                            ' counted and reported. The tallies use the card's own slot for cards
                            ' below 10 and slot 10 for the rest.
                            If Form1.rtn.BStat = 4 Then
                                If which_card < 10 Then RecordNotFound(which_card) = RecordNotFound(which_card) + 1 Else RecordNotFound(10) = RecordNotFound(10) + 1
                                If which_card = 1 Then
                                    print_msg = "PPN not found in base card"
                                    Call PrintLine()
                                    ' Without a base card nothing else of the parcel can be
                                    ' checked. Exit For leaves only the series loop, so the flag
                                    ' makes the outer loop stop too.
                                    ExitParcelFlag = -1
                                    Exit For
                                Else
                                    print_msg = "Card not found"
                                    Call PrintLine()
                                End If


                            ElseIf Form1.rtn.BStat = 43 Then
                                DbCorrupt = -1
                                If which_card < 10 Then InvalidRecordAddr(which_card) = InvalidRecordAddr(which_card) + 1 Else InvalidRecordAddr(10) = InvalidRecordAddr(10) + 1
                                If which_card = 1 Then
                                    print_msg = "Invalid record address in base card"
                                    Call PrintLine()
                                    ExitParcelFlag = -1
                                    Exit For
                                Else
                                    print_msg = "Invalid record address"
                                    Call PrintLine()
                                End If

                            ElseIf Form1.rtn.BStat <> 0 Then
                                ' Any other status raises an error, which the Catch reports; that
                                ' ends the whole scan without the final display update.
                                Error 102
                            Else
130:                            If which_card = 1 Then
                                    ' Base card: factor 1 must have field type 0. Its text is cut
                                    ' from DBuf at that factor's position and size and must equal
                                    ' the PPN of the key.
                                    which_factor = 1
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 0 Then Error 110

                                    Card1PPN = Mid(Form1.rtn.DBuf(which_card), _
                                                    Form1.nf_pos(which_card - 1, which_factor - 1), _
                                                    Form1.nf_size(which_card - 1, which_factor - 1))

                                    If Card1PPN <> PPN Then
                                        DbCorrupt = -1
                                        ' The wrong PPN is shown as a number by turning the three
                                        ' stored bytes back into an integer.
                                        Card1PPN_Double = CDbl(GetPPNbr(Card1PPN))
                                        print_msg = "Wrong PPN (" & Mid(Str(Card1PPN_Double), 2) & ")"
                                        WrongPPN(1) = WrongPPN(1) + 1
                                        Call PrintLine()
                                        ExitParcelFlag = -1
                                        Exit For
                                    End If
140:                                which_factor = MaxSubCardItem
                                    ' Export_Data is called after which_factor is set, and the
                                    ' field's value is read from temp_export_field. Types 2 and 7
                                    ' are accepted for count fields; anything else raises error
                                    ' 103.
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 103
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxSubCard = temp_export_field
                                    ' Values outside 1 to 255 are reported and replaced by 1, so
                                    ' only series 1 of cards 2 to 6 is read for this parcel.
                                    If MaxSubCard < 1 Or MaxSubCard > 255 Then
                                        MaxSubCardErr = -1
                                        print_msg = "Max Sub Card (" & Mid(Str(MaxSubCard), 2) & ") invalid - process series card 1 only"
                                        InvalidSubCardCount(1) = InvalidSubCardCount(1) + 1
                                        Call PrintLine()
                                        MaxSubCard = 1
                                    End If
150:                                which_factor = LCIItem
                                    ' LCI must be a type 1 field. "R" and "C" are tallied as
                                    ' residential and commercial parcels; any other value is
                                    ' reported and replaced by "X".
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 1 Then Error 105
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    LCI = temp_export_field
                                    Select Case LCI
                                        Case "R"
                                            ResParcel = ResParcel + 1
                                        Case "C"
                                            ComParcel = ComParcel + 1
                                        Case Else
                                            LCIErr = -1
                                            print_msg = "LCI (" & LCI & ") invalid - do not process cards 3 - 6"
                                            InvalidLCI = InvalidLCI + 1
                                            Call PrintLine()
                                            LCI = "X"
                                    End Select

160:                                which_factor = MaxLandCardItem
                                    ' The land card count must equal MaxSubCard whatever the LCI.
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 122
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxLandCard = temp_export_field
                                    If MaxLandCard <> MaxSubCard Then
                                        print_msg = "Max Land Card (" & Mid(Str(MaxLandCard), 2) & ") invalid"
                                        InvalidSubCardCount(2) = InvalidSubCardCount(2) + 1
                                        Call PrintLine()
                                    End If

170:                                which_factor = MaxResBldgCardItem
                                    ' The residential counts must equal MaxSubCard when LCI is "R"
                                    ' and must be 0 otherwise, including when LCI was replaced by
                                    ' "X".
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 123
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxResBldgCard = temp_export_field
                                    If LCI = "R" Then
                                        If MaxResBldgCard <> MaxSubCard Then
                                            print_msg = "Max Res Bldg Card (" & Mid(Str(MaxResBldgCard), 2) & ") invalid"
                                            InvalidSubCardCount(3) = InvalidSubCardCount(3) + 1
                                            Call PrintLine()
                                        End If
                                    Else
                                        If MaxResBldgCard <> 0 Then
                                            print_msg = "Max Res Bldg Card (" & Mid(Str(MaxResBldgCard), 2) & ") invalid"
                                            InvalidSubCardCount(3) = InvalidSubCardCount(3) + 1
                                            Call PrintLine()
                                        End If
                                    End If

180:                                which_factor = MaxResObyCardItem
                                    ' Same rule as the residential building count, using tally
                                    ' slot 4.
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 124
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxResObyCard = temp_export_field
                                    If LCI = "R" Then
                                        If MaxResObyCard <> MaxSubCard Then
                                            print_msg = "Max Res OBY Card (" & Mid(Str(MaxResObyCard), 2) & ") invalid"
                                            InvalidSubCardCount(4) = InvalidSubCardCount(4) + 1
                                            Call PrintLine()
                                        End If
                                    Else
                                        If MaxResObyCard <> 0 Then
                                            print_msg = "Max Res OBY Card (" & Mid(Str(MaxResObyCard), 2) & ") invalid"
                                            InvalidSubCardCount(4) = InvalidSubCardCount(4) + 1
                                            Call PrintLine()
                                        End If
                                    End If

190:                                which_factor = MaxComBldgCardItem
                                    ' The commercial counts mirror the residential ones: equal to
                                    ' MaxSubCard for LCI "C", otherwise 0.
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 125
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxComBldgCard = temp_export_field
                                    If LCI = "C" Then
                                        If MaxComBldgCard <> MaxSubCard Then
                                            print_msg = "Max Com Bldg Card (" & Mid(Str(MaxComBldgCard), 2) & ") invalid"
                                            InvalidSubCardCount(5) = InvalidSubCardCount(5) + 1
                                            Call PrintLine()
                                        End If
                                    Else
                                        If MaxComBldgCard <> 0 Then
                                            print_msg = "Max Com Bldg Card (" & Mid(Str(MaxComBldgCard), 2) & ") invalid"
                                            InvalidSubCardCount(5) = InvalidSubCardCount(5) + 1
                                            Call PrintLine()
                                        End If
                                    End If

200:                                which_factor = MaxComObyCardItem
                                    ' Same rule as the commercial building count, using tally slot
                                    ' 6.
                                    Call Export_Data()
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 2 And _
                                        Form1.nf_type(which_card - 1, which_factor - 1) <> 7 Then _
                                        Error 126
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    MaxComObyCard = temp_export_field
                                    If LCI = "C" Then
                                        If MaxComObyCard <> MaxSubCard Then
                                            print_msg = "Max Com OBY Card (" & Mid(Str(MaxComObyCard), 2) & ") invalid"
                                            InvalidSubCardCount(6) = InvalidSubCardCount(6) + 1
                                            Call PrintLine()
                                        End If
                                    Else
                                        If MaxComObyCard <> 0 Then
                                            print_msg = "Max Com OBY Card (" & Mid(Str(MaxComObyCard), 2) & ") invalid"
                                            InvalidSubCardCount(6) = InvalidSubCardCount(6) + 1
                                            Call PrintLine()
                                        End If
                                    End If

                                Else
210:                                which_factor = PPNItem
                                    ' On cards other than 1, the PPN factor holds the full key:
                                    ' set, PPN, series and card bytes. Any mismatch is counted and
                                    ' reported, but reading goes on with the next series or card.
                                    If Form1.nf_type(which_card - 1, which_factor - 1) <> 0 Then Error 110
                                    FactorPosition = Form1.nf_pos(which_card - 1, which_factor - 1)
                                    CardxPPN = Mid(Form1.rtn.DBuf(which_card), _
                                                    Form1.nf_pos(which_card - 1, which_factor - 1), _
                                                    Form1.nf_size(which_card - 1, which_factor - 1))

                                    ' This compares with the actual series number even for cards 7
                                    ' to 9, whose key uses series 1; their single series is 1, so
                                    ' the two agree.
                                    If CardxPPN <> Chr(CInt(SetNbr)) & PPN & Chr(Serieswhich_card) & Chr(which_card) Then
                                        DbCorrupt = -1
                                        ' The message shows the set byte, the PPN at characters 2
                                        ' to 4 as a number, then the series byte at character 5
                                        ' and the last (card) byte as numbers.
                                        CardxPPN_Double = GetPPNbr(Mid(CardxPPN, 2, 3))
                                        print_msg = "Wrong PPN (" & Mid(Str(Asc(Strings.Left(CardxPPN, 1))), 2) & Str(CardxPPN_Double) & _
                                                                        Str(Asc(Mid(CardxPPN, 5, 1))) & Str(Asc(Strings.Right(CardxPPN, 1))) & ")"
                                        If which_card < 10 Then WrongPPN(which_card) = WrongPPN(which_card) + 1 Else WrongPPN(10) = WrongPPN(10) + 1
                                        Call PrintLine()
                                    End If

                                End If

                            End If

                        End If
900:                Next Serieswhich_card
                    ' Ends the parcel after card 1 has failed. Otherwise the next card type is
                    ' read.
                    If ExitParcelFlag <> 0 Then Exit For
                Next which_card

                ' Lets the form handle pending events between parcels so the window keeps
                ' responding during a long scan.
                My.Application.DoEvents()
            Next Parcel

            ' The last refresh shows totals that include the parcels since the last periodic
            ' update.
            Call Update_Display()


        Catch ex As Exception
            MsgBox("Get_Bottom_Half rtn failed: " + ex.ToString)
        End Try
	End Sub

	''' <summary>
	''' Card 1 lines leave the series column blank: 11 spaces replace the 4 spaces, the 3-wide
	''' series field and the next 4 spaces, so the message still starts at column 24.
	''' </summary>
	Sub PrintLine()
        If which_card = 1 Then
            sw.WriteLine(Space(indent) & _
            RSet(Format(Parcel, "#######0"), 8) & Space(3) & _
            RSet(Format(which_card, "#0"), 2) & Space(11) & print_msg)


        Else
            sw.WriteLine(Space(indent) & _
            RSet(Format(Parcel, "#######0"), 8) & Space(3) & _
            RSet(Format(which_card, "#0"), 2) & Space(4) & _
            RSet(Format(Serieswhich_card, "##0"), 3) & Space(4) & print_msg)
        End If

	End Sub
    ''' <summary>
    ''' Keeps only the first three characters of the converted integer, in reverse order. A
    ''' converted string "abcd" gives "cba", so any fourth character is dropped. On failure it
    ''' reports the error and returns 0.
    ''' </summary>
    Function GetPPNStr(ByVal which_PPN) As Object
        Dim temp_PPN_str As String
        Try


            temp_PPN_str = Form1.rtn.Convert_True_Integer_to_String(which_PPN)

            GetPPNStr = Mid(temp_PPN_str, 3, 1)
            GetPPNStr = GetPPNStr & Mid(temp_PPN_str, 2, 1)
            GetPPNStr = GetPPNStr & Mid(temp_PPN_str, 1, 1)

        Catch ex As Exception
            MsgBox("GetPPNStr Function failed: " + ex.ToString)
            GetPPNStr = 0
        End Try
    End Function
    ''' <summary>
    ''' The inverse of GetPPNStr: reads the three-character PPN back as a number. On failure it
    ''' returns 0.
    ''' </summary>
    Function GetPPNbr(ByVal which_PPN) As Object
        Try

            ' The three PPN characters are high byte first: reversed and padded with Chr(0) they
            ' are the four-byte integer.
            GetPPNbr = Form1.rtn.Convert_String_to_True_Integer(Mid(which_PPN, 3, 1) & Mid(which_PPN, 2, 1) & Mid(which_PPN, 1, 1) & Chr(0))

        Catch ex As Exception
            MsgBox("GetPPNStr Function failed: " + ex.ToString)
            GetPPNbr = 0
        End Try
    End Function

    ''' <summary>
    ''' ReadBRecord reads by exact key: the key, card and series are copied into the shared fields
    ''' that Process_Get passes to the read. The status is not returned here; callers check
    ''' Form1.rtn.BStat.
    ''' </summary>
    Sub ReadBRecord()
        Try

            ' set the card variables
            num_series_card = Serieswhich_card
            b_which_card = which_card

            ' set search values
            u011_low_value = ParcelKeyValue

            op_code = btrnet.Cnst.OC.GETEQUAL

            ' process the GET
            Call Process_Get()

        Catch ex As Exception
            MsgBox("ReadBRecord rtn failed: " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Card 1, series 1 and which_card are fixed before the read. A 20-character key is paired with
    ''' the GETGREATER operation, and the read goes through the same Process_Get path.
    ''' </summary>
    Private Sub Get_First()
        Try
            ' set the card variables
            num_series_card = 1
            b_which_card = 1
            which_card = 1

            ' set search values
            u011_low_value = New String(Chr(0), 20)

            op_code = btrnet.Cnst.OC.GETGREATER

            ' perform begining of file read
            Call Process_Get()

        Catch ex As Exception
            MsgBox("Get_First rtn failed: " + ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Same setup as Get_First, but with a 20-character key of &amp;HFF bytes and the GETLAST
    ''' operation.
    ''' </summary>
    Private Sub Get_Last()
        Try
            ' set the card variables
            num_series_card = 1
            b_which_card = 1
            which_card = 1

            ' set search values
            u011_low_value = StrDup(20, Chr(&HFFS))

            op_code = btrnet.Cnst.OC.GETLAST

            ' perform processing
            Call Process_Get()

        Catch ex As Exception
            MsgBox("Get_Last rtn failed: " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one Btrieve read with the shared op_code, key and card fields. Flags are cleared first
    ''' so values left by an earlier read cannot stop this one.
    ''' </summary>
    Sub Process_Get()
        Try

            user_abort = False
            Abort = 0
            EOFile = 0
            record_not_found = False

            ' Abort, EOFile and record_not_found are tested after this call, in that order. Any
            ' one set stops processing before Export_Data.
            Form1.rtn.Btrieve_Direct_Read(op_code, _
                             Abort, _
                             EOFile, _
                             u011_key_nr, _
                             u011_low_value, _
                             b_max_base_rcds, _
                             record_not_found, _
                             b_which_card)

            ' check for abort
            If user_abort Then
                MsgBox("User Abort", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' check for btrieve error
            If Abort Then
                MsgBox("Btrieve Abort", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' check for end of file
            If EOFile Then
                Exit Sub
            End If

            ' check for record found
            If record_not_found Then
                Exit Sub
            End If

            ' Export_Data runs only after a read that found a record, and it runs for factor 1.
            which_factor = 1
            Call Export_Data()

        Catch ex As Exception
            MsgBox("Process_Get rtn failed: " + ex.ToString)
        End Try
    End Sub

End Class
