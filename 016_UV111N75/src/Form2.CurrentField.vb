' Lets the user pick one of the numbered fields with num_qd_current_field, then loads that field's
' card type, item number, range limits and x/y position from the shared ud_ arrays into the
' editing controls, and turns its matching panel textbox white. Leaving either range box writes
' the edited text back to the arrays and sets something_changed. Key and mouse events on the x/y
' controls call Prepare_Move and then Move_Box_And_Labels. Prepare_Move relies on the shared index
' ud, which the field selector sets, already pointing at the current field, and it fills the
' shared location and label fields before Move_Box_And_Labels runs.
Option Explicit On

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While doing_populate is set, the handler returns at once, so setting num_qd_current_field
    ''' during population loads nothing here.
    ''' </summary>
    Private Sub num_qd_current_field_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_qd_current_field.ValueChanged
        Try
            If doing_populate Then
                Exit Sub
            End If
            ' ud is shared form state, and Prepare_Move later reads it without re-reading the
            ' selector.
            ud = num_qd_current_field.Value
            ' Colors are reset before the unused-field check, so choosing a field with card type 0
            ' leaves no box highlighted from the previous choice; the range boxes show that field's
            ' stored values and the position controls keep the previous field's values.
            Call Reset_Panel_Textbox_Color()
            'set colors of this one and populate range stuff
            If ud_card_type(ud) = 0 Then
                ' A card type of 0 marks a field with nothing to load beyond its ranges. The
                ' combos and position controls are left untouched, and no box is highlighted.
                txt_range_high.Text = ud_range_high(ud)
                txt_range_low.Text = ud_range_low(ud)
                Exit Sub
            End If
            ' Card types and item numbers are stored 1-based, while SelectedIndex is 0-based. For
            ' example, card type 2 with item 5 selects index 1 and index 4.
            cbo_srch_card_type1.SelectedIndex = ud_card_type(ud) - 1
            cbo_srch_item_nr1.SelectedIndex = ud_item_nr(ud) - 1
            txt_range_high.Text = ud_range_high(ud)
            txt_range_low.Text = ud_range_low(ud)
            ' Setting Value raises ValueChanged, whose handler is empty, so loading a field
            ' neither runs Prepare_Move nor sets something_changed. A stored value outside the
            ' control's Minimum or Maximum throws, and the Catch below reports it.
            num_qd_x.Value = ud_location_x(ud)
            num_qd_y.Value = ud_location_y(ud)

            ' Each of the values 1 to 38 has its own textbox. Any other ud leaves every box at the
            ' default color set by the reset above.
            Select Case ud
                Case 1
                    Panel1_Textbox1.BackColor = Color.White
                Case 2
                    Panel1_Textbox2.BackColor = Color.White
                Case 3
                    Panel1_Textbox3.BackColor = Color.White
                Case 4
                    Panel1_Textbox4.BackColor = Color.White
                Case 5
                    Panel1_Textbox5.BackColor = Color.White
                Case 6
                    Panel1_Textbox6.BackColor = Color.White
                Case 7
                    Panel1_Textbox7.BackColor = Color.White
                Case 8
                    Panel1_Textbox8.BackColor = Color.White
                Case 9
                    Panel1_Textbox9.BackColor = Color.White
                Case 10
                    Panel1_Textbox10.BackColor = Color.White
                Case 11
                    Panel1_Textbox11.BackColor = Color.White
                Case 12
                    Panel1_Textbox12.BackColor = Color.White
                Case 13
                    Panel1_Textbox13.BackColor = Color.White
                Case 14
                    Panel1_Textbox14.BackColor = Color.White
                Case 15
                    Panel1_Textbox15.BackColor = Color.White
                Case 16
                    Panel1_Textbox16.BackColor = Color.White
                Case 17
                    Panel1_Textbox17.BackColor = Color.White
                Case 18
                    Panel1_Textbox18.BackColor = Color.White
                Case 19
                    Panel1_Textbox19.BackColor = Color.White
                Case 20
                    Panel1_Textbox20.BackColor = Color.White
                Case 21
                    Panel1_Textbox21.BackColor = Color.White
                Case 22
                    Panel1_Textbox22.BackColor = Color.White
                Case 23
                    Panel1_Textbox23.BackColor = Color.White
                Case 24
                    Panel1_Textbox24.BackColor = Color.White
                Case 25
                    Panel1_Textbox25.BackColor = Color.White
                Case 26
                    Panel1_Textbox26.BackColor = Color.White
                Case 27
                    Panel1_Textbox27.BackColor = Color.White
                Case 28
                    Panel1_Textbox28.BackColor = Color.White
                Case 29
                    Panel1_Textbox29.BackColor = Color.White
                Case 30
                    Panel1_Textbox30.BackColor = Color.White
                Case 31
                    Panel1_Textbox31.BackColor = Color.White
                Case 32
                    Panel1_Textbox32.BackColor = Color.White
                Case 33
                    Panel1_Textbox33.BackColor = Color.White
                Case 34
                    Panel1_Textbox34.BackColor = Color.White
                Case 35
                    Panel1_Textbox35.BackColor = Color.White
                Case 36
                    Panel1_Textbox36.BackColor = Color.White
                Case 37
                    Panel1_Textbox37.BackColor = Color.White
                Case 38
                    Panel1_Textbox38.BackColor = Color.White
            End Select

        Catch ex As Exception
            ' Any failure is shown with its full exception text and the handler stops, so the
            ' controls may be left partly loaded.
            MsgBox("num_qd_current_field_ValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Commits an edit of the upper range when focus leaves the box.
    ''' </summary>
    Private Sub txt_range_high_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_range_high.Leave
        Try
            ' ud is re-read from the selector so the edit is stored against the field currently
            ' shown.
            ud = num_qd_current_field.Value

            ' Only trailing spaces are ignored. "10 " against "10" counts as unchanged, so nothing
            ' is stored and something_changed stays as it was, but " 10" against "10" counts as a
            ' change.
            If RTrim(txt_range_high.Text) = RTrim(ud_range_high(ud)) Then
                Exit Sub
            End If
            ' The raw text is stored with no numeric check.
            ud_range_high(ud) = txt_range_high.Text
            something_changed = True

        Catch ex As Exception
            MsgBox("txt_range_high_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same commit logic as the upper range, applied to the lower range.
    ''' </summary>
    Private Sub txt_range_low_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_range_low.Leave
        Try
            ud = num_qd_current_field.Value

            If RTrim(txt_range_low.Text) = RTrim(ud_range_low(ud)) Then
                Exit Sub
            End If
            ud_range_low(ud) = txt_range_low.Text
            something_changed = True

        Catch ex As Exception
            MsgBox("txt_range_low_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Puts all 38 panel textboxes back to default_textbox_color. The field handler calls it before
    ''' whitening one box, so at most one box stays highlighted.
    ''' </summary>
    Public Sub Reset_Panel_Textbox_Color()
        Try
            Panel1_Textbox1.BackColor = default_textbox_color
            Panel1_Textbox2.BackColor = default_textbox_color
            Panel1_Textbox3.BackColor = default_textbox_color
            Panel1_Textbox4.BackColor = default_textbox_color
            Panel1_Textbox5.BackColor = default_textbox_color
            Panel1_Textbox6.BackColor = default_textbox_color
            Panel1_Textbox7.BackColor = default_textbox_color
            Panel1_Textbox8.BackColor = default_textbox_color
            Panel1_Textbox9.BackColor = default_textbox_color
            Panel1_Textbox10.BackColor = default_textbox_color
            Panel1_Textbox11.BackColor = default_textbox_color
            Panel1_Textbox12.BackColor = default_textbox_color
            Panel1_Textbox13.BackColor = default_textbox_color
            Panel1_Textbox14.BackColor = default_textbox_color
            Panel1_Textbox15.BackColor = default_textbox_color
            Panel1_Textbox16.BackColor = default_textbox_color
            Panel1_Textbox17.BackColor = default_textbox_color
            Panel1_Textbox18.BackColor = default_textbox_color
            Panel1_Textbox19.BackColor = default_textbox_color
            Panel1_Textbox20.BackColor = default_textbox_color
            Panel1_Textbox21.BackColor = default_textbox_color
            Panel1_Textbox22.BackColor = default_textbox_color
            Panel1_Textbox23.BackColor = default_textbox_color
            Panel1_Textbox24.BackColor = default_textbox_color
            Panel1_Textbox25.BackColor = default_textbox_color
            Panel1_Textbox26.BackColor = default_textbox_color
            Panel1_Textbox27.BackColor = default_textbox_color
            Panel1_Textbox28.BackColor = default_textbox_color
            Panel1_Textbox29.BackColor = default_textbox_color
            Panel1_Textbox30.BackColor = default_textbox_color
            Panel1_Textbox31.BackColor = default_textbox_color
            Panel1_Textbox32.BackColor = default_textbox_color
            Panel1_Textbox33.BackColor = default_textbox_color
            Panel1_Textbox34.BackColor = default_textbox_color
            Panel1_Textbox35.BackColor = default_textbox_color
            Panel1_Textbox36.BackColor = default_textbox_color
            Panel1_Textbox37.BackColor = default_textbox_color
            Panel1_Textbox38.BackColor = default_textbox_color

        Catch ex As Exception
            MsgBox("Reset_Panel_Textbox_Color rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Both x and y ValueChanged handlers are empty. Moves follow key and mouse events instead, so
    ''' assigning Value from code does not move anything.
    ''' </summary>
    Private Sub num_qd_x_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_qd_x.ValueChanged
        Try

        Catch ex As Exception
            MsgBox("num_qd_x_ValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_qd_y_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_qd_y.ValueChanged
        Try

        Catch ex As Exception
            MsgBox("num_qd_y_ValueChanged rtn failed: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' KeyDown and KeyUp both run the move, so one key press calls Prepare_Move and
    ''' Move_Box_And_Labels twice with whatever Value holds at each moment.
    ''' </summary>
    Private Sub num_qd_x_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles num_qd_x.KeyUp
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_x_KeyUp rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub num_qd_x_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles num_qd_x.KeyDown
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_x_KeyDown rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Clicks on the spin buttons are caught by MouseDown and MouseUp, and each runs the same two
    ''' calls as the key handlers.
    ''' </summary>
    Private Sub num_qd_x_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles num_qd_x.MouseUp
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_x_MouseUp rtn failed: " & ex.ToString)
        End Try

    End Sub
    Private Sub num_qd_x_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles num_qd_x.MouseDown
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_x_MouseDown rtn failed: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' The y control repeats the x control's key handling.
    ''' </summary>
    Private Sub num_qd_y_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles num_qd_y.KeyDown
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_y_KeyDown rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub num_qd_y_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles num_qd_y.KeyUp
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_y_KeyUp rtn failed: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The y control repeats the x control's mouse handling.
    ''' </summary>
    Private Sub num_qd_y_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles num_qd_y.MouseDown
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_y_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub num_qd_y_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles num_qd_y.MouseUp
        Try
            Prepare_Move()
            Move_Box_And_Labels()
        Catch ex As Exception
            MsgBox("num_qd_y_MouseUp rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills box_location, label_location and hold_label_text for the field at ud, and saves the
    ''' box position to ud_location_x and ud_location_y. Callers run it before Move_Box_And_Labels,
    ''' which is called right after it.
    ''' </summary>
    Public Sub Prepare_Move()
        Try
            ' A field with card type 0 records nothing and leaves something_changed untouched.
            If ud_card_type(ud) = 0 Then
                Exit Sub
            End If
            ' This flag is set on every key or mouse event, even when the position value did not
            ' change.
            something_changed = True
            box_location.X = num_qd_x.Value
            box_location.Y = num_qd_y.Value
            label_location.X = num_qd_x.Value
            label_location.Y = num_qd_y.Value
            ' The text is the item number formatted with "##0" (7 gives "7"), then a space, then
            ' the name from Form1.nf_name. That name is indexed 0-based by card type and item
            ' number, passed through Form1.rtn.WipeOut, and right-trimmed.
            hold_text = Format(ud_item_nr(ud), "##0") & " " & RTrim(Form1.rtn.WipeOut(Form1.nf_name(ud_card_type(ud) - 1, ud_item_nr(ud) - 1)))
            ' This finds the first space, which follows the item number. For example, "7 TOTAL"
            ' gives InStr 2, so start_pos is 3 and Mid returns "TOTAL", and the label shows the
            ' name without the number.
            start_pos = InStr(hold_text, " ")
            If start_pos > 0 Then
                start_pos = start_pos + 1
            Else
                start_pos = 1
            End If
            ' Because lbl_test_size autosizes, its Width after this assignment is the rendered
            ' width of the name text.
            lbl_test_size.Text = Mid(hold_text, start_pos) 'lbl_test_size has autosize set to true
            ' This places the label so its right edge meets the box's left edge at the same Y. For
            ' example, box X 200 with width 60 gives label X 140.
            label_location.X = label_location.X - lbl_test_size.Width
            hold_label_text = Mid(hold_text, start_pos)
            ' Only the box position is stored, and the label position is recomputed from it on
            ' each move.
            ud_location_x(ud) = box_location.X
            ud_location_y(ud) = box_location.Y
        Catch ex As Exception
            ' On failure, such as an index outside nf_name, the fields assigned before that point
            ' keep their new values.
            MsgBox("Prepare_Move rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
