' Form3x holds the run state for a table-driven processing run, and handles the form's startup,
' the quit request and the clearing of the screen display. On load the form blanks its 24 display
' lines, sets up the debug code and resets the shared run flags, so it opens paused with the
' button offering Run. A quit request asks for confirmation when a run is under way.
' Process_Quit_Commands then closes the debug windows and settles any open print file, either
' printing it or deleting it. Finally it hides this form and hands control back to Form1.
Option Explicit On
Imports UV200N75.MOD_UV200N75_Valgen
Imports UniversRtns.universrtns

Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each _max_compiled value equals the upper bound of the array declared beside it, so 3000
    ''' allows indices 0 through 3000 (3001 slots).
    ''' </summary>
    Public univers_data_max_compiled As Int32 = 3000
    Public univers_data(3000) As String
    Public univers_data_label(400) As String
    Public udl_max_compiled As Integer = 400
    Public univers_data_variable(600) As String
    Public univers_data_variable_storage(600) As Object
    Public udv_max_compiled As Integer = 600
    Public univers_data_include(100) As String
    Public udi_max_compiled As Integer = 100
    ''' <summary>
    ''' These argument arrays are untyped Object arrays with indices 0 to 6.
    ''' </summary>
    Dim arg_ind(6)
    Dim arg_value(6)
    Dim arg_resolved_addr(6)
    Dim arg_resolved_value(6)
    ''' <summary>
    ''' Clear_Disp_Lines only fills indices 1 to 24, and index 0 is left unset.
    ''' </summary>
    Public disp_line(24) As String
    ''' <summary>
    ''' The debug forms are created together with this form, so Process_Quit_Commands can close them
    ''' whether or not they were ever shown.
    ''' </summary>
    Public Form_Debug_Code As New Form
    Friend WithEvents Form_Debug_Code_Listbox As New ListBox
    Public Form_Debug_Code_Label As New Label
    Public Form_Debug_Args As New Form
    Friend WithEvents Form_Debug_Args_Listbox As New ListBox
    Public Form_Debug_Args_Label As New Label
    Public Form_Debug_Variables As New Form
    Friend WithEvents Form_Debug_Variables_Listbox As New ListBox
    Public Form_Debug_Variables_Label As New Label
    Public progress_bar_max_set As Boolean = False
    '
    'univers tables being processed...UIT table
    Public uit_pointer(29) As Int16
    ''' <summary>
    ''' Every uit_ array is indexed first by a table number from 0 to 29, and the Byte fields cap
    ''' counts and lengths at 255.
    ''' </summary>
    Public uit_row_count(29) As Byte
    Public uit_row_hdr_type(29) As Byte
    Public uit_row_hdr_lgth(29) As Byte
    Public uit_row_search_method(29) As Byte
    Public uit_row_desc(29) As String
    Public uit_col_count(29) As Byte
    Public uit_col_hdr_type(29) As Byte
    Public uit_col_hdr_lgth(29) As Byte
    Public uit_col_search_method(29) As Byte
    Public uit_col_desc(29) As String
    Public uit_cell_rcd_lgth(29) As Byte
    Public uit_cell_element_count(29) As Byte
    Public uit_cell_element_start_position(29, 9) As Byte
    Public uit_cell_element_type(29, 9) As Byte
    Public uit_cell_element_desc(29, 9) As String
    Public uit_row_hdr_value(29, 98) '(29,98)
    Public uit_col_hdr_value(29, 98) '(29,98)
    ''' <summary>
    ''' This array holds 30 × 99 × 99 × 10 = 2,940,300 Object slots, and it is allocated when the
    ''' form is constructed.
    ''' </summary>
    Public uit_element(29, 98, 98, 9) '(29, 98) (98) (9)
    Public file_ready As Boolean = False
    Public command_seq As Int32
    Public verb As String
    Public file_handle As Integer
    Public file_value() As String
    Public file_no As String
    Public record_key As String
    Public record_length As Int32
    Public uit_nr As Integer
    Public uit_history As String
    Public processed_label As Boolean
    Public last_record_processed As String
    Public processed_select_ok As Boolean
    Public do_a_select As Boolean
    Public debug_line1 As String
    Public hold_display_line() As String
    Public press_enter As String
    Public paused_at_line_nr As Int32

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The display is cleared before the debug code is set up and before the run flags are reset.
    ''' </summary>
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.SetDesktopLocation(0, 0)
            Call Clear_Disp_Lines()
            Call Default_Debug_Code()

            'initialization stuff
            debug_turned_on = False
            ' The run starts paused, so no command runs until the user presses Run, and the status
            ' label and button text are set to match.
            paused = True
            processed_quit = False     'True = user selected quit or end; used to turn off timer
            doing_a_copy_cmd = False
            stepping = False
            lbl_status.Text = "Status = PAUSED"
            Button_Pause.Text = "Run"
            form_debug_code_visible = True
            form_debug_code_created = False
            form_debug_variables_created = False
            ' Button_Quit_Click prompts only when this value is above 1, so a freshly loaded form
            ' quits without asking.
            current_command_seq_nr = 1
            Button_Pause.Focus()
            return_level = 0
            uit_next_avail = 0
            update_database = False
            print_file_open = False

            How_many_get_selfils = 0
        Catch ex As Exception
            Dim errMsg1 As String
            errMsg1 = "Form3 Load rtn failed: "
            errMsg1 &= ex.ToString
            MsgBox(errMsg1)
            Quit_Valgen()
        End Try
    End Sub

    Private Sub Button_Quit_Click(sender As Object, e As EventArgs) Handles Button_Quit.Click
        Try
            ' For example, a value of 5 with processed_quit still False shows the prompt, and
            ' answering No leaves the run untouched.
            If current_command_seq_nr > 1 And processed_quit = False Then
                Dim user_msg As String
                user_msg = "You are in the middle of a Run.  Quitting now may " & vbCr
                user_msg &= "cause erroneous results?  Do you wish to continue?"
                Dim msg_result As MsgBoxResult
                msg_result = MsgBox(user_msg, MsgBoxStyle.YesNo)
                If msg_result = MsgBoxResult.No Then Exit Sub
            End If
            Call Process_Quit_Commands()
        Catch ex As Exception
            Dim errMsg1 As String
            errMsg1 = "Button_Quit rtn failed: "
            errMsg1 &= ex.ToString
            MsgBox(errMsg1)
            Quit_Valgen()
        End Try
    End Sub
    ''' <summary>
    ''' The catch here only reports the error, unlike the load and quit-button handlers, which also
    ''' call Quit_Valgen.
    ''' </summary>
    Public Sub Process_Quit_Commands()
        Try
            If (Form_Debug_Code.Visible = True) Then   'this is only true if debug screen is up; if processing a Quit Cmd from the debug screen
                Form_Debug_Code.Close()
                Form_Debug_Args.Close()
                ' The variables window is closed only when the display-variables option is
                ' checked.
                If rb_display_variables.Checked = True Then Form_Debug_Variables.Close()
            End If
            If print_file_open = True Then
                Dim user_msg As String
                user_msg = "You have created a Print file.  Do you wish to Print it?"
                Dim msg_result As MsgBoxResult
                msg_result = MsgBox(user_msg, MsgBoxStyle.YesNo, "Valgen Report")
                If msg_result = MsgBoxResult.No Then
                    ' The writer is closed before the file is deleted or handed on, so the file is
                    ' complete and no longer held open.
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else
                    sw.Close()
                    Dim shell_command As String
                    ' The path is wrapped in quotes so that a path containing spaces stays one
                    ' argument, giving a command of the form exe /YES /VALGEN="path".
                    shell_command = Form1.rtn.universp_exe & " /YES /VALGEN=""" & print_pathfile & """"
                    ' With Wait set to True, this call blocks until the printing program exits.
                    Shell(my_path & "\" & shell_command, AppWinStyle.NormalFocus, True)
                End If
                ' The flag is cleared so a later quit does not try to close the writer again.
                print_file_open = False
            End If
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            Dim errMsg1 As String
            errMsg1 = "Process_Quit_Commands rtn failed: "
            errMsg1 &= ex.ToString
            MsgBox(errMsg1)
        End Try
    End Sub
    Public Sub Clear_Disp_Lines()
        Try
            disp_index = 1
            Do
                disp_line(disp_index) = Space(80)
                disp_index += 1
            Loop While disp_index <= 24
            Call Display_Lines()
        Catch ex As Exception
            Dim errMsg1 As String
            errMsg1 = "Clear_Disp_Lines rtn failed: "
            errMsg1 &= ex.ToString
            MsgBox(errMsg1)
            Quit_Valgen()
        End Try
    End Sub
#Region " Designer Generated Code "

#End Region

End Class
