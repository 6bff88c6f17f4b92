''' <summary>
''' Edits an ADD record held in Form2orig.ud_data. On load it reads the two-digit line number from
''' characters 5-6 and the one-digit level from character 7 into numeric controls, and copies the
''' start row and column. Each Leave handler ignores an unchanged value; otherwise it stores the new
''' value and sets Form2orig.something_changed. Repeat and Done rebuild ud_data as "ADD-" plus line
''' and level and call Form2orig.Process_Done_Logic. Repeat then reselects the same entry and starts
''' another insert, while Done closes the form.
''' </summary>
Public Class FormA

  Public ud_data_addition_line As String
  Public ud_data_addition_level As String

  Private Sub FormA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Try

      Me.SetDesktopLocation(59, 385)

      ' For ud_data "ADD-053", characters 5-6 give "05" and the control shows 5.
      ud_data_addition_line = Mid(Form2orig.ud_data, 5, 2)

      num_addition_line.Value = Val(ud_data_addition_line)
      ud_data_addition_level = Mid(Form2orig.ud_data, 7, 1)

      num_addition_level.Value = Val(ud_data_addition_level)

      rb_change_type_no.Checked = True

      num_row.Value = Form2orig.ud_start_row
      num_col.Value = Form2orig.ud_start_col

    Catch ex As Exception
      MsgBox("FormA_Load rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub num_addition_line_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_addition_line.Leave

    Try

      ' Comparing as numbers means a control value of 5 against stored "05" is not counted as a
      ' change.
      If num_addition_line.Value = Val(ud_data_addition_line) Then
        Exit Sub
      End If

      ' Zero padding keeps two characters, so 7 becomes "07" and the rebuilt record starts
      ' "ADD-07".
      ud_data_addition_line = Format(num_addition_line.Value, "00")

      Form2orig.something_changed = True

    Catch ex As Exception
      MsgBox("num_addition_line_Leave rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub num_addition_level_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_addition_level.Leave

    Try
      If num_addition_level.Value = Val(ud_data_addition_level) Then
        Exit Sub
      End If

      ud_data_addition_level = Format(num_addition_level.Value, "0")

      Form2orig.something_changed = True

    Catch ex As Exception
      MsgBox("num_addition_level_Leave rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub Button_Repeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat.Click

    Dim ud_safe As Integer
    Try

      ' Process_Done_Logic resets ud, so the current entry is saved here and put back afterwards.
      ud_safe = Form2orig.ud

      ' RSet makes the line exactly two characters and only the first level character is kept, so
      ' the level lands at character 7 where FormA_Load reads it.
      Form2orig.ud_data = "ADD-" & RSet(ud_data_addition_line, 2) & Mid(ud_data_addition_level, 1, 1)

      Form2orig.Process_Done_Logic()

      'reset current values after process_done_logic rtn has reset values
      Form2orig.ud = ud_safe

      ' ud counts from 1 and the list index from 0, so entry 3 selects index 2.
      Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1

      Form2orig.Process_Insert_Logic()

      num_row.Focus()

    Catch ex As Exception
      MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click

    Try

      Form2orig.ud_data = "ADD-" & RSet(ud_data_addition_line, 2) & Mid(ud_data_addition_level, 1, 1)

      Form2orig.Process_Done_Logic()

      Me.Close()

    Catch ex As Exception
      MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_change_type_yes.CheckedChanged

    Try
      If rb_change_type_yes.Checked = True Then

        ' FormType sets Form2orig.which_type; "A" means the type was kept, so the choice is undone
        ' and this form stays open, otherwise it closes.
        FormType.ShowDialog()

        If Form2orig.which_type = "A" Then
          'change of mind by user in other form
          rb_change_type_yes.Checked = False
          Exit Sub
        End If

        Me.Close()

      End If

    Catch ex As Exception
      MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub num_row_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_row.Leave

    Try

      If num_row.Value = Form2orig.ud_start_row Then
        Exit Sub
      End If

      ' Row and column go straight to Form2orig, while line and level only reach ud_data when
      ' Repeat or Done runs.
      Form2orig.ud_start_row = num_row.Value

      Form2orig.something_changed = True

    Catch ex As Exception
      MsgBox("num_row_Leave rtn failed: " & ex.ToString)
    End Try
  End Sub

  Private Sub num_col_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_col.Leave

    Try

      If num_col.Value = Form2orig.ud_start_col Then
        Exit Sub
      End If

      Form2orig.ud_start_col = num_col.Value

      Form2orig.something_changed = True

    Catch ex As Exception
      MsgBox("num_col_Leave rtn failed: " & ex.ToString)
    End Try
  End Sub

End Class
