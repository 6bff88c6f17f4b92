Option Strict Off
Option Explicit On

Public Class Form2

    ''' <summary>
    ''' Button_Done_Click sets this after an edit and a successful save clears it. Button_Quit_Click
    ''' uses it to decide whether to warn the user and reread the factors.
    ''' </summary>
    Dim something_changed_with_factors As Boolean
    ''' <summary>
    ''' This is the list position picked in Button_Modify_Click. The list is filled from factor 0
    ''' upward with no gaps, so the list position equals the factor index that Button_Done_Click
    ''' writes to.
    ''' </summary>
    Dim modified_index As Integer

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Populate_List_Box()
            Me.SetDesktopLocation(0, 0)
            ' Item 0 is selected only when the card has at least one factor, so an empty list
            ' stays unselected.
            If ListBox1.Items.Count > 0 Then ListBox1.SetSelected(0, True)
        Catch ex As Exception
            MsgBox("Form2_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub Populate_List_Box()
        ' Every read below uses row c of Form1's nf_* tables, which is the card currently open.
        Dim c As Integer = Form1.nc_index
        Try
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            ' A card's factors run from item 0 up to the first empty name.
            For x As Integer = 0 To 255
                If Form1.nf_name(c, x) = Nothing Then Exit For
                ' Each row is the 1-based number right-aligned in 3, the name padded or cut to 20,
                ' then type, size, position, segment, levels and format right-aligned in 4, 5, 5,
                ' 5, 7 and 7. For example, factor 0 shows as "   1".
                ListBox1.Items.Add(" " & RSet(CStr(x + 1), 3) & Space(2) & LSet(Form1.nf_name(c, x), 20) & Space(2) & _
                    RSet(CStr(Form1.nf_type(c, x)), 4) & RSet(CStr(Form1.nf_size(c, x)), 5) & RSet(CStr(Form1.nf_position(c, x)), 5) & _
                    RSet(CStr(Form1.nf_level_seg(c, x)), 5) & RSet(CStr(Form1.nf_cat_levels(c, x)), 7) & RSet(CStr(Form1.nf_format(c, x)), 7))
            Next
            ListBox1.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        Dim c As Integer = Form1.nc_index
        Try
            If ListBox1.SelectedIndex = -1 Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            modified_index = ListBox1.SelectedIndex
            ' Names are stored padded to 20 characters, so RTrim removes the padding before
            ' editing.
            txt_name.Text = RTrim(Form1.nf_name(c, modified_index))
            txt_type.Text = Form1.nf_type(c, modified_index)
            txt_size.Text = Form1.nf_size(c, modified_index)
            txt_position.Text = Form1.nf_position(c, modified_index)
            txt_segment.Text = Form1.nf_level_seg(c, modified_index)
            txt_levels.Text = Form1.nf_cat_levels(c, modified_index)
            txt_format.Text = Form1.nf_format(c, modified_index)
            ' While editing, the list and the other buttons are disabled, so modified_index cannot
            ' change before Done.
            Show_Edit_Displays(True)
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Dim c As Integer = Form1.nc_index
        Try
            ' Every number is converted before anything is stored, so a bad entry changes nothing.
            Dim f_type As Byte = CByte(txt_type.Text)
            Dim f_size As Byte = CByte(txt_size.Text)
            ' CByte accepts 0 to 255 and CShort accepts -32768 to 32767. A value such as "256" or
            ' "abc" throws, and the Catch below shows only the message.
            Dim f_position As Short = CShort(txt_position.Text)
            Dim f_segment As Short = CShort(txt_segment.Text)
            Dim f_levels As Byte = CByte(txt_levels.Text)
            Dim f_format As Byte = CByte(txt_format.Text)
            If Trim(txt_name.Text) = "" Then
                MsgBox("A factor must have a name")
                Exit Sub
            End If
            ' LSet pads the name to 20 characters or cuts it to 20. A 25-character name keeps its
            ' first 20.
            Form1.nf_name(c, modified_index) = LSet(txt_name.Text, 20)
            Form1.nf_type(c, modified_index) = f_type
            Form1.nf_size(c, modified_index) = f_size
            Form1.nf_position(c, modified_index) = f_position
            Form1.nf_level_seg(c, modified_index) = f_segment
            Form1.nf_cat_levels(c, modified_index) = f_levels
            ' Edits go straight into Form1's arrays. Only Save writes them to disk.
            Form1.nf_format(c, modified_index) = f_format
            something_changed_with_factors = True
            Show_Edit_Displays(False)
            Populate_List_Box()
            ' The list is rebuilt, so the edited row is selected again by its index.
            ListBox1.SelectedIndex = modified_index
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.Message)
        End Try
    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        Try
            If Form1.rtn.security_is_on Then
                ' Only the low four bits are compared. For example, user_rw 35 gives 3 and a
                ' requirement of 20 gives 4, and since 3 < 4 the save is refused.
                If Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(34, 2) Mod 16 Then
                    MsgBox("You have insufficient rights." & Chr(13) & _
                  "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If

            ' Unload_Factors rethrows on failure, so the date, the Unload_Table call and the flag
            ' reset below are skipped.
            Unload_Factors()
            ' The card's update date is month, day and year - 1900, one byte each.
            Form1.nc_last_mod_date(Form1.nc_index) = Chr(Now.Month) & Chr(Now.Day) & Chr(Now.Year - 1900)
            Form1.Unload_Table()
            MsgBox("Factor Data Saved")
            ' The flag is cleared only after every write above has finished.
            something_changed_with_factors = False
        Catch ex As Exception
            MsgBox("Button_Save_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            If something_changed_with_factors Then
                If MsgBox("Something has changed and you didnt do a save.  " & _
                          "If you click YES all changes will be lost", vbYesNo, "Quit without Saving?") = vbNo Then
                    MsgBox("Now you can click Save and then Quit")
                    Exit Sub
                End If
                MsgBox("All changes lost")
                ' This rereads the factors, which drops the edits already written into Form1's
                ' arrays by Button_Done_Click.
                Form1.Process_Factor_Names()
            End If

            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            ' Form1 is shown and its list refreshed before this form closes.
            Form1.Populate_List_Box()

            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Sub Show_Edit_Displays(ByVal editing As Boolean)
        GB_Edit.Visible = editing
        ListBox1.Enabled = Not editing
        Button_Modify.Enabled = Not editing
        Button_Save.Enabled = Not editing
        Button_Quit.Enabled = Not editing
    End Sub

    ''' <summary>
    ''' Writes card nc_index back the way Form1.Process_Factor_Names reads it: the card's 256
    ''' pointers into NA after its 128-byte header, and each factor's 33-byte NF record at its pointer.
    ''' </summary>
    Sub Unload_Factors()
        Dim c As Integer = Form1.nc_index
        Try
            FileOpen(1, Form1.na_pathfile, OpenMode.Binary)
            FileOpen(2, Form1.nf_pathfile, OpenMode.Binary)
            For x As Integer = 0 To 255
                ' Card c's pointers follow the 128-byte header at two bytes each. For card 1,
                ' factor 3, the offset is 128 + 259*2 + 1 = 647.
                FilePut(1, Form1.nf_fref(c, x), 128 + (c * 256 + x) * 2 + 1)
                ' A pointer of 0 means the slot has no NF record, so nothing is written for it.
                If Form1.nf_fref(c, x) <> 0 Then
                    ' Record n starts at byte (n - 1) * 33 + 1, so pointer 2 starts at byte 34.
                    ' The FilePut calls without a position continue from there, so the field order
                    ' here must match the read order.
                    FilePut(2, Form1.nf_factor(c, x), (Form1.nf_fref(c, x) - 1) * 33 + 1)
                    FilePut(2, Form1.nf_type(c, x))
                    FilePut(2, Form1.nf_size(c, x))
                    FilePut(2, Form1.nf_position(c, x))
                    FilePut(2, Form1.nf_level_seg(c, x))
                    FilePut(2, Form1.nf_cat_levels(c, x))
                    FilePut(2, Form1.nf_format(c, x))
                    FilePut(2, Form1.nf_dept_sec(c, x))
                    FilePut(2, Form1.nf_r_w_sec(c, x))
                    FilePut(2, Form1.nf_reserve(c, x))
                    FilePut(2, CStr(Form1.rtn.Pad_With_Nulls(Form1.nf_name(c, x), 20)))
                End If
            Next
            FileClose(1)
            FileClose(2)
        Catch ex As Exception
            MsgBox("Unload_Factors rtn failed: " & ex.ToString)
            ' Both files are closed before the exception is passed back to Button_Save_Click.
            FileClose(1, 2)
            Throw
        End Try
    End Sub

End Class
