' Keeps a 24-row by 80-column text screen in disp_line, copies it into 24 text boxes, and drives a
' command interpreter through Run/Pause, single Step and Debug controls on the same form.
' Button_Display_Click and the clear routines edit disp_line and then call Display_Lines to push
' the buffer to the screen. Button_Pause_Click calls Execute_Commands in a loop until the shared
' paused or processed_quit flags stop it, and Button_Step_Click calls it once; both need the
' paused state first, and debug mode can only be toggled while paused. The first switch into debug
' mode builds the code, arguments and, optionally, variables windows from the geometry that
' Default_Debug_Code stores, and then fills the code listbox. Every routine writes a trace entry
' through Form1.Process_Debug when the file named by Form1.exe_path and Form1.almond_file exists,
' and every routine shows any exception in a message box before calling Quit_Valgen.
Imports System.IO

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

#End Region

#Region "Sub-Routines"

#End Region

#Region "Functions"

#End Region

#Region "Event Routines"

    ''' <summary>
    ''' Blanks every buffer row to 80 spaces and repaints, so the column splicing in
    ''' Button_Display_Click always starts from a full-width row.
    ''' </summary>
    Public Sub Clear_Disp_Lines()
        Try
            ' Tracing is switched on only by the presence of this file. When the file exists, the
            ' routine's name is passed to Form1.Process_Debug before any work is done, and the
            ' same check opens every routine below.
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Clear_Disp_Lines"
                Form1.Process_Debug()
            End If
            ' disp_index is not a local variable, so a routine that loops on it must not call
            ' another routine that also loops on it in the middle of its loop.
            disp_index = 1
            Do While disp_index <= 24
                disp_line(disp_index) = Space(80)
                disp_index = disp_index + 1
            Loop
            ' Without this repaint, the text boxes would keep showing the old text after the
            ' buffer is reset.
            Display_Lines()
        Catch excpt As Exception
            ' A failure shows the full exception text and then calls Quit_Valgen, and every
            ' routine in this class handles errors the same way.
            MsgBox("Clear_Disp_Lines rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Copies each buffer row into its own fixed text box, so the row count of 24 is tied to the
    ''' form's controls as well as to the loops that run over disp_line.
    ''' </summary>
    Public Sub Display_Lines()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Display_Lines"
                Form1.Process_Debug()
            End If
            ' LSet pads a short row with spaces or cuts a long row to its leftmost 80 characters,
            ' so each box shows exactly 80 columns. For example, a 5-character row appears
            ' followed by 75 spaces.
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

        Catch excpt As Exception
            MsgBox("Display_Lines rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites part of one buffer row with the text in txt_disp, starting at the column given by
    ''' num_col on the row given by num_row, and then repaints. The characters under the new text
    ''' are replaced, not pushed to the right.
    ''' </summary>
    Private Sub Button_Display_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Display.Click
        Dim new_line As String
        Dim temp_str_1 As String
        Dim temp_str_2 As String
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Button_Display_Click"
                Form1.Process_Debug()
            End If
            disp_index = 1
            Do While disp_index <= 24
                ' Only the row whose number equals num_row.Value is changed. A value outside 1 to
                ' 24 matches no row and leaves the buffer as it was.
                If num_row.Value = disp_index Then
                    ' Keeps the characters before the target column. With num_col at 5 this is
                    ' columns 1 to 4; with num_col at 1 the length is 0 and the prefix is empty.
                    temp_str_1 = Mid(disp_line(disp_index), 1, CInt(num_col.Value - 1))
                    ' Skips as many characters as the new text covers and keeps the rest. With
                    ' num_col 5 and the text "ABC", this starts at column 8, so the text lands on
                    ' columns 5 to 7 and an 80-character row stays 80 long. An empty txt_disp
                    ' makes this start at the target column itself, so the row is rebuilt
                    ' unchanged.
                    temp_str_2 = Mid(disp_line(disp_index), CInt(num_col.Value + Len(txt_disp.Text)))
                    new_line = temp_str_1 & Mid(txt_disp.Text, 1, Len(txt_disp.Text)) & temp_str_2
                    ' Text that runs past column 80 is cut off. With num_col 79 and the text
                    ' "ABCD", the suffix would start at 83, past the end of the row, so Mid
                    ' returns an empty string; the joined line is 82 characters long, and only
                    ' "AB" survives, in columns 79 and 80.
                    disp_line(disp_index) = Mid(new_line, 1, 80)
                End If
                disp_index = disp_index + 1
            Loop
            Display_Lines()
        Catch excpt As Exception
            MsgBox("Button_Display_Click rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Clear.Click
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Button_Clear_Click"
                Form1.Process_Debug()
            End If
            Clear_Disp_Lines()
        Catch excpt As Exception
            MsgBox("Button_Clear_Click rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Switches between debug and normal mode, but refuses unless the run is paused, so the debug
    ''' windows and step controls never change while commands are running. The button caption names
    ''' the mode that the next click will switch to.
    ''' </summary>
    Private Sub Button_Debug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Debug.Click
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Button_Debug_Click"
                Form1.Process_Debug()
            End If
            If Not paused Then
                MsgBox("You must pause first, before starting/stopping debugging session")
                Exit Sub
            End If

            ' Entering debug mode enables Step and shows the speed and variable-display groups.
            If Not debug_turned_on Then
                debug_turned_on = True
                Button_Debug.Text = "Normal"
                lbl_status.Text = "Status = Debug PAUSE"
                Button_Step.Enabled = True
                gb_debug_speed.Visible = True
                gb_debug_speed.Enabled = True
                gb_display_variables.Visible = True
                gb_display_variables.Enabled = True
                ' The windows are built and the code listing is filled only on the first switch;
                ' later switches just show the windows again, so their controls are not added to
                ' the forms a second time.
                If Not form_debug_code_created Then
                    Create_Form_Debug_Code()
                    Create_Form_Debug_Args()
                    ' The variables window is built only if its radio button is checked at this
                    ' moment.
                    If rb_display_variables.Checked Then
                        Create_Form_Debug_Variables()
                    End If
                    ' The code listing is filled once here and is not refilled on later switches
                    ' into debug mode.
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
                ' Leaving debug mode hides the windows rather than disposing of them, so the next
                ' switch can show them again unchanged, and it also disables Step.
                debug_turned_on = False
                Button_Debug.Text = "Debug"
                lbl_status.Text = "Status = Normal PAUSE"
                Form_Debug_Code.Visible = False
                Form_Debug_Args.Visible = False
                If rb_display_variables.Checked Then
                    Form_Debug_Variables.Visible = False
                End If
                Button_Step.Enabled = False
                gb_debug_speed.Visible = False
                gb_debug_speed.Enabled = False
                gb_display_variables.Visible = False
                gb_display_variables.Enabled = False
            End If
        Catch excpt As Exception
            MsgBox("Button_Debug_Click rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one call of Execute_Commands while paused. Step, Pause, Quit and Debug are disabled
    ''' during that call, so no other control can start an action in the middle of it.
    ''' </summary>
    Private Sub Button_Step_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Step.Click
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Button_Step_Click"
                Form1.Process_Debug()
            End If
            ' stepping marks a step in progress. A click that arrives while it is set only clears
            ' the flag and does not start another step.
            If Not stepping Then
                If Not paused Then
                    MsgBox("You must pause first before doing a Debug Step")
                    Exit Sub
                ElseIf processed_quit Then
                    MsgBox("Already Finished")
                    Exit Sub
                Else
                    stepping = True
                    lbl_status.Text = "Status = Debugging Step mode"
                    Button_Step.Enabled = False
                    Button_Pause.Enabled = False
                    Button_Quit.Enabled = False
                    Button_Debug.Enabled = False
                    ' DoEvents lets the new status text and the disabled buttons be painted before
                    ' the command runs.
                    My.Application.DoEvents()
                    Execute_Commands()   'perform 1 command
                    lbl_status.Text = "Status = Debug Step PAUSE"
                    Button_Step.Enabled = True
                    Button_Pause.Enabled = True
                    Button_Quit.Enabled = True
                    Button_Debug.Enabled = True
                    ' If this step finished the run, the status says so. paused stays set, so the
                    ' next Run click offers a restart.
                    If processed_quit Then lbl_status.Text = "Status = Finished"
                    stepping = False
                End If
            Else
                stepping = False
            End If
        Catch excpt As Exception
            MsgBox("Button_Step_Click rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' One button both starts and pauses the run, depending on paused. While paused, a click runs
    ''' commands until the run pauses or finishes; while running, a click only sets paused, which
    ''' ends that loop the next time its condition is tested.
    ''' </summary>
    Private Sub Button_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pause.Click
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Button_Pause_Click"
                Form1.Process_Debug()
            End If
            If paused Then
                Dim response As MsgBoxResult
                ' A finished run can be restarted. The screen is blanked, Form1.rtn.Btrieve_Close
                ' is called with Abort and EOFile, and current_command_seq_nr, processed_quit and
                ' return_level are reset so that execution starts again at command 1. Answering No
                ' leaves everything as it was.
                If processed_quit Then
                    response = MsgBox("You have already run this once.  Do you wish to run again?", MsgBoxStyle.YesNo)
                    If response = MsgBoxResult.Yes Then
                        disp_index = 1
                        Do While disp_index <= 24
                            disp_line(disp_index) = Space(80)
                            disp_index = disp_index + 1
                        Loop
                        Display_Lines()
                        Form1.rtn.Btrieve_Close(Abort, EOFile)
                        current_command_seq_nr = 1
                        processed_quit = False
                        return_level = 0
                    Else
                        Exit Sub
                    End If
                End If
                ' From here on the run is active, and Quit, Debug, Step and the debug groups stay
                ' disabled until the loop ends.
                paused = False
                Button_Pause.Text = "Pause"
                If debug_turned_on Then
                    lbl_status.Text = "Status = Debugging"
                Else
                    lbl_status.Text = "Status = Running"
                End If
                Button_Quit.Enabled = False
                Button_Debug.Enabled = False
                Button_Step.Enabled = False
                gb_debug_speed.Enabled = False
                gb_display_variables.Enabled = False
                ' Paints the new state before the loop takes over the UI thread.
                My.Application.DoEvents()
                ' The loop runs on the UI thread, so a Pause click can only stop it if messages
                ' are pumped during Execute_Commands. That click sets paused through the Else
                ' branch below, and the next test of this condition then ends the loop.
                While Not (paused Or processed_quit)
                    Execute_Commands()   'perform all commands
                End While
                ' Controls are restored according to the mode, and Step and the debug groups come
                ' back only when debug is on.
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
                ' A finished run is put back into the paused state with the Run caption, so the
                ' next click reaches the restart prompt above.
                If processed_quit Then
                    lbl_status.Text = "Status = Finished"
                    Button_Pause.Text = "Run"
                    paused = True
                End If
            Else
                ' Only sets the flag and waits. The outer, still-running call of this handler
                ' re-enables Quit and Debug and sets the final status once Execute_Commands
                ' returns.
                paused = True           'turn on pause-flag
                Button_Pause.Text = "Run"
                Button_Quit.Enabled = False
                Button_Debug.Enabled = False
                lbl_status.Text = "Status = Pausing..."
                'Execute-command will exit
            End If
        Catch excpt As Exception
            MsgBox("Button_Pause_Click rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Stores the default geometry that the Create_Form_Debug_ routines read: three 350 by 400
    ''' windows side by side at Y 576, each holding a 310 by 328 listbox.
    ''' </summary>
    Public Sub Default_Debug_Code()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Default_Debug_Code"
                Form1.Process_Debug()
            End If
            '   Set form-location for coding area
            form_debug_code_location.X = 0
            form_debug_code_location.Y = 576

            '   Set form-size for coding area
            form_debug_code_size.Height = 400
            form_debug_code_size.Width = 350

            '   Set listbox-size for coding area
            form_debug_code_listbox_size.Height = 328
            form_debug_code_listbox_size.Width = 310

            '   Set Form Debug - Code - visible to true
            form_debug_code_visible = True

            '   Set form-location for arguments area
            form_debug_args_location.X = 354
            ' The X positions step by 354, which is the 350-pixel width plus a 4-pixel gap. The
            ' code window covers 0 to 350, the arguments window runs from 354 to 704, and the
            ' variables window starts at 708.
            form_debug_args_location.Y = 576

            '   Set form-size for arguments area
            form_debug_args_size.Height = 400
            form_debug_args_size.Width = 350

            '   Set listbox-size for arguments area
            form_debug_args_listbox_size.Height = 328
            form_debug_args_listbox_size.Width = 310

            '   Set form-location for variables area
            form_debug_variables_location.X = 708
            form_debug_variables_location.Y = 576

            '   Set form-size for variables area
            form_debug_variables_size.Height = 400
            form_debug_variables_size.Width = 350

            '   Set listbox-size for variables area
            form_debug_variables_listbox_size.Height = 328
            form_debug_variables_listbox_size.Width = 310

        Catch excpt As Exception
            MsgBox("Default_Debug_Code rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the code window from the stored geometry and attaches its listbox and column header.
    ''' It adds controls each time it runs, so it must run only once, which Button_Debug_Click
    ''' ensures through form_debug_code_created.
    ''' </summary>
    Public Sub Create_Form_Debug_Code()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Create_Form_Debug_Code"
                Form1.Process_Debug()
            End If
            '   Set the size of the code listbox to the default-size
            Form_Debug_Code_Listbox.Size = listbox_lower_size

            '   Set the title of Debug-Code display
            Form_Debug_Code.Text = "Debug.Code"

            '   Set the size of the Debug-Code form to the saved size
            Form_Debug_Code.Size = form_debug_code_size

            '   If form-code-visible is True then make form visible and active
            If form_debug_code_visible Then
                Form_Debug_Code.Visible = True
                ' Activate brings the window to the front when it is shown.
                Form_Debug_Code.Activate()

                '   otherwise, hide the form
            Else
                Form_Debug_Code.Visible = False
            End If

            '   Place the Debug-Code form at the saved screen location
            Form_Debug_Code.SetDesktopLocation(form_debug_code_location.X, form_debug_code_location.Y)

            '' Add listbox and label to the Form_Debug_Code
            Form_Debug_Code.Controls.Add(Form_Debug_Code_Listbox)
            ' The listbox is placed at y 20 and the header label at y 7, which leaves a strip
            ' above the list for the column titles.
            Form_Debug_Code.Controls.Add(Form_Debug_Code_Label)

            '   Set size to saved size
            Form_Debug_Code_Listbox.Height = form_debug_code_listbox_size.Height
            Form_Debug_Code_Listbox.Width = form_debug_code_listbox_size.Width

            '   Set location in form
            Form_Debug_Code_Listbox.Location = New System.Drawing.Point(18, 20)

            '   Set font to fixed-width
            Form_Debug_Code_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)

            '   Give scrollbar horizontal reach
            Form_Debug_Code_Listbox.HorizontalScrollbar = True

            '   Set anchor to resize left, right, top and bottom
            Form_Debug_Code_Listbox.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right

            '   Place label header over listbox
            Form_Debug_Code_Label.Location = New System.Drawing.Point(36, 7)
            ' The header columns line up with the items that Populate_Debug_Code_Listbox builds
            ' because both use fixed-width fields in the Courier New font. With no control box,
            ' the user cannot close or minimise this window, and only Button_Debug_Click changes
            ' its visibility.
            Form_Debug_Code_Label.Text = " Line     Statement"

            '   Set Form_Debug_Code to have no control buttons on title bar
            Form_Debug_Code.ControlBox = False

        Catch excpt As Exception
            MsgBox("Create_Form_Debug_Code rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the arguments window the same way as the code window, for the listbox that
    ''' Populate_Debug_Args_Listbox fills. It has no guard of its own, so it depends on its caller
    ''' to run it only once.
    ''' </summary>
    Public Sub Create_Form_Debug_Args()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Create_Form_Debug_Args"
                Form1.Process_Debug()
            End If
            '   Set the size of the args listbox to the default-size
            Form_Debug_Args_Listbox.Size = listbox_lower_size

            '   Set the title of Debug-Args display
            Form_Debug_Args.Text = "Debug.Arguments"

            '   Set the size of the Debug-Args form to the saved size
            Form_Debug_Args.Size = form_debug_args_size

            '   If form-code-visible is True then make form visible and active
            If form_debug_code_visible Then
                ' The window is shown or hidden by form_debug_code_visible, the code window's
                ' flag, so the two windows start in the same state.
                Form_Debug_Args.Visible = True
                Form_Debug_Args.Activate()

                '   otherwise, hide the form
            Else
                Form_Debug_Args.Visible = False
            End If

            '   Place the Debug-Args form at the saved screen location
            Form_Debug_Args.SetDesktopLocation(form_debug_args_location.X, form_debug_args_location.Y)

            '' Add listbox and label to the Form_Debug_Args
            Form_Debug_Args.Controls.Add(Form_Debug_Args_Listbox)
            Form_Debug_Args.Controls.Add(Form_Debug_Args_Label)

            '   Set size to saved size
            Form_Debug_Args_Listbox.Height = form_debug_args_listbox_size.Height
            Form_Debug_Args_Listbox.Width = form_debug_args_listbox_size.Width

            '   Set location in form
            Form_Debug_Args_Listbox.Location = New System.Drawing.Point(18, 20)

            '   Set font to fixed-width
            Form_Debug_Args_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)

            '   Give scrollbar horizontal reach
            Form_Debug_Args_Listbox.HorizontalScrollbar = True

            '   Set anchor to resize left, right, top and bottom
            Form_Debug_Args_Listbox.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right

            '   Place label header over listbox
            Form_Debug_Args_Label.AutoSize = True
            ' AutoSize gives the longer header text its full width instead of clipping it.
            Form_Debug_Args_Label.Location = New System.Drawing.Point(20, 7)
            ' The header matches the comma-separated fields that Populate_Debug_Args_Listbox
            ' writes after the argument number.
            Form_Debug_Args_Label.Text = "Arg#   Indicator, Value, Resolved Addr, Resolved Value"

            '   Set Form_Debug_Args to have no control buttons on title bar
            Form_Debug_Args.ControlBox = False
        Catch excpt As Exception
            MsgBox("Create_Form_Debug_Args rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the variables window like the other two, but guards itself with
    ''' form_debug_variables_created, so a repeated call returns at once and never adds the controls
    ''' twice.
    ''' </summary>
    Public Sub Create_Form_Debug_Variables()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Create_Form_Debug_Variables"
                Form1.Process_Debug()
            End If
            If form_debug_variables_created Then Exit Sub
            ' The flag is set before the build starts, so a build that fails part way is not tried
            ' again.
            form_debug_variables_created = True

            '   Set the size of the variables listbox to the default-size
            Form_Debug_Variables_Listbox.Size = listbox_lower_size

            '   Set the title of Debug-Variables display
            Form_Debug_Variables.Text = "Debug.Variables"

            '   Set the size of the Debug-Variables form to the saved size
            Form_Debug_Variables.Size = form_debug_variables_size

            '   If form-code-visible is True then make form visible and active
            If form_debug_code_visible Then
                ' This window also follows form_debug_code_visible.
                Form_Debug_Variables.Visible = True
                Form_Debug_Variables.Activate()

                '   otherwise, hide the form
            Else
                Form_Debug_Variables.Visible = False
            End If

            '   Place the Debug-Variables form at the saved screen location
            Form_Debug_Variables.SetDesktopLocation(form_debug_variables_location.X, form_debug_variables_location.Y)

            '' Add listbox and label to the Form_Debug_Variables
            Form_Debug_Variables.Controls.Add(Form_Debug_Variables_Listbox)
            Form_Debug_Variables.Controls.Add(Form_Debug_Variables_Label)

            '   Set size to saved size
            Form_Debug_Variables_Listbox.Height = form_debug_variables_listbox_size.Height
            Form_Debug_Variables_Listbox.Width = form_debug_variables_listbox_size.Width

            '   Set location in form
            Form_Debug_Variables_Listbox.Location = New System.Drawing.Point(18, 20)

            '   Set font to fixed-width
            Form_Debug_Variables_Listbox.Font = New System.Drawing.Font("Courier New", 10.0!)

            '   Give scrollbar horizontal reach
            Form_Debug_Variables_Listbox.HorizontalScrollbar = True

            '   Set anchor to resize left, right, top and bottom
            Form_Debug_Variables_Listbox.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right

            '   Place label header over listbox
            Form_Debug_Variables_Label.AutoSize = True
            Form_Debug_Variables_Label.Location = New System.Drawing.Point(31, 7)
            ' Header for the variables listbox; nothing in this routine adds items to it.
            Form_Debug_Variables_Label.Text = "Line, Type, Current Value"

            '   Set Form_Debug_Variables to have no control buttons on title bar
            Form_Debug_Variables.ControlBox = False

        Catch excpt As Exception
            MsgBox("Create_Form_Debug_Variables rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the code listing from univers_data, adding one item for each filled entry from 1 to
    ''' univers_data_max_tables.
    ''' </summary>
    Public Sub Populate_Debug_Code_Listbox()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Populate_Debug_Code_Listbox"
                Form1.Process_Debug()
            End If
            ' Clearing in one update block and adding in a second one keeps the listbox from
            ' repainting after every added item.
            Form_Debug_Code_Listbox.BeginUpdate()
            Form_Debug_Code_Listbox.Items.Clear()
            Form_Debug_Code_Listbox.EndUpdate()
            Form_Debug_Code_Listbox.BeginUpdate()
            Dim index As Integer
            For index = 1 To univers_data_max_tables
                ' Empty slots are skipped, so the number shown is the array index, and gaps in the
                ' numbering match gaps in the data.
                If univers_data(index) = Nothing Then Continue For
                ' Each item is a space, the index right-aligned in 4 characters, two spaces, and
                ' the statement with trailing blanks removed. Index 7 holding the statement S
                ' gives "    7  S".
                Form_Debug_Code_Listbox.Items.Add(" " & RSet(Format(index, "###0"), 4) & "  " &
                                                  RTrim(univers_data(index)))
            Next index
            Form_Debug_Code_Listbox.EndUpdate()
        Catch excpt As Exception
            MsgBox("Populate_Debug_Code_Listbox rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the arguments listing for argument slots 1 to 6, adding one item for each slot that
    ''' has an indicator set.
    ''' </summary>
    Public Sub Populate_Debug_Args_Listbox()
        Try
            If File.Exists(Form1.exe_path & Form1.almond_file) = True Then
                Form1.debug_string1 = "Populate_Debug_Args_Listbox"
                Form1.Process_Debug()
            End If
            Form_Debug_Args_Listbox.BeginUpdate()
            Form_Debug_Args_Listbox.Items.Clear()
            Form_Debug_Args_Listbox.EndUpdate()
            Form_Debug_Args_Listbox.BeginUpdate()
            Dim index As Integer
            Dim rsloved_addr As String
            Dim resolved_value As String
            For index = 1 To 6
                ' In VB, = Nothing compares with the default value of the element type, so for a
                ' numeric or string array a zero or empty indicator also counts as no argument.
                If arg_ind(index) = Nothing Then Continue For       'skip if no value
                ' A missing resolved address or value is written as an empty field, so each line
                ' keeps its four comma-separated fields.
                If arg_resolved_addr(index) = Nothing Then
                    rsloved_addr = ""
                Else
                    rsloved_addr = arg_resolved_addr(index).ToString
                End If
                If arg_resolved_value(index) = Nothing Then
                    resolved_value = ""
                Else
                    resolved_value = arg_resolved_value(index).ToString
                End If

                ' Item layout: a space, the argument number, two spaces, then the indicator,
                ' value, resolved address and resolved value separated by commas. Slot 2 with
                ' indicator I, value V and no resolved parts gives " 2  I,V,,".
                Form_Debug_Args_Listbox.Items.Add(" " & index & "  " & arg_ind(index).ToString & "," & arg_value(index).ToString & "," &
                                                  rsloved_addr & "," & resolved_value)
            Next index
            Form_Debug_Args_Listbox.EndUpdate()

        Catch excpt As Exception
            MsgBox("Populate_Debug_Args_Listbox rtn failed: " & excpt.ToString)
            Quit_Valgen()
        End Try
    End Sub

#End Region

End Class
