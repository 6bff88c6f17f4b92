Option Strict Off
Option Explicit On

Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up a run for table Form1.ul: the target file U155Nnnn, the table's factors (through
    ''' Form2) and the station's current selfil from U011NS with its key, range and find count.
    ''' </summary>
    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(0, 0)
            hold_ud = Form1.ul
            ' The file id is m155dat followed by the table number in three digits, so table 7
            ' gives m155dat & "007", and the path adds that id to data_path.
            univers_generate_file_id = Form1.rtn.m155dat & Format(hold_ud, "000")
            univers_generate_pathfile = Form1.data_path & univers_generate_file_id

            Form1.Validate_Using_Cards()
            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil)
            ' Only a chained selfil number from 1 to 999 is read. Any other value gives a chain
            ' line of 305 zero characters.
            If Form1.u011_chain_selfil > 0 And Form1.u011_chain_selfil < 1000 Then
                temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)
            Else
                temp_chain_selfil_line = StrDup(305, Chr(0))
            End If
            ' Mid assignment overwrites fixed positions in place: key number at 43-44, low value
            ' at 45-74, high value at 75-104 and find count at 301-302. A value shorter than its
            ' slot replaces only that many characters, and the rest of the slot keeps its old
            ' contents.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr)
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr)

            ' Form2.ud is set before Update_UD_Items_From_Table so that the call works on this
            ' table. The dropdown and text routines below read the Form2 values it leaves.
            Form2.ud = hold_ud
            Form2.Update_UD_Items_From_Table()
            For i As Integer = 1 To 5
                Populate_cb_srch_card_type(i)
                Populate_cb_srch_item_nr(i)
            Next
            Populate_txt_fields()
            ' A static set of 0 leaves the control at whatever value it already holds.
            If Form2.ud_static_set > 0 Then num_static_set.Value = Form2.ud_static_set
            ' This reads temp_selfil_line, so it must run after the patches above.
            Populate_Selfil_Info()
            ' Selfil 12, for example, gives "Selfil Selection = 012 " followed by the first 40
            ' characters of the line after WipeOut and RTrim.
            gb_selfil_selection.Text = "Selfil Selection = " & Format(Form1.u011_current_selfil, "000 ") & RTrim(Form1.rtn.WipeOut(Mid(temp_selfil_line, 1, 40)))
            gb_report_generator_selection.Text = "Static Index Factors Selection = " & Format(hold_ud, "000 ") & RTrim(Form1.rtn.WipeOut(Mid(Form1.univers_index_line(hold_ud), 1, 39)))
        Catch ex As Exception
            MsgBox("Form5_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the selfil group from temp_selfil_line and the u011 values. The call to
    ''' Populate_lb_selfil_srch_criteria copies the five search blocks into the Form1 arrays that
    ''' the list box loop reads.
    ''' </summary>
    Public Sub Populate_Selfil_Info()
        Try
            ' Every box is cleared first, so a code missing from the line leaves its box
            ' unchecked.
            For Each ct As CheckBox In New CheckBox() {cb_ct1, cb_ct2, cb_ct3, cb_ct4, cb_ct5, cb_ct6, cb_ct7, cb_ct8, cb_ct9}
                ct.Checked = False
            Next
            ' Characters 105-109 hold up to five card type codes; 123 the card number, 0 for all.
            For i As Integer = 105 To 109
                Dim ct As Integer = Asc(Mid(temp_selfil_line, i, 1))
                ' Codes outside 1-9, such as 0 for an unused slot, are skipped. Code 4 checks the
                ' box named "cb_ct4" inside gb_ct.
                If ct >= 1 And ct <= 9 Then CType(gb_ct.Controls("cb_ct" & ct), CheckBox).Checked = True
            Next
            If Asc(Mid(temp_selfil_line, 123, 1)) = 0 Then rb_cn_all.Checked = True Else rb_cn_select.Checked = True
            txt_selfil_access_key.Text = Format(Form1.u011_key_nr, "0")
            ' A leading zero byte is shown as "Low Value", and a leading byte of 255 as "High
            ' Value".
            If Mid(Form1.u011_low_value, 1, 1) = Chr(0) Then
                txt_selfil_low_value.Text = "Low Value"
            Else
                txt_selfil_low_value.Text = RTrim(Form1.rtn.WipeOut(Form1.u011_low_value))
            End If
            If Mid(Form1.u011_high_value, 1, 1) = Chr(255) Then
                txt_selfil_high_value.Text = "High Value"
            Else
                txt_selfil_high_value.Text = RTrim(Form1.rtn.WipeOut(Form1.u011_high_value))
            End If
            If Form1.u011_find_nr = 0 Then txt_selfil_nr_of_finds.Text = "All" Else txt_selfil_nr_of_finds.Text = Form1.u011_find_nr

            Populate_lb_selfil_srch_criteria()
            ListBox2.Items.Clear()
            ' The list stops at the first block whose card type is 0. If the first block is
            ' already 0, it shows only the single line "Retreive All".
            For i As Integer = 0 To 4
                If Form1.selfil_srch_card_type(i) = 0 Then
                    If i = 0 Then ListBox2.Items.Add("Retreive All")
                    Exit For
                End If
                ' Card type and item number are 1-based, hence the -1 on each index. Choose is
                ' 1-based, so condition 3 gives ">  ". Only the low three bits of the relation are
                ' used: 0 gives End, 1 And, 2 Or, and 3 to 7 give blank.
                ListBox2.Items.Add(Format(Form1.selfil_srch_card_type(i), "0") & " " & Form1.nc_card_name(Form1.selfil_srch_card_type(i) - 1) & "  " & _
                    Format(Form1.selfil_srch_item_nr(i), "000") & " " & Form1.nf_name(Form1.selfil_srch_card_type(i) - 1, Form1.selfil_srch_item_nr(i) - 1) & "  " & _
                    Choose(Form1.selfil_srch_condition(i) + 1, "   ", "=  ", "<> ", ">  ", "<  ", ">= ", "<= ") & Form1.rtn.WipeOut(Form1.selfil_srch_string(i)) & " " & _
                    Choose((Form1.selfil_srch_relation(i) And 7) + 1, "End", "And", "Or ", "", "", "", "", ""))
            Next
        Catch ex As Exception
            MsgBox("Populate_Selfil_Info rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Try
            Process_Start_Button()
        Catch ex As Exception
            MsgBox("Button_Start_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A right click starts the run just as a normal click does.
    ''' </summary>
    Private Sub Button_Start_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Start.MouseDown
        Try
            If e.Button = MouseButtons.Right Then Process_Start_Button()
        Catch ex As Exception
            MsgBox("Button_Start_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try
            ' Form1 is shown and activated before this form is hidden and closed, so a window
            ' stays visible.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub ListBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        ' required for simulated read-only listbox
        ListBox2.SelectedItem = Nothing
    End Sub

End Class
