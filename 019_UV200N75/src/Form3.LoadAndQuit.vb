' Sets up and tears down a run session for this form. On load, unless batch processing is under
' way, it puts the session into a paused state at step 1, resets the flags used during a run, and
' asks Form1 to load the data table if it is not there yet. The Quit button asks for confirmation
' when a run has gone past step 1, then hands off to Process_Quit_Commands. That routine closes
' the debug windows, closes the print file and either deletes or prints it, and closes Btrieve
' with Abort if the user chose to abort. It then shows Form1 again and closes this form. The class
' also holds the data-table, argument, display and uit arrays.
Imports Univers

Imports Microsoft.VisualBasic

Imports System.Runtime.InteropServices.Marshal 'provides  AllocHGlobal

Imports UniversRtns

Imports System.IO       '   FileInfo
Imports System.IO.Path
Imports System.IO.File

Imports System.Reflection 'provides MethodInfo & BindingFlags    

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visual Basic array bounds are upper indexes, so univers_data has 6001 slots (0 to 6000); the
    ''' *_max_compiled fields repeat those upper bounds.
    ''' </summary>
    Friend univers_data_max_compiled As Integer = 6000
    Friend univers_data(6000) As String
    Friend univers_data_label(400) As String               'labels = 400;      
    Friend udl_max_compiled As Integer = 400
    Friend univers_data_ms(999) As Object                  'data_max_ms=1000;
    Friend univers_data_include(100) As String             'includes = 100;      
    Friend udi_max_compiled As Integer = 100

    ''' <summary>
    ''' With an upper bound of 6, each argument array has 7 slots (0 to 6), which matches
    ''' code_argument_max = 7.
    ''' </summary>
    Dim arg_ind(6) As Object                            'code_argument_max = 7;
    Dim arg_value(6) As Object
    Dim arg_resolved_addr(6) As Object
    Dim arg_resolved_value(6) As Object


    Dim disp_line(24) As String                                 'display_lines_max = 24
    Public Sub New()
        InitializeComponent()
    End Sub 'New

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Each entry point traces its own name through Form1.Process_Debug, but only when the
            ' file Form1.almond_file exists under Form1.exe_path.
            If System.IO.File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Form3_Load"
                Form1.Process_Debug()
            End If

            ' In batch mode the trace above still runs, but the window position and run-state
            ' resets below are skipped.
            If doing_batch_processing Then Exit Sub

            Me.SetDesktopLocation(0, 0)

            Clear_Disp_Lines() 'Clear the txt_line_() text boxes
            Default_Debug_Code()

            debug_turned_on = False
            paused = True
            processed_quit = False

            doing_a_copy_cmd = False
            stepping = False

            lbl_status.Text = "Status = PAUSED"
            Button_Pause.Text = "Run"

            form_debug_code_visible = True
            form_debug_code_created = False
            form_debug_variables_created = False
            ' The run starts at sequence 1, so Button_Quit_Click treats any value above 1 as a run
            ' in progress.
            current_command_seq_nr = 1
            Button_Pause.Focus()
            return_level = 0
            uit_next_avail = 0
            update_database = False
            print_file_open = False
            how_many_get_selfils = 0

            user_abort = False

            ' Form1.Load_Data_Table is called only while element 1 is still Nothing, so reopening
            ' the form after element 1 holds a value does not call it again.
            If univers_data(1) = Nothing Then Form1.Load_Data_Table()
        Catch ex As Exception
            MsgBox("Form3 Load rtn failed: " + ex.ToString())
            Quit_Valgen()
        End Try
    End Sub 'Form3_Load

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim mybox As MsgBoxResult
        Try
            If System.IO.File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Button_Quit_Click"
                Form1.Process_Debug()
            End If

            ' The run counts as in progress only past step 1 and before a quit has been processed.
            ' Answering Yes sets user_abort, which makes Process_Quit_Commands close Btrieve with
            ' Abort.
            If (current_command_seq_nr > 1) And (processed_quit = False) Then
                mybox = MsgBox("You are in the middle of a Run.  Quitting now may " + vbCr + _
                "cause erroneous results?  Do you wish to continue?", MsgBoxStyle.YesNo)
                If mybox = MsgBoxResult.No Then
                    Exit Sub
                Else
                    user_abort = True
                End If
            End If

            Process_Quit_Commands()
        Catch ex As Exception
            MsgBox("Button_Quit rtn failed: " + ex.ToString())
            Quit_Valgen()
        End Try
    End Sub 'Button_Quit_Click

    Public Sub Process_Quit_Commands()
        Dim mybox As MsgBoxResult

        Try
            If System.IO.File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Process_Quit_Commands"
                Form1.Process_Debug()
            End If

            If Form_Debug_Code.Visible Then
                Form_Debug_Code.Close()
                Form_Debug_Args.Close()
                ' Form_Debug_Variables is closed only when rb_display_variables is checked.
                If rb_display_variables.Checked Then Form_Debug_Variables.Close()
            End If

            If print_file_open Then
                'Close it && ask if they want it printed
                Dim Printfile As String
                mybox = MsgBox("You have created a Print file.  " + vbCr + """" + _
                print_pathfile + """" + vbCr + "Do you wish to Print it?", MsgBoxStyle.YesNo, _
                               "Valgen Report using UniversP")
                If mybox = MsgBoxResult.No Then
                    ' The writer must be closed before the file is deleted or handed to the print
                    ' program.
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else
                    sw.Close()
                    ' The path is wrapped in doubled quotes so that a path with spaces stays a
                    ' single /VALGEN= argument. The result is exe_path, then a backslash, then
                    ' universp_exe, then the switches.
                    Printfile = Form1.rtn.universp_exe + " /YES /VALGEN=""" + print_pathfile + """"
                    ' Passing True for Wait makes Shell block until the print program exits, so
                    ' the quit only continues after printing finishes.
                    Shell(Form1.exe_path + "\" + Printfile, vbNormalFocus, True)
                End If
                ' Clearing the flag stops a second call from closing sw again.
                print_file_open = False
            End If

            If user_abort Then Form1.rtn.Btrieve_Close(Abort, EOFile)

            ' Form1 is brought to the front before this form hides and closes.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True ' put it on top
            Form1.Activate()

            If System.IO.File.Exists(Form1.exe_path + Form1.almond_file) Then
                Form1.debug_string1 = "Process_Quit_Commands...Close"
                Form1.Process_Debug()
            End If

            Me.Visible = False
            Me.Close()

        Catch ex As Exception
            ' Unlike Form3_Load and Button_Quit_Click, a failure here only shows the exception; it
            ' does not call Quit_Valgen.
            MsgBox("Process_Quit_Commands rtn failed: " + ex.ToString())
        End Try
    End Sub 'Process_Quit_Commands


    ''' <summary>
    ''' The uit arrays are indexed first by table number (0 to 99). Form3_Load resets uit_next_avail
    ''' to 0.
    ''' </summary>
    Dim uit_pointer(99) As Short                                'uit_max = 100
    Dim uit_row_count(99) As Byte
    Dim uit_row_hdr_type(99) As Byte
    Dim uit_row_hdr_lgth(99) As Byte
    Dim uit_row_search_method(99) As Byte
    Dim uit_row_desc(99) As String                              'uit_max = 100
    Dim uit_col_count(99) As Byte
    Dim uit_col_hdr_type(99) As Byte
    Dim uit_col_hdr_lgth(99) As Byte
    Dim uit_col_search_method(99) As Byte
    Dim uit_col_desc(99) As String                              'uit_max = 100
    Dim uit_cell_rcd_lgth(99) As Byte
    Dim uit_cell_element_count(99) As Byte
    Dim uit_cell_element_start_position(99, 9) As Byte 'uit_max = 100 : max_element = 10
    Dim uit_cell_element_type(99, 9) As Byte          'uit_max = 100 : max_element = 10
    Dim uit_cell_element_desc(99, 9) As String        'uit_max = 100 : max_element = 10
    Dim uit_row_hdr_value(99, 98) As Object          'uit_max = 100 : max_row_value = 99 
    Dim uit_col_hdr_value(99, 98) As Object          'uit_max = 100 : max_col_value = 99 
    ''' <summary>
    ''' This array is indexed by table, row, column and element. At 100 × 99 × 99 × 10 it allocates
    ''' 9,801,000 Object slots for every Form3 instance.
    ''' </summary>
    Dim uit_element(99, 98, 98, 9) As Object
    'uit_max = 100 : max_row_value = 99 : max_col_value = 99 : max_element = 10

    Dim file_id_ext As Short = 0
    Dim file_ready As Boolean = False
    Dim progress_bar_max_set As Boolean = False

    ''' <summary>
    ''' The three debug forms are created together with each Form3 instance. Process_Quit_Commands
    ''' closes them when Form_Debug_Code is visible.
    ''' </summary>
    Dim Form_Debug_Code As New Form
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to the list box events.
    ''' </summary>
    Friend WithEvents Form_Debug_Code_Listbox As New ListBox
    Dim Form_Debug_Code_Label As New Label

    Dim Form_Debug_Args As New Form
    Friend WithEvents Form_Debug_Args_Listbox As New ListBox
    Dim Form_Debug_Args_Label As New Label

    Dim Form_Debug_Variables As New Form
    Friend WithEvents Form_Debug_Variables_Listbox As New ListBox
    Dim Form_Debug_Variables_Label As New Label
End Class  'Form3
