' Places one read-only text box and its label onto Panel1, choosing the pair by the number in
' num_qd_current_field.Value, which selects one of 38 numbered Panel1_TextboxN and Panel1_LabelN
' pairs. Build_Box_And_Labels takes no parameters and reads its inputs from form fields: hold_text
' fills the box, hold_label_text fills the label, and box_location and label_location place them,
' so those fields must hold the wanted values before each call. Every pair is set up the same way,
' but only the first five cases also record the box's back color in default_textbox_color. Any
' exception is caught and shown in a message box, not passed to the caller.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    'these variables act like global variables that get passed from form1
    '--------------------------------------------

    Public Sub Build_Box_And_Labels()


        ' The whole build runs inside this Try, so a failure part-way through a case, for example
        ' after the box has been added but before its label is, leaves that partial state on
        ' Panel1 and continues in the Catch block.
        Try


            ' The field number picks exactly one case. There is no Case Else, so a value that
            ' matches none of 1 to 38, such as 0 or 39, runs nothing, and the method returns with
            ' Panel1 and every field unchanged.
            Select Case num_qd_current_field.Value
                ' Example: with the field number at 1, Panel1_Textbox1 and Panel1_Label1 are added
                ' to Panel1, the box shows hold_text at box_location, and the label shows
                ' hold_label_text at label_location. No other pair is touched.
                Case 1
                    Panel1.Controls.Add(Panel1_Textbox1)
                    ' AllowDrop lets this box raise drag-and-drop events, while ReadOnly stops the
                    ' user from typing into it, so its contents change only through code, such as
                    ' the Text assignment that follows.
                    Panel1_Textbox1.AllowDrop = True
                    Panel1_Textbox1.ReadOnly = True
                    ' The color is read after ReadOnly is set to True, so default_textbox_color
                    ' holds the back color the box has in its read-only state, not the color it
                    ' had before this call.
                    default_textbox_color = Panel1_Textbox1.BackColor
                    Panel1_Textbox1.Text = hold_text

                    ' The label is added after the box, so an exception thrown between the two Add
                    ' calls would leave the box on Panel1 without its label.
                    Panel1.Controls.Add(Panel1_Label1)
                    ' The label width is fixed at 110 in every case, so its width is the same
                    ' whichever field number is chosen.
                    Panel1_Label1.Width = 110

                    Panel1_Label1.Text = hold_label_text

                    ' Every case uses the same box_location and label_location fields. The field
                    ' number decides which controls move, not where they go, so two calls for
                    ' different fields with unchanged locations put both pairs at the same spot.
                    Panel1_Textbox1.Location = box_location
                    Panel1_Label1.Location = label_location
                ' Case 2 repeats case 1 step for step on the second pair; only the control names
                ' differ.
                Case 2
                    Panel1.Controls.Add(Panel1_Textbox2)
                    Panel1_Textbox2.AllowDrop = True
                    Panel1_Textbox2.ReadOnly = True
                    ' As in cases 1, 3, 4 and 5, each call here overwrites default_textbox_color,
                    ' so the field ends up holding the back color of whichever of the first five
                    ' boxes was built most recently.
                    default_textbox_color = Panel1_Textbox2.BackColor
                    Panel1_Textbox2.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label2)
                    Panel1_Label2.Width = 110

                    Panel1_Label2.Text = hold_label_text

                    Panel1_Textbox2.Location = box_location
                    Panel1_Label2.Location = label_location
                ' Example: with the field number at 3, only Panel1_Textbox3 and Panel1_Label3 are
                ' added and filled, and default_textbox_color takes the back color of
                ' Panel1_Textbox3 once it is read-only.
                Case 3
                    Panel1.Controls.Add(Panel1_Textbox3)
                    Panel1_Textbox3.AllowDrop = True
                    Panel1_Textbox3.ReadOnly = True
                    default_textbox_color = Panel1_Textbox3.BackColor
                    Panel1_Textbox3.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label3)
                    Panel1_Label3.Width = 110

                    Panel1_Label3.Text = hold_label_text

                    Panel1_Textbox3.Location = box_location
                    Panel1_Label3.Location = label_location
                Case 4
                    Panel1.Controls.Add(Panel1_Textbox4)
                    Panel1_Textbox4.AllowDrop = True
                    Panel1_Textbox4.ReadOnly = True
                    default_textbox_color = Panel1_Textbox4.BackColor
                    Panel1_Textbox4.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label4)
                    Panel1_Label4.Width = 110

                    Panel1_Label4.Text = hold_label_text

                    Panel1_Textbox4.Location = box_location
                    Panel1_Label4.Location = label_location
                ' Case 5 is the last case that writes default_textbox_color; the cases after it
                ' leave that field alone.
                Case 5
                    Panel1.Controls.Add(Panel1_Textbox5)
                    Panel1_Textbox5.AllowDrop = True
                    Panel1_Textbox5.ReadOnly = True
                    default_textbox_color = Panel1_Textbox5.BackColor
                    Panel1_Textbox5.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label5)
                    Panel1_Label5.Width = 110

                    Panel1_Label5.Text = hold_label_text

                    Panel1_Textbox5.Location = box_location
                    Panel1_Label5.Location = label_location
                ' From this case onward default_textbox_color is not written, so building any of
                ' fields 6 to 38 leaves it holding whatever value it already had, which may come
                ' from an earlier call for fields 1 to 5.
                Case 6
                    Panel1.Controls.Add(Panel1_Textbox6)
                    Panel1_Textbox6.AllowDrop = True
                    Panel1_Textbox6.ReadOnly = True
                    ' The text is copied from hold_text as it stands at call time. Assigning a new
                    ' string to hold_text afterwards does not change this box unless the method
                    ' runs again for field 6.
                    Panel1_Textbox6.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label6)
                    Panel1_Label6.Width = 110

                    Panel1_Label6.Text = hold_label_text

                    Panel1_Textbox6.Location = box_location
                    Panel1_Label6.Location = label_location
                Case 7
                    Panel1.Controls.Add(Panel1_Textbox7)
                    Panel1_Textbox7.AllowDrop = True
                    Panel1_Textbox7.ReadOnly = True

                    ' As in cases 6 and 8 onward, the box's back color is never read here, so no
                    ' color is recorded for field 7.
                    Panel1_Textbox7.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label7)
                    Panel1_Label7.Width = 110

                    Panel1_Label7.Text = hold_label_text

                    Panel1_Textbox7.Location = box_location
                    Panel1_Label7.Location = label_location
                Case 8
                    Panel1.Controls.Add(Panel1_Textbox8)
                    Panel1_Textbox8.AllowDrop = True
                    Panel1_Textbox8.ReadOnly = True

                    Panel1_Textbox8.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label8)
                    Panel1_Label8.Width = 110

                    Panel1_Label8.Text = hold_label_text

                    Panel1_Textbox8.Location = box_location
                    Panel1_Label8.Location = label_location
                Case 9
                    Panel1.Controls.Add(Panel1_Textbox9)
                    Panel1_Textbox9.AllowDrop = True
                    Panel1_Textbox9.ReadOnly = True

                    Panel1_Textbox9.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label9)
                    Panel1_Label9.Width = 110

                    Panel1_Label9.Text = hold_label_text

                    Panel1_Textbox9.Location = box_location
                    Panel1_Label9.Location = label_location
                ' No New appears anywhere in this method, so each case works on the same box and
                ' label objects every time. Calling again for field 10 refreshes their text, label
                ' width and positions instead of creating a second pair.
                Case 10
                    Panel1.Controls.Add(Panel1_Textbox10)
                    Panel1_Textbox10.AllowDrop = True
                    Panel1_Textbox10.ReadOnly = True

                    Panel1_Textbox10.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label10)
                    Panel1_Label10.Width = 110

                    Panel1_Label10.Text = hold_label_text

                    Panel1_Textbox10.Location = box_location
                    Panel1_Label10.Location = label_location
                Case 11
                    Panel1.Controls.Add(Panel1_Textbox11)
                    Panel1_Textbox11.AllowDrop = True
                    Panel1_Textbox11.ReadOnly = True

                    Panel1_Textbox11.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label11)
                    Panel1_Label11.Width = 110

                    Panel1_Label11.Text = hold_label_text

                    Panel1_Textbox11.Location = box_location
                    Panel1_Label11.Location = label_location
                ' Example: with hold_text "A", hold_label_text "B" and the field number at 12,
                ' only Panel1_Textbox12 shows "A" and only Panel1_Label12 shows "B"; boxes and
                ' labels 1 to 11 and 13 to 38 keep their text, colors and positions.
                Case 12
                    Panel1.Controls.Add(Panel1_Textbox12)
                    Panel1_Textbox12.AllowDrop = True
                    Panel1_Textbox12.ReadOnly = True

                    Panel1_Textbox12.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label12)
                    Panel1_Label12.Width = 110

                    Panel1_Label12.Text = hold_label_text

                    Panel1_Textbox12.Location = box_location
                    Panel1_Label12.Location = label_location
                Case 13
                    Panel1.Controls.Add(Panel1_Textbox13)
                    Panel1_Textbox13.AllowDrop = True
                    Panel1_Textbox13.ReadOnly = True

                    Panel1_Textbox13.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label13)
                    Panel1_Label13.Width = 110

                    Panel1_Label13.Text = hold_label_text

                    Panel1_Textbox13.Location = box_location
                    Panel1_Label13.Location = label_location
                Case 14
                    Panel1.Controls.Add(Panel1_Textbox14)
                    Panel1_Textbox14.AllowDrop = True
                    Panel1_Textbox14.ReadOnly = True

                    Panel1_Textbox14.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label14)
                    Panel1_Label14.Width = 110

                    Panel1_Label14.Text = hold_label_text

                    Panel1_Textbox14.Location = box_location
                    Panel1_Label14.Location = label_location
                ' Setting AllowDrop and ReadOnly on a later call for the same field changes
                ' nothing, because both are already True from the first call.
                Case 15
                    Panel1.Controls.Add(Panel1_Textbox15)
                    Panel1_Textbox15.AllowDrop = True
                    Panel1_Textbox15.ReadOnly = True

                    Panel1_Textbox15.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label15)
                    Panel1_Label15.Width = 110

                    Panel1_Label15.Text = hold_label_text

                    Panel1_Textbox15.Location = box_location
                    Panel1_Label15.Location = label_location
                Case 16
                    Panel1.Controls.Add(Panel1_Textbox16)
                    Panel1_Textbox16.AllowDrop = True
                    Panel1_Textbox16.ReadOnly = True

                    Panel1_Textbox16.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label16)
                    Panel1_Label16.Width = 110

                    Panel1_Label16.Text = hold_label_text

                    Panel1_Textbox16.Location = box_location
                    Panel1_Label16.Location = label_location
                Case 17
                    Panel1.Controls.Add(Panel1_Textbox17)
                    Panel1_Textbox17.AllowDrop = True
                    Panel1_Textbox17.ReadOnly = True

                    Panel1_Textbox17.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label17)
                    Panel1_Label17.Width = 110

                    Panel1_Label17.Text = hold_label_text

                    Panel1_Textbox17.Location = box_location
                    Panel1_Label17.Location = label_location
                Case 18
                    Panel1.Controls.Add(Panel1_Textbox18)
                    Panel1_Textbox18.AllowDrop = True
                    Panel1_Textbox18.ReadOnly = True

                    Panel1_Textbox18.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label18)
                    Panel1_Label18.Width = 110

                    Panel1_Label18.Text = hold_label_text

                    Panel1_Textbox18.Location = box_location
                    Panel1_Label18.Location = label_location
                Case 19
                    Panel1.Controls.Add(Panel1_Textbox19)
                    Panel1_Textbox19.AllowDrop = True
                    Panel1_Textbox19.ReadOnly = True

                    Panel1_Textbox19.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label19)
                    Panel1_Label19.Width = 110

                    Panel1_Label19.Text = hold_label_text

                    Panel1_Textbox19.Location = box_location
                    Panel1_Label19.Location = label_location
                ' Location holds a Point, which is a structure, so the value of box_location is
                ' copied here. Changing box_location later does not move Panel1_Textbox20 until
                ' the method runs again for field 20.
                Case 20
                    Panel1.Controls.Add(Panel1_Textbox20)
                    Panel1_Textbox20.AllowDrop = True
                    Panel1_Textbox20.ReadOnly = True

                    Panel1_Textbox20.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label20)
                    Panel1_Label20.Width = 110

                    Panel1_Label20.Text = hold_label_text

                    Panel1_Textbox20.Location = box_location
                    Panel1_Label20.Location = label_location
                ' The label text is copied the same way, so a later change to hold_label_text
                ' reaches Panel1_Label21 only through another call for field 21.
                Case 21
                    Panel1.Controls.Add(Panel1_Textbox21)
                    Panel1_Textbox21.AllowDrop = True
                    Panel1_Textbox21.ReadOnly = True

                    Panel1_Textbox21.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label21)
                    Panel1_Label21.Width = 110

                    Panel1_Label21.Text = hold_label_text

                    Panel1_Textbox21.Location = box_location
                    Panel1_Label21.Location = label_location
                Case 22
                    Panel1.Controls.Add(Panel1_Textbox22)
                    Panel1_Textbox22.AllowDrop = True
                    Panel1_Textbox22.ReadOnly = True

                    Panel1_Textbox22.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label22)
                    Panel1_Label22.Width = 110

                    Panel1_Label22.Text = hold_label_text

                    Panel1_Textbox22.Location = box_location
                    Panel1_Label22.Location = label_location
                Case 23
                    Panel1.Controls.Add(Panel1_Textbox23)
                    Panel1_Textbox23.AllowDrop = True
                    Panel1_Textbox23.ReadOnly = True

                    Panel1_Textbox23.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label23)
                    Panel1_Label23.Width = 110

                    Panel1_Label23.Text = hold_label_text

                    Panel1_Textbox23.Location = box_location
                    Panel1_Label23.Location = label_location
                Case 24
                    Panel1.Controls.Add(Panel1_Textbox24)
                    Panel1_Textbox24.AllowDrop = True
                    Panel1_Textbox24.ReadOnly = True

                    Panel1_Textbox24.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label24)
                    Panel1_Label24.Width = 110

                    Panel1_Label24.Text = hold_label_text

                    Panel1_Textbox24.Location = box_location
                    Panel1_Label24.Location = label_location
                ' Because hold_text and hold_label_text are read inside every case, one pair of
                ' values serves whichever field is built. To give each field its own text, the
                ' caller sets both fields before each call.
                Case 25
                    Panel1.Controls.Add(Panel1_Textbox25)
                    Panel1_Textbox25.AllowDrop = True
                    Panel1_Textbox25.ReadOnly = True

                    Panel1_Textbox25.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label25)
                    Panel1_Label25.Width = 110

                    Panel1_Label25.Text = hold_label_text

                    Panel1_Textbox25.Location = box_location
                    Panel1_Label25.Location = label_location
                Case 26
                    Panel1.Controls.Add(Panel1_Textbox26)
                    Panel1_Textbox26.AllowDrop = True
                    Panel1_Textbox26.ReadOnly = True

                    Panel1_Textbox26.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label26)
                    Panel1_Label26.Width = 110

                    Panel1_Label26.Text = hold_label_text

                    Panel1_Textbox26.Location = box_location
                    Panel1_Label26.Location = label_location
                Case 27
                    Panel1.Controls.Add(Panel1_Textbox27)
                    Panel1_Textbox27.AllowDrop = True
                    Panel1_Textbox27.ReadOnly = True

                    Panel1_Textbox27.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label27)
                    Panel1_Label27.Width = 110

                    Panel1_Label27.Text = hold_label_text

                    Panel1_Textbox27.Location = box_location
                    Panel1_Label27.Location = label_location
                Case 28
                    Panel1.Controls.Add(Panel1_Textbox28)
                    Panel1_Textbox28.AllowDrop = True
                    Panel1_Textbox28.ReadOnly = True

                    Panel1_Textbox28.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label28)
                    Panel1_Label28.Width = 110

                    Panel1_Label28.Text = hold_label_text

                    Panel1_Textbox28.Location = box_location
                    Panel1_Label28.Location = label_location
                Case 29
                    Panel1.Controls.Add(Panel1_Textbox29)
                    Panel1_Textbox29.AllowDrop = True
                    Panel1_Textbox29.ReadOnly = True

                    Panel1_Textbox29.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label29)
                    Panel1_Label29.Width = 110

                    Panel1_Label29.Text = hold_label_text

                    Panel1_Textbox29.Location = box_location
                    Panel1_Label29.Location = label_location
                ' Field 30 takes the same steps as every case from 6 on: the box becomes a drop
                ' target that cannot be typed into, then its text, label and positions are set,
                ' with no color recorded.
                Case 30
                    Panel1.Controls.Add(Panel1_Textbox30)
                    Panel1_Textbox30.AllowDrop = True
                    Panel1_Textbox30.ReadOnly = True

                    Panel1_Textbox30.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label30)
                    Panel1_Label30.Width = 110

                    Panel1_Label30.Text = hold_label_text

                    Panel1_Textbox30.Location = box_location
                    Panel1_Label30.Location = label_location
                Case 31
                    Panel1.Controls.Add(Panel1_Textbox31)
                    Panel1_Textbox31.AllowDrop = True
                    Panel1_Textbox31.ReadOnly = True

                    Panel1_Textbox31.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label31)
                    Panel1_Label31.Width = 110

                    Panel1_Label31.Text = hold_label_text

                    Panel1_Textbox31.Location = box_location
                    Panel1_Label31.Location = label_location
                Case 32
                    Panel1.Controls.Add(Panel1_Textbox32)
                    Panel1_Textbox32.AllowDrop = True
                    Panel1_Textbox32.ReadOnly = True

                    Panel1_Textbox32.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label32)
                    Panel1_Label32.Width = 110

                    Panel1_Label32.Text = hold_label_text

                    Panel1_Textbox32.Location = box_location
                    Panel1_Label32.Location = label_location
                Case 33
                    Panel1.Controls.Add(Panel1_Textbox33)
                    Panel1_Textbox33.AllowDrop = True
                    Panel1_Textbox33.ReadOnly = True

                    Panel1_Textbox33.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label33)
                    Panel1_Label33.Width = 110

                    Panel1_Label33.Text = hold_label_text

                    Panel1_Textbox33.Location = box_location
                    Panel1_Label33.Location = label_location
                Case 34
                    Panel1.Controls.Add(Panel1_Textbox34)
                    Panel1_Textbox34.AllowDrop = True
                    Panel1_Textbox34.ReadOnly = True

                    Panel1_Textbox34.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label34)
                    Panel1_Label34.Width = 110

                    Panel1_Label34.Text = hold_label_text

                    Panel1_Textbox34.Location = box_location
                    Panel1_Label34.Location = label_location
                ' The box gets its Text before either control is positioned, so a failure during
                ' the Location assignments still leaves the box and label filled but not yet
                ' moved.
                Case 35
                    Panel1.Controls.Add(Panel1_Textbox35)
                    Panel1_Textbox35.AllowDrop = True
                    Panel1_Textbox35.ReadOnly = True

                    Panel1_Textbox35.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label35)
                    Panel1_Label35.Width = 110

                    Panel1_Label35.Text = hold_label_text

                    Panel1_Textbox35.Location = box_location
                    Panel1_Label35.Location = label_location
                Case 36
                    Panel1.Controls.Add(Panel1_Textbox36)
                    Panel1_Textbox36.AllowDrop = True
                    Panel1_Textbox36.ReadOnly = True

                    Panel1_Textbox36.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label36)
                    Panel1_Label36.Width = 110

                    Panel1_Label36.Text = hold_label_text

                    Panel1_Textbox36.Location = box_location
                    Panel1_Label36.Location = label_location
                Case 37
                    Panel1.Controls.Add(Panel1_Textbox37)
                    Panel1_Textbox37.AllowDrop = True
                    Panel1_Textbox37.ReadOnly = True

                    Panel1_Textbox37.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label37)
                    Panel1_Label37.Width = 110

                    Panel1_Label37.Text = hold_label_text

                    Panel1_Textbox37.Location = box_location
                    Panel1_Label37.Location = label_location
                ' Case 38 is the highest field number handled, so Panel1_Textbox38 and
                ' Panel1_Label38 are the last pair this method can place.
                Case 38
                    Panel1.Controls.Add(Panel1_Textbox38)
                    Panel1_Textbox38.AllowDrop = True
                    Panel1_Textbox38.ReadOnly = True

                    Panel1_Textbox38.Text = hold_text

                    Panel1.Controls.Add(Panel1_Label38)
                    Panel1_Label38.Width = 110

                    Panel1_Label38.Text = hold_label_text

                    Panel1_Textbox38.Location = box_location
                    ' After this assignment control leaves the Select and the Try. Nothing else
                    ' runs on the success path, so the method changes only the chosen pair and, in
                    ' cases 1 to 5, default_textbox_color.
                    Panel1_Label38.Location = label_location
            End Select

        Catch ex As Exception
            ' ex.ToString gives the exception type, message and stack trace, so the box shows
            ' where the failure happened. The exception is not rethrown, so the caller carries on
            ' as if the build had succeeded.
            MsgBox("Build_Box_And_Labels rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
