
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the controls from the chosen table's 305-byte line: access key (43-44), low and high
    ''' values (45 and 75, 30 bytes each), card types (105-109), search lines (136-300, 33 bytes
    ''' each), number of finds (301-302) and the read/write flag (303).
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        ' Any exception from here on stops the load at the failing step and shows it in a message
        ' box.
        Try
            ' Works on a copy of entry Form1.sl, and every Mid below reads a position of this
            ' 305-character line.
            temp_selfil_line = Form1.selfil_line(Form1.sl)
            cbo_selfil_access_key.Items.Clear()
            cbo_selfil_access_key.Items.AddRange(New Object() {"1 P.P.N.", "2 Parcel ID", "3 Owners Name 1", "4 Routing No", "5 Map/Block/Lot #", "6 Sort Property Loc", "7 Side/Card No", "8 GIS Plan Code"})
            ' Two characters form a low-byte-first number: characters 3 and 0 give 3 + 0 * 256 =
            ' 3, which selects index 2. Values outside 1..8 leave the freshly cleared combo with
            ' no selection.
            Form1.selfil_access_key = AscW(Mid(temp_selfil_line, 43, 1)) + AscW(Mid(temp_selfil_line, 44, 1)) * 256
            If Form1.selfil_access_key >= 1 And Form1.selfil_access_key <= 8 Then
                cbo_selfil_access_key.SelectedIndex = Form1.selfil_access_key - 1
            End If

            Form1.selfil_low_value = Mid(temp_selfil_line, 45, 30)
            Form1.selfil_high_value = Mid(temp_selfil_line, 75, 30)
            ' The appended null makes InStr always find one. "ABC" plus 27 nulls gives 4 and shows
            ' "ABC", while 30 non-null characters give 31 and show all 30.
            txt_selfil_low_value.Text = Strings.Left(Form1.selfil_low_value, InStr(Form1.selfil_low_value & vbNullChar, vbNullChar) - 1)
            ' A leading 255 is the all-high value that txt_selfil_high_value_Leave writes for an
            ' empty box, so it is shown as empty.
            If Mid(Form1.selfil_high_value, 1, 1) = Chr(255) Then
                txt_selfil_high_value.Text = ""
            Else
                txt_selfil_high_value.Text = Strings.Left(Form1.selfil_high_value, InStr(Form1.selfil_high_value & vbNullChar, vbNullChar) - 1)
            End If

            ' Each byte n of 1..9 at 105..109 ticks box n, at index n - 1. Repeats tick the same
            ' box, other values tick nothing, and no box is unticked here.
            Dim ct() As CheckBox = {cb_ct1, cb_ct2, cb_ct3, cb_ct4, cb_ct5, cb_ct6, cb_ct7, cb_ct8, cb_ct9}
            For i = 0 To 4
                Form1.selfil_card_type(i) = AscW(Mid(temp_selfil_line, 105 + i, 1))
                If Form1.selfil_card_type(i) >= 1 And Form1.selfil_card_type(i) <= 9 Then
                    ct(Form1.selfil_card_type(i) - 1).Checked = True
                End If
            Next

            ' Same low-high form as the access key: characters 16 and 1 give 16 + 1 * 256 = 272.
            Form1.selfil_nr_of_finds = AscW(Mid(temp_selfil_line, 301, 1)) + AscW(Mid(temp_selfil_line, 302, 1)) * 256
            txt_selfil_nr_of_finds.Text = Form1.selfil_nr_of_finds
            Form1.selfil_read_write_flag = AscW(Mid(temp_selfil_line, 303, 1))
            rb_rw_read_write.Checked = (Form1.selfil_read_write_flag = 1)
            rb_rw_read_only.Checked = (Form1.selfil_read_write_flag <> 1)

            ' Search lines: the card type combo's first character is the card type digit, as
            ' Populate_lb_srch_item_nr reads it.
            Dim card_type() As ComboBox = {cbo_srch_card_type1, cbo_srch_card_type2, cbo_srch_card_type3, cbo_srch_card_type4, cbo_srch_card_type5}
            Dim condition() As ComboBox = {cbo_srch_condition1, cbo_srch_condition2, cbo_srch_condition3, cbo_srch_condition4, cbo_srch_condition5}
            Dim line() As ComboBox = {cbo_srch_line1, cbo_srch_line2, cbo_srch_line3, cbo_srch_line4, cbo_srch_line5}
            Dim relation() As ListBox = {lb_srch_relation1, lb_srch_relation2, lb_srch_relation3, lb_srch_relation4, lb_srch_relation5}
            Dim srch_string() As TextBox = {txt_srch_string1, txt_srch_string2, txt_srch_string3, txt_srch_string4, txt_srch_string5}
            ' Search line i occupies 33 positions from 136 + 33 * i, so for i = 2 the card type is
            ' at 202 and the string at 206..234.
            For i = 0 To 4
                card_type(i).Items.Clear()
                ' Item 0 is "0", so a combo index equals the card type it shows and the stored
                ' byte can be used as SelectedIndex directly.
                card_type(i).Items.Add("0")
                For n As Integer = 1 To 9
                    card_type(i).Items.Add(n & " " & Form1.nc_card_name(n - 1))
                Next
                Dim k As Integer = AscW(Mid(temp_selfil_line, i * 33 + 136, 1))
                If k > 9 Then k = 0
                card_type(i).SelectedIndex = k
                ' Called after SelectedIndex is set, so the item list matches the card type just
                ' loaded.
                Populate_lb_srch_item_nr(i + 1)
                k = AscW(Mid(temp_selfil_line, i * 33 + 138, 1))
                If k >= 1 And k <= 6 Then condition(i).SelectedIndex = k - 1
                k = AscW(Mid(temp_selfil_line, i * 33 + 139, 1))
                ' The byte packs the link in its low three bits (0..2) and the relation flag as 8.
                ' For example, 10 gives line index 2 and relation index 1, while low bits of 3..7
                ' leave the line as it was.
                If (k And 7) <= 2 Then line(i).SelectedIndex = k And 7
                relation(i).SelectedIndex = IIf((k And 8) = 8, 1, 0)
                Form1.selfil_srch_string(i) = Mid(temp_selfil_line, i * 33 + 140, 29)
                srch_string(i).Text = Strings.Left(Form1.selfil_srch_string(i), InStr(Form1.selfil_srch_string(i) & vbNullChar, vbNullChar) - 1)
            Next

            ' Sampling rate and chain are not stored in the line, so every load starts at all
            ' records and no chain.
            Form1.selfil_sample_rate = 1
            rb_sample_rate_all.Checked = True
            Form1.selfil_chain_to_table = -1
            rb_chain_to_table_none.Checked = True
            lb_chain.Items.Clear()
            ' Non-empty entries 1..999 are listed as a three-digit number plus the first 40
            ' characters after WipeOut, and picking one copies back only the three digits.
            For i = 1 To 999
                If Form1.selfil_line(i) <> Nothing Then
                    lb_chain.Items.Add(Format(i, "000") & " " & Form1.rtn.WipeOut(Mid(Form1.selfil_line(i), 1, 40)))
                End If
            Next
        Catch ex As Exception
            MsgBox("Form2_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Padding with nulls and then cutting to 30 gives exactly the width of the low-value slot
    ''' Button_Run_Click writes. Longer text is truncated.
    ''' </summary>
    Private Sub txt_selfil_low_value_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_selfil_low_value.Leave
        ' An empty start value is the lowest value (all zero bytes).
        Form1.selfil_low_value = Strings.Left(txt_selfil_low_value.Text & StrDup(30, Chr(0)), 30)
    End Sub

    Private Sub txt_selfil_high_value_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_selfil_high_value.Leave
        ' An empty end value is the highest value (all bytes 255).
        If txt_selfil_high_value.Text = "" Then
            Form1.selfil_high_value = StrDup(30, Chr(255))
        Else
            Form1.selfil_high_value = Strings.Left(txt_selfil_high_value.Text & StrDup(30, Chr(0)), 30)
        End If
    End Sub

    Private Sub txt_selfil_nr_of_finds_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_selfil_nr_of_finds.Leave
        ' IsNumeric goes first so Val only sees numeric text, and the 0..32767 range keeps CShort
        ' from overflowing. Bad input restores the last accepted value.
        If IsNumeric(txt_selfil_nr_of_finds.Text) AndAlso Val(txt_selfil_nr_of_finds.Text) >= 0 AndAlso Val(txt_selfil_nr_of_finds.Text) <= 32767 Then
            Form1.selfil_nr_of_finds = CShort(txt_selfil_nr_of_finds.Text)
        Else
            MsgBox("Number of finds must be 0-32767")
            txt_selfil_nr_of_finds.Text = Form1.selfil_nr_of_finds
        End If
    End Sub

    ' The card type, set and card number groups are shown for reference only here (disabled or
    ' hidden in the designer); they are changed in the selfil editor.
    Private Sub gb_ct_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gb_ct.Enter, gb_cn.Enter, gb_sn.Enter
    End Sub

    Private Sub gb_ct_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles gb_ct.Leave, gb_cn.Leave, gb_sn.Leave
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck. The list shows only while chain is checked, and choosing
    ''' none clears the typed entry.
    ''' </summary>
    Private Sub rb_chain_to_table_chain_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_chain_to_table_chain.CheckedChanged
        lb_chain.Visible = rb_chain_to_table_chain.Checked
        If rb_chain_to_table_none.Checked Then txt_chain_to_table_entry.Text = ""
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Form1.Visible = True
        Form1.SetDesktopLocation(0, 0)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the chosen table and its run parameters into this station's block of U011NS (the
    ''' layout the runtime programs read), writes the common block and starts the program that
    ''' called the selfil menu (common block line 2, "201" meaning 200), as Batch_Run_Selfil does.
    ''' </summary>
    Private Sub Button_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Run.Click
        Try
            ' The rate is checked before any file is opened, so a bad rate writes nothing and the
            ' form stays open.
            If rb_sample_rate_2_32767.Checked Then
                If Not IsNumeric(txt_sample_rate_2_32767.Text) OrElse Val(txt_sample_rate_2_32767.Text) < 2 OrElse Val(txt_sample_rate_2_32767.Text) > 32767 Then
                    MsgBox("Valid range for Sampling Rate is 2-32767.")
                    Exit Sub
                End If
                Form1.selfil_sample_rate = CShort(txt_sample_rate_2_32767.Text)
            Else
                Form1.selfil_sample_rate = 1
            End If
            ' A chain target is used only when chain is checked and the entry is numeric;
            ' otherwise -1 stands for no chain.
            If rb_chain_to_table_chain.Checked And IsNumeric(txt_chain_to_table_entry.Text) Then
                Form1.selfil_chain_to_table = CShort(txt_chain_to_table_entry.Text)
            Else
                Form1.selfil_chain_to_table = -1
            End If
            Form1.selfil_access_key = cbo_selfil_access_key.SelectedIndex + 1
            If Form1.selfil_access_key < 1 Then Form1.selfil_access_key = 1

            Dim sys_par_filename As String = Form1.data_path & Form1.rtn.sysparfile & Form1.rtn.z_ver & Form1.rtn.z_user
            ' Station blocks start at 200 * (lsn + 1): lsn 2 gives (100 + 50) * 4 = 600, so its
            ' first byte is at 601, since FilePut positions start at 1.
            Dim pos As Integer = (Form1.lsn * 50 + 50) * 4
            FileOpen(3, sys_par_filename, OpenMode.Binary)
            ' Fields are placed relative to the block: flag +1, sample rate +6, table number +21,
            ' chain +23, access key +49, finds +51, and the two 30-character values end to end at
            ' +53 and +83.
            FilePut(3, CByte(1), pos + 1)
            FilePut(3, Form1.selfil_sample_rate, pos + 6)
            FilePut(3, CShort(Form1.sl), pos + 21)
            FilePut(3, Form1.selfil_chain_to_table, pos + 23)
            FilePut(3, Form1.selfil_access_key, pos + 49)
            FilePut(3, Form1.selfil_nr_of_finds, pos + 51)
            FilePut(3, Form1.selfil_low_value, pos + 53, False)
            FilePut(3, Form1.selfil_high_value, pos + 83, False)
            FileClose(3)
            Form1.rtn.Put_Common_Block_File()

            Dim temp_exe As String = Form1.rtn.exe_format
            Dim prog As String = Form1.rtn.z_cbf_param(1)
            If Val(prog) <> 0 Then
                If prog = "201" Then prog = "200"
                Mid(temp_exe, 3, 3) = Mid(prog, 1, 3)
                ' The started program reads the selfil index, so it is left unlocked (as Quit
                ' leaves it) while that program runs, and this station's again when it returns.
                FileOpen(1, Form1.selfil_pathfile, OpenMode.Binary)
                FilePut(1, CByte(0), 1)
                FileClose(1)
                ' The third argument True makes Shell wait for the program to exit, so the lock
                ' byte is restored only after it returns.
                Shell(Form1.exe_path & temp_exe, AppWinStyle.NormalFocus, True)
                FileOpen(1, Form1.selfil_pathfile, OpenMode.Binary)
                FilePut(1, Form1.selfil_index_lock, 1)
                FileClose(1)
            End If
            Button_Quit_Click(sender, e)
        Catch ex As Exception
            ' Frees file number 3 when the failure came after FileOpen.
            FileClose(3)
            MsgBox("Button_Run_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
