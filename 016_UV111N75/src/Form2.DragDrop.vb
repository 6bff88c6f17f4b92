' Lets the user drag the text of any of the text boxes numbered 21 to 38 onto Panel1 and records
' where it landed. A mouse-down handler stores its box's field number in num_qd_current_field and
' starts a drag carrying the box's text. Panel1_DragEnter accepts only text data, and
' Panel1_DragDrop then writes the drop point, card type and item number into the ud_ arrays at
' that field number. It also sets the text of lbl_test_size and the shared label_location and
' box_location before calling Build_Box_And_Labels. The mouse-down must therefore run before the
' drop, or the drop would fill whichever field was stored last.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices


Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region " Variables and other things "
#End Region
#Region " Panel1_Textbox # "
    ''' <summary>
    ''' Each of the eighteen mouse-down handlers below works the same way and differs only in its
    ''' text box and the field number it stores.
    ''' </summary>
    Private Sub Panel1_Textbox21_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox21.MouseDown
        Try
            ' The field number must be set before DoDragDrop, because DoDragDrop does not return
            ' until the drag ends, so Panel1_DragDrop runs inside that call and reads this value.
            num_qd_current_field.Value = 21
            ' The source offers Copy or Move, but Panel1_DragEnter only ever sets Copy, so a drop
            ' onto Panel1 leaves the box's text in place.
            Panel1_Textbox21.DoDragDrop(Panel1_Textbox21.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            ' Any exception is shown in full in a message box rather than passed on, so a failed
            ' drag does not stop the form.
            MsgBox("Panel1_Textbox21_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox22_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox22.MouseDown
        Try
            num_qd_current_field.Value = 22
            Panel1_Textbox22.DoDragDrop(Panel1_Textbox22.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox22_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox23_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox23.MouseDown
        Try
            num_qd_current_field.Value = 23
            Panel1_Textbox23.DoDragDrop(Panel1_Textbox23.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox23_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox24_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox24.MouseDown
        Try
            num_qd_current_field.Value = 24
            Panel1_Textbox24.DoDragDrop(Panel1_Textbox24.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox24_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox25_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox25.MouseDown
        Try
            num_qd_current_field.Value = 25
            Panel1_Textbox25.DoDragDrop(Panel1_Textbox25.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox25_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox26_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox26.MouseDown
        Try
            num_qd_current_field.Value = 26
            Panel1_Textbox26.DoDragDrop(Panel1_Textbox26.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox26_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox27_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox27.MouseDown
        Try
            num_qd_current_field.Value = 27
            Panel1_Textbox27.DoDragDrop(Panel1_Textbox27.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox27_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox28_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox28.MouseDown
        Try
            num_qd_current_field.Value = 28
            Panel1_Textbox28.DoDragDrop(Panel1_Textbox28.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox28_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox29_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox29.MouseDown
        Try
            num_qd_current_field.Value = 29
            Panel1_Textbox29.DoDragDrop(Panel1_Textbox29.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox29_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox30_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox30.MouseDown
        Try
            num_qd_current_field.Value = 30
            Panel1_Textbox30.DoDragDrop(Panel1_Textbox30.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox30_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox31_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox31.MouseDown
        Try
            num_qd_current_field.Value = 31
            Panel1_Textbox31.DoDragDrop(Panel1_Textbox31.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox31_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox32_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox32.MouseDown
        Try
            num_qd_current_field.Value = 32
            Panel1_Textbox32.DoDragDrop(Panel1_Textbox32.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox32_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox33_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox33.MouseDown
        Try
            num_qd_current_field.Value = 33
            Panel1_Textbox33.DoDragDrop(Panel1_Textbox33.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox33_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox34_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox34.MouseDown
        Try
            num_qd_current_field.Value = 34
            Panel1_Textbox34.DoDragDrop(Panel1_Textbox34.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox34_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox35_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox35.MouseDown
        Try
            num_qd_current_field.Value = 35
            Panel1_Textbox35.DoDragDrop(Panel1_Textbox35.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox35_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox36_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox36.MouseDown
        Try
            num_qd_current_field.Value = 36
            Panel1_Textbox36.DoDragDrop(Panel1_Textbox36.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox36_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Panel1_Textbox37_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox37.MouseDown
        Try
            num_qd_current_field.Value = 37
            Panel1_Textbox37.DoDragDrop(Panel1_Textbox37.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox37_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Field 38 is the highest number any handler here assigns, so the arrays indexed by
    ''' num_qd_current_field must reach at least 38.
    ''' </summary>
    Private Sub Panel1_Textbox38_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1_Textbox38.MouseDown
        Try
            num_qd_current_field.Value = 38
            Panel1_Textbox38.DoDragDrop(Panel1_Textbox38.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            MsgBox("Panel1_Textbox38_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region
#Region " Panel1 DragDrop/Enter "
    ''' <summary>
    ''' Runs only for text drops, because Panel1_DragEnter sets the effect to None for any other
    ''' data.
    ''' </summary>
    Private Sub Panel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragDrop
        Dim blank_test As Integer
        Try
            ' Marks the form's data as changed on every drop, even if the field is dropped at the
            ' point it already had.
            something_changed = True
            ' e.X and e.Y are screen coordinates, so they are turned into Panel1 client
            ' coordinates before being stored or shown.
            current_location = Panel1.PointToClient(New Point(e.X, e.Y))

            label_location.X = current_location.X 'inserting points here was causing a problem because only one y value for both seems 
            label_location.Y = current_location.Y 'appropriate
            box_location.X = current_location.X
            box_location.Y = current_location.Y

            ' The drop point is stored at the slot of the field chosen by the last mouse-down,
            ' replacing any point saved for that field before.
            ud_location_x(num_qd_current_field.Value) = current_location.X
            ud_location_y(num_qd_current_field.Value) = current_location.Y

            ' Copies the same point into the two number controls so the user sees the stored
            ' coordinates.
            num_qd_x.Value = current_location.X
            num_qd_y.Value = current_location.Y

            ' hold_text keeps the whole dragged string, while the label text below keeps only the
            ' part after the first space.
            hold_text = e.Data.GetData(DataFormats.Text).ToString()
            ' InStr is 1-based and returns 0 when there is no space; for "12 Size" it returns 3.
            start_pos = InStr(e.Data.GetData(DataFormats.Text).ToString, " ")
            'figure out which part of the string is the test size so that the test size label can be adjusted as well
            'when text is dragged.
            If start_pos > 0 Then
                ' Steps past the space, so "12 Size" gives 4 and the label reads "Size".
                start_pos += 1
            Else
                ' With no space the label text starts at the first character, so the whole dragged
                ' string is used.
                start_pos = 1
            End If
            ' Mid with no length takes the rest of the string from start_pos.
            lbl_test_size.Text = Mid(e.Data.GetData(DataFormats.Text).ToString, start_pos)

            ' Moves the label left by its own width, taken after its new text is assigned, so the
            ' label sits to the left of the drop point while box_location stays on it.
            label_location.X = label_location.X - lbl_test_size.Width

            ' Stores the same substring given to lbl_test_size.
            hold_label_text = Mid(e.Data.GetData(DataFormats.Text).ToString, start_pos)

            'Create and layout the position of the label and the combo boxes.
            Build_Box_And_Labels()

            ' Only the first character of the chosen card type is kept, so "A something" stores
            ' "A".
            ud_card_type(num_qd_current_field.Value) = Mid(cbo_srch_card_type1.SelectedItem, 1, 1)
            ' The item number is taken as the text before the first space of the chosen item.
            blank_test = InStr(cbo_srch_item_nr1.SelectedItem, " ")
            If blank_test > 0 Then
                ' For "12 Widget" blank_test is 3, so the first 2 characters, "12", are stored.
                ud_item_nr(num_qd_current_field.Value) = Mid(cbo_srch_item_nr1.SelectedItem, 1, blank_test - 1)
            Else
                ' Without a space the whole selection is taken, so a selection of "12" stores
                ' 12.
                ud_item_nr(num_qd_current_field.Value) = Mid(cbo_srch_item_nr1.SelectedItem, 1)
            End If

            If num_qd_current_field.Value < 38 Then
            End If
        Catch ex As Exception
            ' Any failure in the drop is reported in full, and values already written before the
            ' failing step stay written.
            MsgBox("Panel1_DragDrop rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the effect shown while text is dragged over Panel1, and that effect decides whether a
    ''' drop can happen.
    ''' </summary>
    Private Sub Panel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragEnter
        Try
            ' Checks only that text is present, not which box it came from or what it holds.
            If e.Data.GetDataPresent(DataFormats.Text) Then
                ' Copy is one of the effects the text boxes offer, so the drop is allowed and
                ' Panel1_DragDrop will run.
                e.Effect = DragDropEffects.Copy
            Else
                ' None refuses the drop, so Panel1_DragDrop never sees non-text data.
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            MsgBox("Panel1_DragEnter rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region
End Class
