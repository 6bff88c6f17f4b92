' Runs a 24-row by 80-column text display and the Run, Pause, Step and Debug controls of a command
' interpreter on Form3x. The disp_line array (rows 1 to 24) holds the screen text, Display_Lines
' copies it into the text boxes, and Button_Display writes typed text into one row at a chosen
' column. Button_Pause keeps calling Execute_Commands until paused or processed_quit becomes True,
' while Button_Step makes one such call. Debug mode shows the code, argument and variable windows,
' which are built on first use and afterwards only shown or hidden. Every handler reports an
' exception in a message box and then calls Quit_Valgen.
Imports Univers

Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    'Debug.Code

    'Debug.Args

    'Debug.Variables


    Sub Display_Lines()
        ' LSet pads or cuts each row to exactly 80 characters, so every text box shows a
        ' full-width line even when disp_line holds a shorter or longer string.
        Try
            txt_line_01.Text = LSet(disp_line(1), 80)
            txt_line_02.Text = LSet(disp_line(2), 80)
            txt_line_03.Text = LSet(disp_line(3), 80)
            txt_line_04.Text = LSet(disp_line(4), 80)
            txt_line_05.Text = LSet(disp_line(5), 80)
            txt_line_06.Text = LSet(disp_line(6), 80)
            txt_line_07.Text = LSet(disp_line(7), 80)
            txt_line_08.Text = LSet(disp_line(8), 80)
            txt_line_09.Text = LSet(disp_line(9), 80)
            txt_line_10.Text = LSet(disp_line(10), 80)
            txt_line_11.Text = LSet(disp_line(11), 80)
            txt_line_12.Text = LSet(disp_line(12), 80)
            txt_line_13.Text = LSet(disp_line(13), 80)
            txt_line_14.Text = LSet(disp_line(14), 80)
            txt_line_15.Text = LSet(disp_line(15), 80)
            txt_line_16.Text = LSet(disp_line(16), 80)
            txt_line_17.Text = LSet(disp_line(17), 80)
            txt_line_18.Text = LSet(disp_line(18), 80)
            txt_line_19.Text = LSet(disp_line(19), 80)
            txt_line_20.Text = LSet(disp_line(20), 80)
            txt_line_21.Text = LSet(disp_line(21), 80)
            txt_line_22.Text = LSet(disp_line(22), 80)
            txt_line_23.Text = LSet(disp_line(23), 80)
            txt_line_24.Text = LSet(disp_line(24), 80)

        Catch ex As Exception
            ' A display failure is treated as fatal, as in every other routine here: the error
            ' text is shown and then Quit_Valgen is called.
            MsgBox("Display_Lines rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Display_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Display.Click
        Try

            Dim working_disp_line As String
            ' Walks every row from 1 to 24 but edits only the one whose number matches num_row, so
            ' a row value outside 1 to 24 changes nothing and the redraw shows the old text.
            disp_index = 1
            Do
                If num_row.Value = disp_index Then
                    ' With num_col = 5 and txt_disp = "ABC", front_part is characters 1 to 4 and
                    ' back_part starts at character 8, so the typed text overwrites columns 5 to 7
                    ' instead of being inserted; with num_col = 1 the length is 0 and front_part
                    ' is empty.
                    Dim front_part As String = Mid(disp_line(disp_index), 1, num_col.Value - 1)
                    Dim back_part As String = Mid(disp_line(disp_index), num_col.Value + Len(txt_disp.Text))
                    working_disp_line = front_part & Mid(txt_disp.Text, 1, Len(txt_disp.Text)) & back_part
                    ' Cuts the rebuilt row back to 80 characters, so any text typed past column 80
                    ' is dropped.
                    disp_line(disp_index) = Mid(working_disp_line, 1, 80)
                End If
                disp_index = disp_index + 1
            Loop While disp_index <= 24
            Display_Lines()
        Catch ex As Exception
            MsgBox("Button_Display_Click rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Clear.Click
        Try
            Clear_Disp_Lines()
        Catch ex As Exception
            MsgBox("Button_Clear_Click rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Debug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Debug.Click
        Try
            ' Debug mode can only be switched while paused, so the debug windows are never opened
            ' or hidden while the run loop is executing commands.
            If Not paused Then
                MsgBox("You must pause first, before starting/stopping debugging session")
                Exit Sub
            End If
            If Not debug_turned_on Then
                debug_turned_on = True
                Button_Debug.Text = "Normal"
                lbl_status.Text = "Status = Debug PAUSE"
                Button_Step.Enabled = True
                gb_debug_speed.Visible = True
                gb_debug_speed.Enabled = True
                gb_display_variables.Visible = True
                gb_display_variables.Enabled = True

                ' On the first switch into debug mode the windows are built and the code listbox
                ' is filled once; after that, switching only makes them visible again. The
                ' variables window is built only if rb_display_variables is checked at that
                ' moment.
                If Not form_debug_code_created Then
                    Create_Form_Debug_Code()
                    Create_Form_Debug_Args()
                    If rb_display_variables.Checked Then
                        Create_Form_Debug_Variables()
                    End If
                    Populate_Debug_Code_Listbox()
                    form_debug_code_created = True
                Else
                    Form_Debug_Code.Visible = True
                    Form_Debug_Args.Visible = True
                    If rb_display_variables.Checked Then
                        Form_Debug_Variables.Visible = True
                    End If
                End If
            Else
                debug_turned_on = False
                Button_Debug.Text = "Debug"
                lbl_status.Text = "Status = Normal PAUSE"
                Form_Debug_Code.Visible = False
                Form_Debug_Args.Visible = False
                ' The variables window is hidden only when the radio button is checked, the same
                ' condition used to show it.
                If rb_display_variables.Checked Then
                    Form_Debug_Variables.Visible = False
                End If

                Button_Step.Enabled = False
                gb_debug_speed.Visible = False
                gb_debug_speed.Enabled = False
                gb_display_variables.Visible = False
                gb_display_variables.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Button_Debug_Click rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Step_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Step.Click
        Try
            ' If stepping is already set, the click only clears the flag; otherwise it runs one
            ' step, but only while paused and not finished.
            If Not stepping Then
                If Not paused Then
                    MsgBox("You must pause first before doing a Debug Step")
                    Exit Sub
                End If
                If processed_quit Then
                    MsgBox("Already Finished")
                    Exit Sub
                End If
                stepping = True
                lbl_status.Text = "Status = Debugging Step mode"
                ' Step, Pause, Quit and Debug are disabled while the step runs, and DoEvents
                ' repaints the new status and button states before Execute_Commands starts.
                Button_Step.Enabled = False
                Button_Pause.Enabled = False
                Button_Quit.Enabled = False
                Button_Debug.Enabled = False
                My.Application.DoEvents()

                Execute_Commands()

                lbl_status.Text = "Status = Debug Step PAUSE"
                Button_Step.Enabled = True
                Button_Pause.Enabled = True
                Button_Quit.Enabled = True
                Button_Debug.Enabled = True
                ' If that step set processed_quit, the status shows Finished instead of the pause
                ' text set just above.
                If processed_quit Then
                    lbl_status.Text = "Status = Finished"
                End If
                stepping = False
            Else
                stepping = False
            End If

        Catch ex As Exception
            MsgBox("Button_Step_Click rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pause.Click
        Try

            ' A single button both starts and pauses: paused True means this click runs the
            ' program, paused False means it asks the running loop to stop.
            If paused Then
                'RUN the program
                If processed_quit Then
                    ' Running again after a finished run resets everything the run changed: all 24
                    ' rows become 80 spaces and are redrawn, Form1.rtn closes the Btrieve file
                    ' with Abort and EOFile, execution returns to command sequence 1, and
                    ' processed_quit and return_level are cleared. Answering No leaves the state
                    ' untouched.
                    Dim msgbox_result As MsgBoxResult = MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)
                    If msgbox_result = MsgBoxResult.Yes Then
                        disp_index = 1
                        Do
                            disp_line(disp_index) = Space(80)
                            disp_index = disp_index + 1
                        Loop While disp_index <= 24
                        Display_Lines()
                        Form1.rtn.Btrieve_Close(Abort, EOFile)
                        current_command_seq_nr = 1
                        processed_quit = False
                        return_level = 0
                    Else
                        Exit Sub
                    End If
                End If
                paused = False
                Button_Pause.Text = "Pause"
                If debug_turned_on Then
                    lbl_status.Text = "Status = Debugging"
                Else
                    lbl_status.Text = "Status = Running"
                End If
                ' Pause stays enabled during the run so that it can set paused again; Quit, Debug,
                ' Step and the debug option groups are disabled until the loop ends.
                Button_Quit.Enabled = False
                Button_Debug.Enabled = False
                Button_Step.Enabled = False
                gb_debug_speed.Enabled = False
                gb_display_variables.Enabled = False

                My.Application.DoEvents()
                ' paused is checked only between calls to Execute_Commands, so a Pause click ends
                ' the loop after the call in progress returns, never partway through it.
                Do Until paused = True Or processed_quit = True
                    Execute_Commands()
                Loop
                ' Controls are restored once the loop ends, and the debug-only controls are
                ' re-enabled only when debug mode is on.
                Button_Quit.Enabled = True
                Button_Debug.Enabled = True
                If debug_turned_on Then
                    lbl_status.Text = "Status = Debug PAUSE"
                    Button_Step.Enabled = True
                    gb_debug_speed.Enabled = True
                    gb_display_variables.Enabled = True
                Else
                    lbl_status.Text = "Status = Normal PAUSE"
                End If
                ' After a finished run the form goes back to the paused state with the button
                ' reading Run, so the next click reaches the run-again prompt above.
                If processed_quit Then
                    lbl_status.Text = "Status = Finished"
                    Button_Pause.Text = "Run"
                    paused = True
                End If
            Else
                'PAUSE the program
                paused = True
                ' This branch only sets the flag and changes the buttons; the handler instance
                ' still running its loop clears the Pausing... status and re-enables Quit and
                ' Debug once that loop stops.
                Button_Pause.Text = "Run"
                Button_Quit.Enabled = False
                Button_Debug.Enabled = False
                lbl_status.Text = "Status = Pausing..."
            End If
        Catch ex As Exception
            MsgBox("Button_Pause_Click rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the default layout of the three debug windows: each is 350 by 400 with a 310 by 328
    ''' listbox, placed in a row at Y 576 and X 0, 354 and 708, which is each width plus a 4-pixel
    ''' gap.
    ''' </summary>
    Sub Default_Debug_Code()

        Try

            form_debug_code_location.X = 0
            form_debug_code_location.Y = 576
            form_debug_code_size.Height = 400
            form_debug_code_size.Width = 350
            form_debug_code_listbox_size.Height = 328
            form_debug_code_listbox_size.Width = 310
            ' Only the code window has a visibility flag; the argument and variable windows are
            ' created using this same flag.
            form_debug_code_visible = True

            form_debug_args_location.X = 354
            form_debug_args_location.Y = 576
            form_debug_args_size.Height = 400
            form_debug_args_size.Width = 350
            form_debug_args_listbox_size.Height = 328
            form_debug_args_listbox_size.Width = 310

            form_debug_variables_location.X = 708
            form_debug_variables_location.Y = 576
            form_debug_variables_size.Height = 400
            form_debug_variables_size.Width = 350
            form_debug_variables_listbox_size.Height = 328
            form_debug_variables_listbox_size.Width = 310
        Catch ex As Exception
            MsgBox("Default_Debug_Code rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Create_Form_Debug_Code()
        Try
            ' This size is overridden by the height and width set from
            ' form_debug_code_listbox_size further down.
            Form_Debug_Code_Listbox.Size = listbox_lower_size
            Form_Debug_Code.Text = "Debug.Code"
            Form_Debug_Code.Size = form_debug_code_size
            ' The window is activated only when it is made visible, so a hidden window does not
            ' take focus.
            If form_debug_code_visible Then
                Form_Debug_Code.Visible = True
                Form_Debug_Code.Activate()
            Else
                Form_Debug_Code.Visible = False
            End If
            Form_Debug_Code.SetDesktopLocation(form_debug_code_location.X, form_debug_code_location.Y)
            Form_Debug_Code.Controls.Add(Form_Debug_Code_Listbox)
            Form_Debug_Code.Controls.Add(Form_Debug_Code_Label)

            Form_Debug_Code_Listbox.Height = form_debug_code_listbox_size.Height
            Form_Debug_Code_Listbox.Width = form_debug_code_listbox_size.Width
            Form_Debug_Code_Listbox.Location = New Point(18, 20)
            Form_Debug_Code_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)
            Form_Debug_Code_Listbox.HorizontalScrollbar = True
            ' Anchoring on all four sides makes the listbox grow and shrink with the window.
            Form_Debug_Code_Listbox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

            Form_Debug_Code_Label.Location = New Point(36, 7)
            Form_Debug_Code_Label.Text = " Line     Statement"

            ' Removing the control box takes the close button off the title bar, so the window is
            ' hidden and shown through the Debug button rather than closed.
            Form_Debug_Code.ControlBox = False
        Catch ex As Exception
            MsgBox("Create_Form_Debug_Code rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Create_Form_Debug_Args()
        Try
            Form_Debug_Args_Listbox.Size = listbox_lower_size
            Form_Debug_Args.Text = "Debug.Arguments"
            Form_Debug_Args.Size = form_debug_args_size
            ' Follows form_debug_code_visible, so the argument window is shown or hidden together
            ' with the code window.
            If form_debug_code_visible Then
                Form_Debug_Args.Visible = True
                Form_Debug_Args.Activate()
            Else
                Form_Debug_Args.Visible = False
            End If
            Form_Debug_Args.SetDesktopLocation(form_debug_args_location.X, form_debug_args_location.Y)
            Form_Debug_Args.Controls.Add(Form_Debug_Args_Listbox)
            Form_Debug_Args.Controls.Add(Form_Debug_Args_Label)

            Form_Debug_Args_Listbox.Height = form_debug_args_listbox_size.Height
            Form_Debug_Args_Listbox.Width = form_debug_args_listbox_size.Width
            Form_Debug_Args_Listbox.Location = New Point(18, 20)
            Form_Debug_Args_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)
            Form_Debug_Args_Listbox.HorizontalScrollbar = True
            Form_Debug_Args_Listbox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

            Form_Debug_Args_Label.AutoSize = True
            Form_Debug_Args_Label.Location = New Point(20, 7)
            ' AutoSize lets this longer heading label widen to fit its text.
            Form_Debug_Args_Label.Text = "Arg#   Indicator, Value, Resolved Addr, Resolved Value"

            Form_Debug_Args.ControlBox = False
        Catch ex As Exception
            MsgBox("Create_Form_Debug_Args rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Create_Form_Debug_Variables()
        Try

            ' Guards against a second build, which would add the listbox and label to the form
            ' again.
            If form_debug_variables_created Then
                Exit Sub
            End If
            form_debug_variables_created = True

            Form_Debug_Variables_Listbox.Size = listbox_lower_size
            Form_Debug_Variables.Text = "Debug.Variables"
            Form_Debug_Variables.Size = form_debug_variables_size
            ' The variables window also takes its visibility from the code window's flag.
            If form_debug_code_visible Then
                Form_Debug_Variables.Visible = True
                Form_Debug_Variables.Activate()
            Else
                Form_Debug_Variables.Visible = False
            End If
            Form_Debug_Variables.SetDesktopLocation(form_debug_variables_location.X, form_debug_variables_location.Y)
            Form_Debug_Variables.Controls.Add(Form_Debug_Variables_Listbox)
            Form_Debug_Variables.Controls.Add(Form_Debug_Variables_Label)

            Form_Debug_Variables_Listbox.Height = form_debug_variables_listbox_size.Height
            Form_Debug_Variables_Listbox.Width = form_debug_variables_listbox_size.Width
            Form_Debug_Variables_Listbox.Location = New Point(18, 20)
            Form_Debug_Variables_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)
            Form_Debug_Variables_Listbox.HorizontalScrollbar = True
            Form_Debug_Variables_Listbox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

            Form_Debug_Variables_Label.AutoSize = True
            Form_Debug_Variables_Label.Location = New Point(36, 7)
            Form_Debug_Variables_Label.Text = "Line    's',Type, Location, Initial Value; Current Value"

            Form_Debug_Variables.ControlBox = False
        Catch ex As Exception
            MsgBox("Create_Form_Debug_Variables rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Populate_Debug_Code_Listbox()
        Try
            ' The clear runs in its own BeginUpdate/EndUpdate pair, and a new pair then wraps the
            ' adds, so the list is repainted once after all rows are added.
            Form_Debug_Code_Listbox.BeginUpdate()
            Form_Debug_Code_Listbox.Items.Clear()
            Form_Debug_Code_Listbox.EndUpdate()
            Form_Debug_Code_Listbox.BeginUpdate()


            ' Entries equal to Nothing, which for VB strings also matches an empty string, are
            ' skipped, so gaps in univers_data leave no blank rows. The line number is
            ' right-aligned to 4 characters: x = 7 gives "    7  " followed by the trimmed
            ' statement.
            For x As Integer = 1 To univers_data_max_tables
                If univers_data(x) = Nothing Then
                    Continue For
                End If
                Form_Debug_Code_Listbox.Items.Add(" " & RSet(Format(x, "###0"), 4) & "  " & RTrim(univers_data(x)))
            Next x

            Form_Debug_Code_Listbox.EndUpdate()


        Catch ex As Exception
            MsgBox("Populate_Debug_Code_Listbox rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Populate_Debug_Args_Listbox()
        Try
            Dim resolve_addr, resolve_val As String

            Form_Debug_Args_Listbox.BeginUpdate()
            Form_Debug_Args_Listbox.Items.Clear()
            Form_Debug_Args_Listbox.EndUpdate()
            Form_Debug_Args_Listbox.BeginUpdate()

            ' Six argument slots are listed. A slot whose indicator equals Nothing, meaning its
            ' type's default value, is left out, and any resolved address or value at its default
            ' is shown as an empty field between commas.
            For x As Integer = 1 To 6
                If arg_ind(x) = Nothing Then
                Else
                    If arg_resolved_addr(x) = Nothing Then
                        resolve_addr = ""
                    Else
                        resolve_addr = arg_resolved_addr(x).ToString
                    End If
                    If arg_resolved_value(x) = Nothing Then
                        resolve_val = ""
                    Else
                        resolve_val = arg_resolved_value(x).ToString
                    End If
                    ' Each row reads slot number, indicator, value, resolved address and resolved
                    ' value, in the order of the window's heading label.
                    Form_Debug_Args_Listbox.Items.Add(" " & x & "  " & arg_ind(x).ToString & "," & arg_value(x).ToString & "," & resolve_addr & "," & resolve_val)
                End If
            Next

            Form_Debug_Args_Listbox.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_Debug_Args_Listbox rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Sub Populate_Debug_Variables_Listbox()
        Try

            Form_Debug_Variables_Listbox.BeginUpdate()
            Form_Debug_Variables_Listbox.Items.Clear()
            Form_Debug_Variables_Listbox.EndUpdate()
            Form_Debug_Variables_Listbox.BeginUpdate()

            ' Unlike the code listbox, this loop stops at the first empty variable entry, so
            ' entries after a gap are not listed.
            For x As Integer = 1 To udv_max
                If univers_data_variable(x) = Nothing Then
                    Exit For
                End If
                ' Names shorter than 15 characters after trimming get a space before the
                ' semicolon: "ABC" gives "ABC ;" followed by the stored value, while longer names
                ' are joined straight to ";".
                If Len(RTrim(univers_data_variable(x))) < 15 Then
                    Form_Debug_Variables_Listbox.Items.Add(RTrim(univers_data_variable(x)) & " " & ";" & univers_data_variable_storage(x).ToString)
                Else
                    Form_Debug_Variables_Listbox.Items.Add(RTrim(univers_data_variable(x)) & ";" & univers_data_variable_storage(x).ToString)
                End If
            Next x

            Form_Debug_Variables_Listbox.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_Debug_Variables_Listbox rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

End Class
