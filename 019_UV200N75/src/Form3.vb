' Declares the form's controls and a large set of form-level state: session, command, argument,
' debug-window layout, error, batch, include-table and print fields. Most of this state is Public
' so any code holding the form can read or set it, while the temp and print fields are private
' working storage. Every control field is declared WithEvents, so handler methods can attach to
' its events with Handles clauses. Dispose releases the designer's components container and then
' lets the base Form free its own resources.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for designer-created components that need disposal; it stays Nothing when none are
    ''' created, which is why Dispose tests it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    ''' <summary>
    ''' There are twenty-four txt_line text boxes, numbered 01 to 24; the declaration order here
    ''' does not follow their numbering.
    ''' </summary>
    Friend WithEvents txt_line_01 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_03 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_02 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_12 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_11 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_10 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_09 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_08 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_07 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_06 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_05 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_04 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_24 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_23 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_22 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_21 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_20 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_19 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_18 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_17 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_16 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_15 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_14 As System.Windows.Forms.TextBox
    Friend WithEvents txt_line_13 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' num_row and num_col are NumericUpDown controls, so their values are Decimal and limited to
    ''' each control's Minimum and Maximum settings.
    ''' </summary>
    Friend WithEvents num_row As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_col As System.Windows.Forms.NumericUpDown
    Friend WithEvents txt_disp As System.Windows.Forms.TextBox
    Friend WithEvents Button_Display As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_Clear As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button_Debug As System.Windows.Forms.Button
    Friend WithEvents Button_Pause As System.Windows.Forms.Button
    Friend WithEvents lbl_status As System.Windows.Forms.Label
    Friend WithEvents Button_Step As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gb_debug_speed As System.Windows.Forms.GroupBox
    Friend WithEvents rb_debug_slow As System.Windows.Forms.RadioButton
    Friend WithEvents rb_debug_normal As System.Windows.Forms.RadioButton
    Friend WithEvents rb_debug_fast As System.Windows.Forms.RadioButton
    Friend WithEvents rb_display_variables As System.Windows.Forms.RadioButton
    Friend WithEvents gb_display_variables As System.Windows.Forms.GroupBox
    Friend WithEvents rb_display_variables_no As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Public so code outside the form can share these fields; strings start as Nothing and the
    ''' flag starts False until something assigns them.
    ''' </summary>
    Public univers_data_file_id As String
    Public univers_data_pathfile As String
    Public univers_data_in_use_flag As Boolean
    Public ud As Integer
    ''' <summary>
    ''' Short holds only -32768 to 32767, unlike the Integer counters around it.
    ''' </summary>
    Public univers_data_max_tables As Short
    Public univers_data_first_buffer As String

    ''' <summary>
    ''' Integer fields such as these start at 0 when the form is constructed.
    ''' </summary>
    Public current_command_seq_nr As Integer
    Public current_command_line As String
    Public return_level As Integer
    Public udl As Integer
    Public udl_max As Integer

    Public udms As Integer

    Public udi As Integer
    Public udi_max As Integer

    Public current_arg As Integer
    Public which_arg As Integer
    ''' <summary>
    ''' Typed As Object, so these temp_arg fields are late-bound; they can hold any value, and value
    ''' types stored in them are boxed.
    ''' </summary>
    Private temp_arg As Object
    Private temp_arg1 As Object
    Private temp_arg2 As Object
    Private temp_arg3 As Object
    Private temp_arg4 As Object
    Private temp_arg5 As Object
    Private temp_arg6 As Object
    Private update_arg_value As Object

    Public card_item_string As String
    ''' <summary>
    ''' card_item_integer is a Short, so assigning a value outside -32768 to 32767 raises an
    ''' overflow exception.
    ''' </summary>
    Public card_item_integer As Short
    Public card_item_single As Single
    Public card_item_double As Double

    Public disp_index As Integer

    ''' <summary>
    ''' These run-state flags all start False.
    ''' </summary>
    Public debug_turned_on As Boolean
    Public paused As Boolean
    Public processed_quit As Boolean
    Public stepping As Boolean

    ' Debug Code Form
    Public form_debug_code_location As Point
    ''' <summary>
    ''' Point and Size are structures, so these fields default to (0,0) and Size.Empty until
    ''' assigned.
    ''' </summary>
    Public form_debug_code_size As Size
    Public form_debug_code_listbox_size As Size
    Public form_debug_code_visible As Boolean
    Public form_debug_code_created As Boolean
    Public form_size As Size
    Public form_lower_size As Size
    Public listbox_size As Size
    Public listbox_lower_size As Size

    ' Debug Args Form
    Public form_debug_args_location As Point
    Public form_debug_args_size As Size
    Public form_debug_args_listbox_size As Size

    ' Debug Variables Form
    Public form_debug_variables_location As Point
    Public form_debug_variables_size As Size
    Public form_debug_variables_listbox_size As Size
    Public form_debug_variables_created As Boolean

    ' Global Error Storage variables
    Public Abort As Integer
    ''' <summary>
    ''' The error fields default to 0 and to a Nothing message.
    ''' </summary>
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer

    ' Batch Processing variables
    Public b_max_base_rcds As Integer
    ''' <summary>
    ''' Batch counters start at 0 and the series flag starts False.
    ''' </summary>
    Public b_processed_count As Integer
    Public b_series_card_present As Boolean

    ' Local Temp Variables --- used only in this form
    Private temp_string As String
    Private temp_string_diff As Integer
    Private temp_integer As Short
    Private temp_integer_string As String
    Private temp_true_integer As Integer
    Private temp_true_integer_string As String
    Private temp_single As Single
    Private temp_single_string As String
    Private temp_double As Double
    Private temp_double_string As String
    Private temp_format As String
    Private temp_field As String
    Private temp_byte As Byte


    ''' <summary>
    ''' At class level, Dim declares a Private field.
    ''' </summary>
    Dim disp_error_msg_txt As String
    Dim disp_error_msg_variable As String

    ''' <summary>
    ''' Public, unlike the two related Dim flags declared next, so outside code can set it.
    ''' </summary>
    Public bypass_find_storage_err_msg As Boolean

    Dim bypass_find_label_err_msg As Boolean
    Dim doing_a_copy_cmd As Boolean
    Dim found_table_lookup_error As Boolean
    ' Will need to be told how many get_selfils are being used ... pass this value during the process_setup_batch command 
    Public how_many_get_selfils As Integer
    'Batch Processing variables
    Public update_database As Boolean
    '---------------------

    'Batch Processing variables
    Public univers_include_table_file_id As String
    ''' <summary>
    ''' Include-table settings follow the same Public pattern as the univers_data fields above.
    ''' </summary>
    Public univers_include_table_pathfile As String
    Public univers_include_table_in_use_flag As Boolean
    Public uit As Integer
    Public uit_next_avail As Integer
    Public univers_include_table_max_tables As Short
    ' Original UNIVERS INCLUDE TABLE (binary type file) declarations
    Public uit_current_pointer As Short
    ' new variables
    Public uit_found_row As Integer
    ''' <summary>
    ''' Row and column default to 0 and uit_row_processing to False.
    ''' </summary>
    Public uit_found_col As Integer
    Public uit_row_processing As Boolean
    ' OLD one dimensional items
    ' NEW two dimensional items
    ' used for internal searching ONLY


    Dim row As Integer
    ''' <summary>
    ''' Private Dim fields shared by every method of the form.
    ''' </summary>
    Dim col As Integer
    Dim ele As Integer
    Dim temp_buffer As String
    '---------------------

    'Local Settings here
    Public print_file_open As Boolean
    Dim my_path As String
    Dim print_file_id As String
    Dim file_id As String
    Dim print_pathfile As String
    ''' <summary>
    ''' sw is not a member of components, so the Dispose override does not touch it.
    ''' </summary>
    Dim sw As IO.StreamWriter
    Dim print_buffer As String
    Dim last_print_pos As Integer
    Dim print_temp_format As String
    Dim first_half_header As String
    Dim second_half_header As String
    ''' <summary>
    ''' These timing fields are typed As Object and therefore late-bound.
    ''' </summary>
    Dim last_ms_time As Object
    Dim diff_ms_time As Object
    Dim ms_time As Object

    ''' <summary>
    ''' Public flags, both False at construction.
    ''' </summary>
    Public user_abort As Boolean
    Public doing_batch_processing As Boolean

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso skips components.Dispose when disposing is False or the container is Nothing,
        ' which avoids a null reference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not the container was disposed, so the base Form still releases its
        ' window handle.
        MyBase.Dispose(disposing)
    End Sub

End Class
