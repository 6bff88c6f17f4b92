' Holds the window, controls and working state for a Windows Forms screen. The designer-managed
' controls include a panel, a grid of line text boxes with row and column spinners, action
' buttons, debug-speed and variable-display radio groups, and a progress bar. Alongside them sit
' many fields for a data file, an include table, the current command, arguments, debug-window
' geometry and print output. Because the class is Partial, every field here is shared with all
' other parts of Form3x, and the Public ones can also be read or changed by any code holding the
' form. Dispose releases the designer's component container and then the base form.
Imports System
Imports System.IO
Imports System.Convert
Imports UniversRtns.Module_Rtns
Imports UniversRtns.Module_DB_Rtns

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form3x
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when called from finalization, so managed components are released
        ' only on an explicit Dispose, and components stays Nothing if the designer added no
        ' non-visual components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both branches so the form's own window handle and child controls
        ' are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause bind to these controls' events, and assigning
    ''' a new control to a field moves those handlers onto it.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    ''' <summary>
    ''' The text boxes are declared out of numeric order; only the names matter, since each is a
    ''' separate field.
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
    ''' NumericUpDown.Value is a Decimal, so reading num_row or num_col into an Integer needs a
    ''' conversion.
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

    Public univers_data_file_id As String
    Public univers_data_pathfile As String
    Public univers_data_in_use_flag As Boolean

    Public ud As Integer                                    'general purpose index into univers_data
    Public univers_data_max_tables As Short
    Public univers_data_first_buffer As String
    Public current_command_seq_nr As Integer
    Public current_command_line As String

    ''' <summary>
    ''' Dim at class level makes return_level Private, unlike the Public fields around it.
    ''' </summary>
    Dim return_level As Integer
    Public udl As Integer
    Public udl_max As Integer

    Public udv As Integer
    Public udv_max As Integer
    Public udi As Integer
    Public udi_max As Integer                       'in use

    Public current_arg As Integer
    Public which_arg As Integer
    ''' <summary>
    ''' These are Object, so they can hold any boxed value, but arithmetic or comparison on them
    ''' needs a cast or late binding.
    ''' </summary>
    Dim temp_arg As Object
    Dim temp_arg1 As Object
    Dim temp_arg2 As Object
    Dim temp_arg3 As Object
    Dim temp_arg4 As Object
    Dim temp_arg5 As Object
    Dim temp_arg6 As Object
    Dim update_arg_value As Object

    Public card_item_string As String
    ''' <summary>
    ''' card_item_integer is a Short, with range -32768 to 32767, so assigning 40000 raises an
    ''' overflow error.
    ''' </summary>
    Public card_item_integer As Short
    Public card_item_single As Single
    Public card_item_double As Double

    Public disp_index As Integer

    Public debug_turned_on As Boolean
    Public paused As Boolean
    Public processed_quit As Boolean
    Public stepping As Boolean

    ''' <summary>
    ''' Point and Size are value types: they start as (0,0) and empty, and assigning one to another
    ''' copies it.
    ''' </summary>
    Public form_debug_code_location As Point
    Public form_debug_code_size As Size
    Public form_debug_code_listbox_size As Size
    Public form_debug_code_visible As Boolean
    Public form_debug_code_created As Boolean
    Public form_size As Size
    Public form_lower_size As Size
    Public listbox_size As Size
    Public listbox_lower_size As Size

    Public form_debug_args_location As Point
    Public form_debug_args_size As Size
    Public form_debug_args_listbox_size As Size
    Public form_debug_variables_location As Point
    Public form_debug_variables_size As Size
    Public form_debug_variables_listbox_size As Size

    Public form_debug_variables_created As Boolean

    ''' <summary>
    ''' Any nonzero value counts as yes, so tests should use &lt;&gt; 0 rather than = 1.
    ''' </summary>
    Public Abort As Integer         '0=no, <>0=yes (e.g. error)

    'SEARCH_DATABASE Variables
    Public ErStat As Integer
    Public ErMsg As String

    Public EOFile As Integer        '0=not eof, 2=eof
    Public Eoc As Integer           'same as end-of-cylinder

    'REQUIRED BY OTHER DEVICES
    'CABINET
    Public b_max_base_rcds As Integer           'set as fuction of drive
    Public b_processed_count As Integer         'set as fuction of drive
    Public b_series_card_present As Boolean     'set as function of data card present

    Private temp_string As String
    Private temp_string_diff As Integer
    ''' <summary>
    ''' temp_integer is a 16-bit Short, while temp_true_integer is a 32-bit Integer. A value such as
    ''' 70000 fits only in the latter.
    ''' </summary>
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

    Private disp_error_msg_txt As String
    Private disp_error_msg_variable As String

    ''' <summary>
    ''' Only the storage flag is Public, so other code can set it, while the label flag can be
    ''' changed only inside Form3x.
    ''' </summary>
    Public bypass_find_storage_err_msg As Boolean
    Private bypass_find_label_err_msg As Boolean

    Private doing_a_copy_cmd As Boolean
    Private found_table_lookup_error As Boolean

    Private how_many_get_selfils As Integer

    Public update_database As Boolean

    Public univers_include_table_file_id As String
    Public univers_include_table_pathfile As String
    Public univers_include_table_in_use_flag As Boolean
    ''' <summary>
    ''' uit and uit_next_avail are Integer, while uit_current_pointer is Short, so copying a value
    ''' above 32767 from the former into the latter overflows.
    ''' </summary>
    Public uit As Integer
    Public uit_next_avail As Integer
    Public univers_include_table_max_tables As Short
    Public uit_current_pointer As Short
    Public uit_found_row As Integer
    Public uit_found_col As Integer
    Public uit_row_processing As Boolean

    'Print Command Program Variables
    Private row, col, ele As Integer
    Private temp_buffer As String

    Private print_file_open As Boolean
    Private my_path As String
    Private print_file_id As String
    Private file_id As String
    Private file_id_ext As Integer
    Private print_pathfile As String
    ''' <summary>
    ''' Text written through a StreamWriter is buffered and reaches the file only on Flush, Close or
    ''' Dispose, and this form's Dispose does not touch sw.
    ''' </summary>
    Private sw As System.IO.StreamWriter

    Private print_buffer As String
    ''' <summary>
    ''' As an Integer field, last_print_pos starts at 0 until set.
    ''' </summary>
    Private last_print_pos As Integer
    Private print_temp_format As String
    Private first_half_header As String
    Private second_half_header As String

End Class
