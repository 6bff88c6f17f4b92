Option Explicit On
Public Class FormS
    ''' <summary>
    ''' Holds the two-character line-number text. Load reads it from Form2orig.ud_data, the Leave
    ''' handler replaces it when the number changes, and Repeat and Done both rebuild ud_data from
    ''' it.
    ''' </summary>
    Public ud_data_sketch_line As String

    Private Sub FormS_Load(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles MyBase.Load
        Try
            Me.SetDesktopLocation(59, 385)
            ' Characters 8–9 hold the two-digit line number after the 7-character "Line-# "
            ' prefix, e.g. "Line-# 05 " gives "05".
            ud_data_sketch_line = Mid(Form2orig.ud_data, 8, 2)
            ' A value outside 1–28 raises an exception, and the Catch then skips the row and
            ' column setup.
            num_sketch_line.Value = Val(ud_data_sketch_line)
            ' With "No" checked at start, the Yes handler's dialog opens only once the user picks
            ' Yes.
            rb_change_type_no.Checked = True
            ' The Leave handlers compare against these starting values, so just tabbing through
            ' the fields marks nothing as changed.
            num_row.Value = Form2orig.ud_start_row
            num_col.Value = Form2orig.ud_start_col
        Catch ex As Exception
            MsgBox("FormS_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_sketch_line_Leave(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles num_sketch_line.Leave
        Try
            ' An unchanged number leaves something_changed alone. Only a different value is stored
            ' and flagged.
            If num_sketch_line.Value = Val(ud_data_sketch_line) Then
                Exit Sub
            Else
                ' The "00" format keeps the field two characters wide: 5 becomes "05".
                ud_data_sketch_line = Format(num_sketch_line.Value, "00")
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("num_sketch_line_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Repeat_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles Button_Repeat.Click
        Try
            Dim ux As Integer
            ' ux keeps ud across Process_Done_Logic, so the selection and insert below use this
            ' entry's position and not whatever ud holds afterwards.
            ux = Form2orig.ud
            ' RSet right-aligns the text in two characters, so "5" becomes " 5". "05" gives
            ' "Line-# 05 " followed by a Chr(0) character.
            Form2orig.ud_data = "Line-# " & RSet(ud_data_sketch_line, 2) & " " & Chr(&H0)
            Form2orig.Process_Done_Logic()
            Form2orig.ud = ux
            ' ud counts from 1 and SelectedIndex from 0, so ud = 1 selects the first item.
            Form2orig.ListBox1.SelectedIndex = Form2orig.ud - 1
            Form2orig.Process_Insert_Logic()
            ' Focus returns to the row field after the insert, ready for the next entry's start
            ' row.
            num_row.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles Button_Done.Click
        Try
            ' Done builds the same entry as Repeat but neither restores ud nor inserts.
            Form2orig.ud_data = "Line-# " & RSet(ud_data_sketch_line, 2) & " " & Chr(&H0)
            Form2orig.Process_Done_Logic()
            ' If Process_Done_Logic throws, the Catch shows the message and this form stays open.
            Me.Close()
        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub rb_change_type_yes_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles rb_change_type_yes.CheckedChanged
        Try
            If rb_change_type_yes.Checked = True Then
                ' ShowDialog blocks until FormType closes, so which_type is read only after the
                ' user's choice there.
                FormType.ShowDialog()
                ' "S" unchecks Yes and keeps this dialog open. Any other value closes it.
                If Form2orig.which_type = "S" Then
                    ' Unchecking raises CheckedChanged again, but Checked is then False, so the If
                    ' is skipped and no second dialog opens.
                    rb_change_type_yes.Checked = False
                    Exit Sub
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox("rb_change_type_yes_CheckedChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_row_Leave(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles num_row.Leave
        Try
            If num_row.Value = Form2orig.ud_start_row Then
                Exit Sub
            Else
                ' The new row goes straight into Form2orig's shared start row rather than a copy
                ' on this form, and something_changed records the edit.
                Form2orig.ud_start_row = num_row.Value
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("num_row_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_col_Leave(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles num_col.Leave
        Try
            ' Same rule as the row field. An equal column is ignored, and only a new value is
            ' written to Form2orig and flagged.
            If num_col.Value = Form2orig.ud_start_col Then
                Exit Sub
            Else
                Form2orig.ud_start_col = num_col.Value
                Form2orig.something_changed = True
            End If
        Catch ex As Exception
            MsgBox("num_col_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
