''' <summary>
''' Edits a calculation entry kept in Form2orig. On load it reads the current three-character
''' calculation code from Form2orig.ud_data and the start row and column, fills the combo from
''' Form2orig.univers_calc_data, and selects the entry for that code. Changes to the combo or the
''' numeric boxes are written back to Form2orig and set its something_changed flag. Done and Repeat
''' first run the selection check, which reports through Form2orig.flash_error. They then write a
''' new ud_data string and call Form2orig's done and insert routines, while choosing Yes on the
''' change-type buttons hands off to FormType.
''' </summary>
Public Class FormT
    ''' <summary>
    ''' Calculation code in effect, compared with the combo's prefix so that only a real change
    ''' marks Form2orig as changed.
    ''' </summary>
    Public ud_data_calculation As String
    Private Sub FormT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)

            ' ud_data has the layout "T-Calc NNN", with the code starting at character 8, so
            ' "T-Calc 005" gives "005".
            ud_data_calculation = Mid(My.Forms.Form2orig.ud_data, 8, 3)
            num_row.Value = CInt(My.Forms.Form2orig.ud_start_row)
            num_col.Value = CInt(My.Forms.Form2orig.ud_start_col)

            ' Must run after ud_data_calculation is set, because the fill uses that code to choose
            ' the selected index.
            Populate_cbo_srch_card_type(1)

            rb_change_type_no.Checked = True    'start off not wanting to change formatting 

        Catch ex As Exception
            MsgBox("FormT_Load rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub cbo_srch_card_type1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_calculation.SelectedValueChanged
        Try
            cbo_calculation.BackColor = Color.White

            ' The text before the first space is the three-digit code, so picking the code already
            ' stored leaves something_changed untouched.
            If Mid(cbo_calculation.SelectedItem.ToString, 1, InStr(cbo_calculation.SelectedItem.ToString, " ") - 1) = ud_data_calculation Then Exit Sub

            ud_data_calculation = Mid(cbo_calculation.SelectedItem.ToString, 1, InStr(cbo_calculation.SelectedItem.ToString, " ") - 1)

            My.Forms.Form2orig.something_changed = True
        Catch ex As Exception
            MsgBox("cbo_srch_card_type1_SelectedValueChanged rtn failed: " + ex.ToString)
        End Try
    End Sub
    Sub Populate_cbo_srch_card_type(ByVal which_one)
        Try
            Dim x As Integer

            If which_one = 1 Then
                cbo_calculation.BeginUpdate()
                cbo_calculation.Items.Clear()
                cbo_calculation.EndUpdate()

                cbo_calculation.BeginUpdate()

                ' Records are numbered from 1 up to the count kept on Form1.
                For x = 1 To My.Forms.Form1.univers_index_max_calc_rcds

                    ' Each item is the character code of the record's first character, padded to
                    ' three digits, followed by characters 2 to 11 and 12 to 25, each separated by
                    ' a space.
                    cbo_calculation.Items.Add(Format(Asc(Mid(My.Forms.Form2orig.univers_calc_data(x), 1, 1)), "000") _
                    + " " + Mid(My.Forms.Form2orig.univers_calc_data(x), 2, 10) _
                    + " " + Mid(My.Forms.Form2orig.univers_calc_data(x), 12, 14))
                Next x

                cbo_calculation.EndUpdate()

                ' List position is taken as the code minus one, so "005" selects index 4, and a
                ' code outside the list raises an error that the handler below reports.
                cbo_calculation.SelectedIndex = CDbl(ud_data_calculation) - 1
            End If

        Catch ex As Exception
            MsgBox("Populate_cbo_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click
        Try
            Dim save_ud As Integer
            Dim new_ud_data As String

            ' ud is saved here and put back after Process_Done_Logic, so the list selection and
            ' the insert use the row this dialog started on.
            save_ud = My.Forms.Form2orig.ud

            chk_for_unchecked_srch_fields()
            If My.Forms.Form2orig.flash_error Then Exit Sub

            ' The first three characters of the selected item are its code, so "005 ..." becomes
            ' "T-Calc 005", the same layout that is read on load.
            new_ud_data = "T-Calc " & Mid(CStr(cbo_calculation.SelectedItem), 1, 3)

            My.Forms.Form2orig.ud_data = new_ud_data

            My.Forms.Form2orig.Process_Done_Logic() 'set up for insert

            My.Forms.Form2orig.ud = save_ud

            ' ud counts from 1, while ListBox indexes count from 0.
            My.Forms.Form2orig.ListBox1.SelectedIndex = My.Forms.Form2orig.ud - 1

            ' The done logic records this entry and the insert logic then sets up a new one at the
            ' same row, which leaves the dialog open for the next entry.
            My.Forms.Form2orig.Process_Insert_Logic()

            num_row.Focus()


        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Try
            Dim new_ud_data As String

            chk_for_unchecked_srch_fields()
            If My.Forms.Form2orig.flash_error Then Exit Sub

            new_ud_data = "T-Calc " & Mid(CStr(cbo_calculation.SelectedItem), 1, 3)

            My.Forms.Form2orig.ud_data = new_ud_data
            My.Forms.Form2orig.Process_Done_Logic()

            ' Unlike Repeat, Done closes the dialog once the entry has been recorded.
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
    Sub chk_for_unchecked_srch_fields()
        ' Records the first failed check so that the matching control gets focus, and at present
        ' the calculation combo is the only check.
        Dim which_error As Integer = 0

        Try
            ' The flag is cleared first so an earlier failure cannot block this attempt, since
            ' callers read it as soon as this returns.
            My.Forms.Form2orig.flash_error = False

            If cbo_calculation.SelectedItem = Nothing Then
                cbo_calculation.BackColor = Color.Red
                My.Forms.Form2orig.flash_error = True
                If which_error = 0 Then which_error = 1
            End If

            If My.Forms.Form2orig.flash_error Then
                MsgBox("Must select a calculation" & vbCr & "option before proceeding", MsgBoxStyle.Exclamation)
                Select Case which_error
                    Case 1 : cbo_calculation.Focus()
                End Select
            End If

        Catch ex As Exception
            MsgBox("chk_for_unchecked_srch_fields rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked Then
                ' Shown modally, so which_type is read only after FormType closes.
                FormType.ShowDialog()
                ' A type of "T" keeps this dialog open and unchecks Yes. Any other type closes it.
                If My.Forms.Form2orig.which_type = "T" Then
                    rb_change_type_yes.Checked = False
                    Exit Sub
                End If

                Me.Close()
            End If

        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave
        Try
            If num_row.Value = CInt(My.Forms.Form2orig.ud_start_row) Then Exit Sub

            ' Stored as a 16-bit integer, and the dirty flag is set only when the value differs.
            My.Forms.Form2orig.ud_start_row = Convert.ToInt16(num_row.Value)

            My.Forms.Form2orig.something_changed = True

        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " + ex.ToString)
        End Try
    End Sub
    Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave
        Try
            If num_col.Value = CInt(My.Forms.Form2orig.ud_start_col) Then Exit Sub

            ' Same handling as the row box, applied to the start column.
            My.Forms.Form2orig.ud_start_col = Convert.ToInt16(num_col.Value)

            My.Forms.Form2orig.something_changed = True

        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
