Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    Private Sub lb_srch_card_type3_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_srch_card_type3.SelectedValueChanged
        ' The temp name adds the three-digit lsn to temp_file_095, so lsn 7 gives a name ending in
        ' ".007".
        Dim my_temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim my_full_filespec As String
        Dim cardNumber As Byte
        ' Only the first character of the selected item is treated as the card-type digit.
        Dim validated As Boolean = validate_lb_srch_card_type(Mid(lb_srch_card_type3.SelectedItem.ToString, 1, 1))
        If validated = False Then
            ' On a rejected digit the selection reverts to the stored slot 2 card type, used
            ' directly as the list index, so list position and type value must agree.
            Me.lb_srch_card_type3.SetSelected(Form1.selfil_srch_card_type(2), True)
            Exit Sub
        End If
        something_changed = True
        Populate_lb_srch_item_nr(3)
        If Mid(Me.lb_srch_card_type3.SelectedItem.ToString, 1, 1) = "0" Then
            ' If the fourth list was never set, the later lines hold nothing to clear, so the
            ' handler returns before touching the record and also skips the change check below.
            If Me.lb_srch_card_type4.SelectedItem = Nothing Then 'has not been done
                Exit Sub
            End If
            Me.lb_srch_card_type4.SetSelected(0, True) 'reset
            Me.lb_srch_card_type4.Visible = False
            Me.lb_srch_card_type5.SetSelected(0, True) 'reset
            Me.lb_srch_card_type5.Visible = False
            ' The old temp file is deleted first because opening in Binary mode does not truncate,
            ' and stale bytes from an earlier write would remain after the new content.
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            ' Splice for type 0: positions 1-201 are kept, 202 gets the type byte, 203-234 are
            ' blanked, slots 3 and 4 get empty_srch_line, and the trailing 301-305 are kept.
            FilePut(2, Mid(temp_selfil_line, 1, 201))
            cardNumber = Mid(Me.lb_srch_card_type3.SelectedItem.ToString, 1, 1)
            ' FilePut of a Byte writes the numeric value, not the digit character, so choosing "0"
            ' stores a byte 0 that Asc later reads back as 0.
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, empty_srch_line)
            FilePut(2, empty_srch_line)
            FilePut(2, Mid(temp_selfil_line, 301, 5))
            ' Rewinding to the start and reading back places the spliced bytes in
            ' temp_selfil_line, after which the temp file is removed.
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
            ' Slots 2-4 are reloaded into the Form1 arrays; for n = 2 the fields come from 202,
            ' 203, 204, 205 and the string from 206-234.
            For n As Object = 2 To 4
                Form1.selfil_srch_card_type(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 136), 1))
                Form1.selfil_srch_item_nr(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 137), 1))
                Form1.selfil_srch_condition(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 138), 1))
                Form1.selfil_srch_relation(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 139), 1))
                Form1.selfil_srch_string(n) = Mid(temp_selfil_line, (((n) * 33) + 140), 29)
            Next
            Me.lb_srch_item_nr3.SelectedItem = Nothing

            Me.lb_srch_condition3.SelectedItem = Nothing
            Me.lb_srch_relation3.SelectedItem = Nothing
            Me.txt_srch_string3.Text = Nothing
            Me.lb_srch_line3.SelectedItem = Nothing
            Me.lb_srch_item_nr4.SelectedItem = Nothing

            Me.lb_srch_condition4.SelectedItem = Nothing
            Me.lb_srch_relation4.SelectedItem = Nothing
            Me.txt_srch_string4.Text = Nothing
            Me.lb_srch_line4.SelectedItem = Nothing

            Me.lb_srch_item_nr5.SelectedItem = Nothing

            Me.lb_srch_condition5.SelectedItem = Nothing
            Me.lb_srch_relation5.SelectedItem = Nothing
            Me.txt_srch_string5.Text = Nothing
            Me.lb_srch_line5.SelectedItem = Nothing
        Else
            ' Any nonzero type makes the next line's card-type list available.
            Me.lb_srch_card_type4.Visible = True
        End If 'card 3 type 0

        ' The chosen digit is compared with the byte at 202. After the type-0 branch has written 0
        ' there, choosing "0" matches and this block is skipped. Choosing "2" over a stored 5
        ' differs, so slot 2 is reset.
        If Not CDbl(Mid(Me.lb_srch_card_type3.SelectedItem.ToString, 1, 1)) = Asc(Mid(temp_selfil_line, 202, 1)) Then
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            ' Only slot 2 is reset here: its type byte is set and 203-234 are blanked, while
            ' 235-305 (slots 3, 4 and the trailer, 71 characters) are copied through unchanged.
            FilePut(2, Mid(temp_selfil_line, 1, 201))
            cardNumber = Mid(Me.lb_srch_card_type3.SelectedItem.ToString, 1, 1)
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, Mid(temp_selfil_line, 235, 71))
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
            ' Only slot 2 changed, so only index 2 of the Form1 arrays is reloaded.
            For n As Object = 2 To 2
                Form1.selfil_srch_card_type(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 136), 1))
                Form1.selfil_srch_item_nr(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 137), 1))
                Form1.selfil_srch_condition(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 138), 1))
                Form1.selfil_srch_relation(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 139), 1))
                Form1.selfil_srch_string(n) = Mid(temp_selfil_line, (((n) * 33) + 140), 29)
            Next

            Me.lb_srch_item_nr3.SelectedItem = Nothing
            Me.lb_srch_condition3.SelectedItem = Nothing
            Me.lb_srch_relation3.SelectedItem = Nothing
            Me.txt_srch_string3.Text = Nothing
            Me.lb_srch_line3.SelectedItem = Nothing
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            FilePut(2, Mid(temp_selfil_line, 1, 201))
            cardNumber = Mid(Me.lb_srch_card_type3.SelectedItem.ToString, 1, 1)
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, Mid(temp_selfil_line, 235, 71))
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
        End If 'change occurred
    End Sub

    Private Sub lb_srch_card_type4_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Scrolls the list so the selected item becomes the top visible row.
        Me.lb_srch_card_type4.TopIndex = Me.lb_srch_card_type4.SelectedIndex
    End Sub

    Private Sub lb_srch_card_type4_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim my_temp_file = Form1.rtn.temp_file_095 & "." & Format(Form1.lsn, "000")
        Dim my_full_filespec As String
        Dim cardNumber As Byte
        Dim validated As Boolean = validate_lb_srch_card_type(Mid(lb_srch_card_type4.SelectedItem.ToString, 1, 1))
        If validated = False Then
            ' A rejected digit reverts to the stored slot 3 type, used as the list index.
            Me.lb_srch_card_type4.SetSelected(Form1.selfil_srch_card_type(3), True)
            Exit Sub
        End If
        something_changed = True
        Populate_lb_srch_item_nr(4)
        If Mid(Me.lb_srch_card_type4.SelectedItem.ToString, 1, 1) = "0" Then
            If Me.lb_srch_card_type5.SelectedItem = Nothing Then 'has not been done
                Exit Sub
            End If
            Me.lb_srch_card_type5.SetSelected(0, True) 'reset
            Me.lb_srch_card_type5.Visible = False
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            ' Splice for type 0: 1-234 (header and slot 2) are kept, 235 gets the type byte,
            ' 236-267 are blanked, slot 4 gets empty_srch_line, and 301-305 are kept.
            FilePut(2, Mid(temp_selfil_line, 1, 234))
            cardNumber = Mid(Me.lb_srch_card_type4.SelectedItem.ToString, 1, 1)
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, empty_srch_line)
            FilePut(2, Mid(temp_selfil_line, 301, 5))
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
            ' Slots 3 and 4 are reloaded; for n = 3 the card type is at 235 and the string at
            ' 239-267.
            For n As Object = 3 To 4
                Form1.selfil_srch_card_type(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 136), 1))
                Form1.selfil_srch_item_nr(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 137), 1))
                Form1.selfil_srch_condition(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 138), 1))
                Form1.selfil_srch_relation(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 139), 1))
                Form1.selfil_srch_string(n) = Mid(temp_selfil_line, (((n) * 33) + 140), 29)
            Next
            Me.lb_srch_item_nr4.SelectedItem = Nothing
            Me.lb_srch_condition4.SelectedItem = Nothing
            Me.lb_srch_relation4.SelectedItem = Nothing
            Me.txt_srch_string4.Text = Nothing
            Me.lb_srch_line4.SelectedItem = Nothing
            Me.lb_srch_item_nr5.SelectedItem = Nothing
            Me.lb_srch_condition5.SelectedItem = Nothing
            Me.lb_srch_relation5.SelectedItem = Nothing
            Me.txt_srch_string5.Text = Nothing
            Me.lb_srch_line5.SelectedItem = Nothing
        Else
            Me.lb_srch_card_type5.Visible = True
        End If 'card 4 type 0

        ' The chosen digit is compared with the byte at 235, the slot 3 card type.
        If Not CDbl(Mid(Me.lb_srch_card_type4.SelectedItem.ToString, 1, 1)) = Asc(Mid(temp_selfil_line, 235, 1)) Then
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            ' Slot 3 is reset while 268-305 (slot 4 and the trailer, 38 characters) are copied
            ' through unchanged.
            FilePut(2, Mid(temp_selfil_line, 1, 234))
            cardNumber = Mid(Me.lb_srch_card_type4.SelectedItem.ToString, 1, 1)
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, Mid(temp_selfil_line, 268, 38))
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
            ' Only index 3 of the Form1 arrays is refreshed, since slot 4 was not altered.
            For n As Object = 3 To 3
                Form1.selfil_srch_card_type(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 136), 1))
                Form1.selfil_srch_item_nr(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 137), 1))
                Form1.selfil_srch_condition(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 138), 1))
                Form1.selfil_srch_relation(n) = Asc(Mid(temp_selfil_line, (((n) * 33) + 139), 1))
                Form1.selfil_srch_string(n) = Mid(temp_selfil_line, (((n) * 33) + 140), 29)
            Next
            Me.lb_srch_item_nr4.SelectedItem = Nothing
            Me.lb_srch_condition4.SelectedItem = Nothing
            Me.lb_srch_relation4.SelectedItem = Nothing
            Me.txt_srch_string4.Text = Nothing
            Me.lb_srch_line4.SelectedItem = Nothing
            my_full_filespec = Form1.MyPath & "\" & my_temp_file
            If System.IO.File.Exists(my_full_filespec) Then
                System.IO.File.Delete(my_full_filespec)
            End If
            'temp_selfil_line has been assigned from rec1 => rec2, so now rewrite temp_selfil_line
            FileOpen(2, my_full_filespec, OpenMode.Binary) 'NR we are doing fixed records
            FilePut(2, Mid(temp_selfil_line, 1, 234))
            cardNumber = Mid(Me.lb_srch_card_type4.SelectedItem.ToString, 1, 1)
            FilePut(2, cardNumber)
            FilePut(2, Mid(empty_srch_line, 1, 32))
            FilePut(2, Mid(temp_selfil_line, 268, 38))
            Seek(2, 1)
            FileGet(2, temp_selfil_line)
            FileClose(2)
            System.IO.File.Delete(my_full_filespec)
        End If 'change occurred
    End Sub

    Private Sub lb_srch_card_type5_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same scrolling behaviour for the fifth list: the selected item becomes the top visible
        ' row.
        Me.lb_srch_card_type5.TopIndex = Me.lb_srch_card_type5.SelectedIndex
    End Sub

End Class
