' Works out which of nine card types the current selection uses, storing the answer in the shared
' using_card flags. Validate_Using_Cards reads a record from the u011 file at an offset derived
' from lsn, taking the current and chained selfil numbers from it. It then loads the selfil file's
' lines into selfil_line, keyed by each record's own three-digit number. It passes characters 105
' to 109 of the current line, and of the chained line when there is one, to Validate_This_Card,
' which sets the matching flag.
Imports System.IO

Partial Public Class Form1
    Inherits Form

    Sub Validate_Using_Cards()
        Try
            Dim wk_index As Integer
            Dim wk_position As Integer
            ' All flags are cleared before any early exit, so a missing u011 file or a locked
            ' selfil file leaves every card marked unused.
            using_card(1) = False
            using_card(2) = False
            using_card(3) = False
            using_card(4) = False
            using_card(5) = False
            using_card(6) = False
            using_card(7) = False
            using_card(8) = False
            using_card(9) = False

            u011_pathfile = data_path & u011_file_id

            If File.Exists(u011_pathfile) Then

                FileOpen(3, u011_pathfile, OpenMode.Binary)
                wk_position = ((lsn * 50) + 50) * 4 + 1
                ' Seek is 1-based, so for lsn = 2 the offset is ((2 * 50) + 50) * 4 + 1 = 601.
                Seek(3, ((lsn * 50) + 50) * 4 + 1)
                ' FileGet fills a string by its current length, so Space(n) makes each bypass read
                ' skip exactly n bytes.
                bypass_buffer = Space(1)
                FileGet(3, bypass_buffer)
                FileGet(3, u011_univers_index_report)

                bypass_buffer = Space(2)
                FileGet(3, bypass_buffer)
                FileGet(3, u011_sample_rate)
                ' A zero or negative sample rate is raised to 1, so 0 becomes 1.
                If u011_sample_rate < 1 Then
                    u011_sample_rate = 1
                End If

                bypass_buffer = Space(13)
                FileGet(3, bypass_buffer)
                FileGet(3, u011_current_selfil)
                FileGet(3, u011_chain_selfil)
                bypass_buffer = Space(24)
                FileGet(3, bypass_buffer)
                FileGet(3, u011_key_nr)
                FileGet(3, u011_find_nr)
                ' Each bound is sized to 30 characters first so that exactly 30 bytes are read
                ' into it.
                u011_low_value = Space(30)
                FileGet(3, u011_low_value)
                u011_high_value = Space(30)
                FileGet(3, u011_high_value)
                FileClose(3)
            Else
                MsgBox("Cant find " & u011_file_id & " file.  No validation for card types occurred.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If


            selfil_pathfile = data_path & rtn.m095ndx & rtn.z_ver & rtn.z_user

            FileOpen(1, selfil_pathfile, OpenMode.Binary)
            FileGet(1, selfil_index_lock)

            ' A nonzero lock word is the number of the station holding the file, and validation
            ' stops with all flags still False.
            If selfil_index_lock <> 0 Then
                FileClose(1)
                MsgBox("Selfil File in use by station nr " & selfil_index_lock & ".  No validation for card types occurred.", MsgBoxStyle.Exclamation, "File in use")
                selfil_in_use_flag = True
                Return
            End If

            FileGet(1, selfil_max_tables)

            selfil_first_buffer = Space(306)
            FileGet(1, selfil_first_buffer)

            selfil_line(0) = Space(305)

            ' wk_index starts at 0, so up to selfil_max_tables + 1 records are read. A non-numeric
            ' record number makes CInt throw, which ends in the Catch block.
            Do Until EOF(1) = True Or wk_index > selfil_max_tables
                FileGet(1, selfil_lock)
                selfil_nr = Space(3)
                FileGet(1, selfil_nr)
                sl = CInt(selfil_nr)
                bypass_buffer = Space(305)
                FileGet(1, bypass_buffer)
                ' Lines are stored by their record number, not by read order, so the file may list
                ' them in any order.
                selfil_line(sl) = bypass_buffer
                wk_index = wk_index + 1
            Loop
            FileClose(1)
            sl = u011_current_selfil
            ' Card codes are raw character values, so a byte of 3 marks card 3, not the digit "3".
            Dim this_card As Byte = Asc(Mid(selfil_line(sl), 105, 1))
            Validate_This_Card(this_card)
            this_card = Asc(Mid(selfil_line(sl), 106, 1))
            Validate_This_Card(this_card)
            this_card = Asc(Mid(selfil_line(sl), 107, 1))
            Validate_This_Card(this_card)
            this_card = Asc(Mid(selfil_line(sl), 108, 1))
            Validate_This_Card(this_card)
            this_card = Asc(Mid(selfil_line(sl), 109, 1))
            Validate_This_Card(this_card)


            ' The chained selfil is checked only when its number is between 1 and 999.
            If u011_chain_selfil > 0 And u011_chain_selfil < 1000 Then
                sl = u011_chain_selfil
                this_card = Asc(Mid(selfil_line(sl), 105, 1))
                Validate_This_Card(this_card)
                this_card = Asc(Mid(selfil_line(sl), 106, 1))
                Validate_This_Card(this_card)
                this_card = Asc(Mid(selfil_line(sl), 107, 1))
                Validate_This_Card(this_card)
                this_card = Asc(Mid(selfil_line(sl), 108, 1))
                Validate_This_Card(this_card)
                this_card = Asc(Mid(selfil_line(sl), 109, 1))
                Validate_This_Card(this_card)
            End If


        Catch ex As Exception
            FileClose(1)
            MsgBox("Validate_Using_Cards rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Codes 0 and anything outside 1 to 9 set nothing, and a repeated code just sets the same flag
    ''' again.
    ''' </summary>
    Sub Validate_This_Card(ByVal validate_a_card)
        Try
            If validate_a_card = 0 Then
                Return
            End If
            Select Case validate_a_card
                Case 1
                    using_card(1) = True
                    Exit Sub
                Case 2
                    using_card(2) = True
                    Exit Sub
                Case 3
                    using_card(3) = True
                    Exit Sub
                Case 4
                    using_card(4) = True
                    Exit Sub
                Case 5
                    using_card(5) = True
                    Exit Sub
                Case 6
                    using_card(6) = True
                    Exit Sub
                Case 7
                    using_card(7) = True
                    Exit Sub
                Case 8
                    using_card(8) = True
                    Exit Sub
                Case 9
                    using_card(9) = True
                    Exit Sub
            End Select
        Catch ex As Exception
            MsgBox("Validate_This_Card rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
