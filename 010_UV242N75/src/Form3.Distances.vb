Imports System.IO.File
Imports System.Math 'Abs.
Imports VB = Microsoft.VisualBasic
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles

    Public Sub Process_NDX()
        '- 3. Sort the nbhd file and create a file w/ key-length-cnt-excntrol.
        '-      The key-l-c-e file initially acts as the nbhd control from which to build the final file.
        Try

            nbhd_card = Asc(Mid(Form2.univers_data(4), 4, 1))
            nbhd_item = Asc(Mid(Form2.univers_data(4), 10, 1))
            nbhd_len = Form1.nf_size(nbhd_card - 1, nbhd_item - 1)

            nbhd_string = Space(2)
            FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary)
            FileGet(2, nbhd_string)  'Now have LRVLs.
            FileGet(2, nbhd_string)  'Now have column 16 data which will be the record length.
            nbhd_rcd_lgth = Form1.rtn.Convert_String_to_Integer(nbhd_string) 'Now have the record length.
            ' The first record is a header with 4 bytes already read, so the rest is skipped to
            ' reach the first data record.
            nbhd_string = Space(nbhd_rcd_lgth - 4) 'Now have to get rid of the 2bytes for the record length.
            FileGet(2, nbhd_string)  'This is the next bytes of the first record which might be a small record.

            ' Slot 0 is never used, and on exit nbhd_ix is one past the last record.
            nbhd_ix = 1 'One was added to this to avoid index=0.
            While Not EOF(2) 'Neighborhod groups from the Univers will not always be sequentially ordered by nse.. esp. IF subsets.
                nbhd_string = Space(nbhd_rcd_lgth)
                FileGet(2, nbhd_string)
                nbhd_ndx(nbhd_ix) = nbhd_string
                nbhd_ix = nbhd_ix + 1
            End While
            FileClose(2)

            Dim nbhd_key, nbhd_excntol As String
            Dim SEQ, CNT, nbhd_excntol_cnt As Integer
            ' Sorting whole records brings equal 8-character keys together, which the grouping
            ' loop relies on. Only entries 1 to nbhd_ix - 1 are sorted, so slot 0 and the empty
            ' slots after the last record stay in place.
            Array.Sort(nbhd_ndx, 1, nbhd_ix - 1) 'Ascending alphabetic sort of entire strings.. not useful for US Zips or Criteria rates w/ values.
            nbhd_key = Mid(nbhd_ndx(1), 1, 8)
            nbhd_excntol_cnt = 0
            SEQ = 1
            nbhd_grp_ix = 1
            nbhd_excntol = Mid(nbhd_ndx(1), 17, nbhd_len) 'Put in the first group's exception control record.
            CNT = 0
            Do
                If Mid(nbhd_ndx(SEQ), 1, 8) = nbhd_key Then
                    nbhd_excntol_cnt = nbhd_excntol_cnt + 1
                Else 'nbhd_ndx(seq) <> nbhd_key
                    ' Group record layout: exception control value, a 4-byte slot, then the 4-byte
                    ' member count. CNT stays 0, and the slot is filled with the group's offset
                    ' when the file is written.
                    nbhd_grp(nbhd_grp_ix) = StrDup(nbhd_rcd_lgth - 16, Chr(0))
                    Mid(nbhd_grp(nbhd_grp_ix), 1, nbhd_len) = nbhd_excntol
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(CNT)
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 5, 4) = Form1.rtn.Convert_True_Integer_to_String(nbhd_excntol_cnt)
                    nbhd_excntol_cnt = 1
                    nbhd_key = Mid(nbhd_ndx(SEQ), 1, 8)
                    nbhd_excntol = Mid(nbhd_ndx(SEQ), 17, nbhd_len) 'Next nbhd_grp will be pointed at this exc/cntrol recrd.
                    nbhd_grp_ix = nbhd_grp_ix + 1
                End If 'Mid(nbhd_ndx(seq), 1, 8) = nbhd_key
                SEQ = SEQ + 1
                ' The slot after the last record must be Nothing. The final group is written here
                ' because no key change follows it.
                If nbhd_ndx(SEQ) = Nothing Then
                    nbhd_grp(nbhd_grp_ix) = StrDup(nbhd_rcd_lgth - 16, Chr(0))
                    Mid(nbhd_grp(nbhd_grp_ix), 1, nbhd_len) = nbhd_excntol
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(CNT)
                    Mid(nbhd_grp(nbhd_grp_ix), nbhd_len + 5, 4) = Form1.rtn.Convert_True_Integer_to_String(nbhd_excntol_cnt)
                    Exit Do
                End If
            Loop

            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDX"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id
            ' FileOpen in Binary mode does not shorten an existing file, so a longer old index
            ' would leave stale records at its end.
            If Exists(univers_nbhd_pathfile) = True Then
                Delete(univers_nbhd_pathfile)
            End If 'If Exists(univers_nbhd_pathfile) = True Then

            'Final nbhd file construct:
            'controlrec(2, group counter, nbhd_len+control recs length)+controlrec(group control)+endrec(key, group#, recl pos)+groups(key-controlrec, key-endrecs).
            FileOpen(2, univers_nbhd_pathfile, OpenMode.Binary, OpenAccess.Write)

            'Write the 1st control record w/ the number of control groups (the endrecs file has the same number). 
            nbhd_first_rcd = StrDup(nbhd_rcd_lgth - 16, Chr(0))
            ' nbhd_grp_ix equals the group count here, because the last group was stored at that
            ' index without advancing it.
            Mid(nbhd_first_rcd, 1, 2) = Form1.rtn.Convert_Integer_to_String(nbhd_grp_ix)
            Mid(nbhd_first_rcd, 3, 2) = Form1.rtn.Convert_Short_To_2Bytes(CShort(nbhd_len)) 'Control values are nbhd_grp_ix and 1st excntl len.
            FilePut(2, nbhd_first_rcd)

            SEQ = 1
            '    = offset of the excntls = 2(1st recrd+grp_ix) + nbhd_grp_ix (ctrl recrd for each of the groups tally) + length of all previous nbhds (cum mbrs in excntls+endrecs of prev groups).
            Dim endrecs As String
            Dim grp_lgth, nbhd_grp_offset As Integer
            ' Offsets count fixed-size records from 1. The header record and one record per group
            ' come first, so the first member is record 2 + group count. Groups of 4, 2 and 5
            ' members get offsets 5, 9 and 11.
            nbhd_grp_offset = 2 + nbhd_grp_ix 'Was 1, 4/2006.
            Do
                Mid(nbhd_grp(SEQ), nbhd_len + 1, 4) = Form1.rtn.Convert_True_Integer_to_String(nbhd_grp_offset) '1st recrd = cum_offset for previous groups+control recrd.
                endrecs = nbhd_grp(SEQ)
                FilePut(2, endrecs)
                grp_lgth = Form1.rtn.Convert_String_to_Integer(Mid(nbhd_grp(SEQ), nbhd_len + 5, 4))
                nbhd_grp_offset = nbhd_grp_offset + grp_lgth
                SEQ = SEQ + 1
                ' Entries after the last group must be Nothing or they are written as extra
                ' groups.
                If nbhd_grp(SEQ) = Nothing Then Exit Do
            Loop

            SEQ = 1 'Reset the sequence to the 1stgroup's 1st mbr.
            Do
                ' Members are written in the same sorted order the groups were built from, which
                ' keeps each offset pointing at that group's first member. Dropping the first 16
                ' bytes gives members the same length as the header and group records.
                endrecs = Mid(nbhd_ndx(SEQ), 17)
                FilePut(2, endrecs)
                SEQ = SEQ + 1
                If nbhd_ndx(SEQ) = Nothing Then Exit Do
            Loop

            FileClose(2)
            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDR"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id
            If Exists(univers_nbhd_pathfile) = True Then
                Delete(univers_nbhd_pathfile)
            End If 'If Exists(univers_nbhd_pathfile) = True Then

        Catch exc As Exception
            MsgBox("Process_NDX rtn failed: " & exc.ToString)
        End Try

    End Sub

    Public Sub compdist()
        Try
            T_DIST = 0
            Oflow_flg = 0
            Lambda = Val(VB.Left$(PARM(22), 3)) 'Univers Nu value.

            Dim k As Integer
300:
            For k = 1 To 48
                If Oflow_flg Then Exit For
                If Val(C_CARD(k)) = 0 Then GoTo Ex1
                RawDist = 0 'Reset the distance.

                ' Padding keeps Asc from failing on an empty string in type 7.
                If Len(S_FAC(k)) = 0 Then S_FAC(k) = StrDup(8, Chr(0))

                Select Case C_TYPE(k)
                    ' These types are compared as raw strings, so values that differ only in
                    ' formatting count as a mismatch.
                    Case 0, 6, 8 '0=N,6=99999.99 & 8=99999
301: '/Numeric testing ,..
                        Select Case SelTyp(k)
                            Case 2 'is a "not" condition.
                                If FF(k) <> S_FAC(k) Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 1 '= A..20 character field, any character string.
302: '/Text testing .. 
                        Select Case SelTyp(k)
                            Case 2
                                If UCase(LTrim(RTrim(FF(k)))) <> UCase(LTrim(RTrim(S_FAC(k)))) And Val(SELWGT(k)) <> 0 Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 2 'lmv
303:
                        Select Case SelTyp(k)
                            Case 1
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(FF(k)) - Val(S_FAC(k)))
                            Case 2
                                If Val(FF(k)) <> Val(S_FAC(k)) Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 3 'rmv
304:
                        Select Case SelTyp(k)
                            Case 1
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(FF(k)) - Val(S_FAC(k)))
                            Case 2
                                If Val(FF(k)) <> Val(S_FAC(k)) Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 4 'A:8000
305:
                        Select Case SelTyp(k)
                            Case 1
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(FF(k)) - Val(S_FAC(k)))
                            Case 2 'NOT <>
                                If Val(FF(k)) <> Val(S_FAC(k)) Then RawDist = Val(SELWGT(k))
                        End Select

                    ' Only the month characters are compared, so day and year do not count.
                    Case 5 'Dates in the formatted date, chars 1:2 =mm/, 4:5=dd/, 7:10=yyyy.
306: '<11/20/2003>
                        Select Case SelTyp(k)
                            Case 1
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(Mid$(FF(k), 1, 2)) - Val(Mid$(S_FAC(k), 1, 2)))
                            Case 2 '<> But if a month differential, dx in 'mm' field.
                                If Mid$(FF(k), 1, 2) <> Mid$(S_FAC(k), 1, 2) Then RawDist = Val(SELWGT(k))
                            Case 3
                                ' Val returns 0 for blank or non-numeric text.
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(Mid$(FF(k), 1, 2)) - Val(Mid$(S_FAC(k), 1, 2)))
                            Case 4
                            Case 5
                            Case 6
                                If Val(Mid$(FF(k), 1, 2)) <> Val(Mid$(S_FAC(k), 1, 2)) Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 7
307:
                        Select Case SelTyp(k)
                            Case 1
                                RawDist = Val(SELWGT(k)) * Math.Abs(Asc(FF(k) & Chr(0)) - Asc(S_FAC(k)))
                            Case 2
                                If Asc(FF(k) & Chr(0)) <> Asc(S_FAC(k)) Then RawDist = Val(SELWGT(k))
                        End Select

                    Case 9 '9 = Boolean
308:
                        Select Case SelTyp(k)
                            Case 1 '= Weighting applied to 0 or 1 values. IF THE SAME = 0.
                                RawDist = Val(SELWGT(k)) * Math.Abs(Val(FF(k)) - Val(S_FAC(k)))
                            Case 2 '= No weighting applied to 0 or 1 values. IF THE SAME = 0.
                                If Val(FF(k)) <> Val(S_FAC(k)) Then RawDist = Val(SELWGT(k))
                        End Select

                End Select

                '* Accrue the value of the difference for this comparison factor.
309:
                ' Together with the root below, this is a power-mean distance. With Lambda 2, raw
                ' distances 3 and 4 give (9 + 16) ^ (1/2) = 5. With Lambda 1 it is a plain sum.
                Dist = RawDist ^ Lambda

                T_DIST = T_DIST + Dist
Ex1:
            Next 'k

310:
            TDIST = (T_DIST ^ (1 / Lambda)) '/# Subtilize the SumTotal

        Catch exc As Exception
            ' On failure TDIST keeps its previous value.
            MsgBox("compdist rtn failed: " & exc.ToString)
        End Try

    End Sub

    Public Sub sortdist()
        Dim k, m, j As Integer
        Try

            k = 11
            For m = 1 To 10
                ' Slots hold distances in ascending order, and an equal distance goes after the
                ' existing one. Empty slots must hold a value larger than any real distance or
                ' nothing is ever inserted.
                If TDIST < S_DIST(m) Then
                    k = m
                    Exit For
                End If
            Next

700:
            ' Shifting from slot 10 downward drops the old tenth entry. When k is 10 that slot is
            ' simply overwritten. All parallel arrays move together so each distance stays with
            ' its factors, parameters, parcel and group.
            If k < 10 Then
701:
                For m = 10 To k + 1 Step -1
                    S_DIST(m) = S_DIST(m - 1)
702:
                    For j = 1 To 48 '6/09/05 to be consistent thruout app.
                        C_FAC(m, j) = C_FAC(m - 1, j)
                    Next

703:
                    For j = 1 To 2
                        PARMV(m, j) = PARMV(m - 1, j)
                    Next

704:
                    PCL_ID(m) = PCL_ID(m - 1)
                    NbhdGrp(m) = NbhdGrp(m - 1)

                Next
            End If

705:
            ' k = 11 means the candidate is farther than all ten kept.
            If k >= 11 Then Exit Sub
            S_DIST(k) = TDIST
            For j = 1 To 48 '6/09/05
                C_FAC(k, j) = FF(j)
            Next

706:
            For j = 1 To 2
                PARMV(k, j) = convparm(FFP(j + 1), P_TYPE(j + 1)) 'CompPar(1,2,nnn).
            Next

707:
            PCL_ID(k) = FFP(1)
            NbhdGrp(k) = FFP(4)
            ' Only candidates that enter the ten are counted, and one pushed out later is not
            ' subtracted.
            If TDIST <= Val(PARM(17)) Then CL_COMP = CL_COMP + 1
        Catch exc As Exception
            MsgBox("sortdist rtn failed: " & exc.ToString)
        End Try

    End Sub

    Public Function convparm(ByVal A1 As String, ByVal A2 As Integer) As Single
        'ARS parms shape the parm foward into convparm as a single.
        Try
            ' An empty or Nothing string gives 0. Val reads only the leading number, so "12.5ft"
            ' gives 12.5.
            If Len(A1) Then
                Select Case A2
                    'lmv added to parm.inf file according to type.
                    Case 2 '8 = 9999
                        convparm = Val(A1)
                    Case 3 '= 999.99
                        convparm = Val(A1)
                    Case 4 '= 9999.99
                        convparm = Val(A1)
                    Case 7 '+/- 1 ch
                        convparm = Asc(A1)
                    Case 9 ' as -9.99 or A2="numonly" for prob used here for floats.
                        convparm = Val(A1)
                    Case Else
                        convparm = 0 '1 char: YyNn<blank>
                End Select
            Else
                convparm = 0
            End If
        Catch exc As Exception
            MsgBox("convparm rtn failed: " & exc.ToString)
        End Try

    End Function

End Class
