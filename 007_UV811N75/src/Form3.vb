' Backs an import form that declares its designer-built controls: file path entry and browse,
' delimiter and text-qualifier choices, a sample-data list, record length, EBCDIC conversion,
' create-or-update and error-display options, plus print, preview, tooltip and progress
' components. It also declares class-level fields that carry state between the form's methods
' across calls, such as the import record buffer and read pointer, the parsed field array, an open
' reader and writer, selfil table settings and print buffers. Dispose releases the designer's
' component container before running the base form's cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only when disposing is True, not during finalization; components
        ' stays Nothing when the designer created no container-owned components, so the check
        ' avoids calling Dispose on Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Called on both paths so the base Form's own cleanup runs whatever the value of
        ' disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let event procedures bind through Handles clauses; assigning a new object
    ''' to a field moves those bindings to it.
    ''' </summary>
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents gb_import_data_selection As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gb_delimiters As System.Windows.Forms.GroupBox
    Friend WithEvents rb_other As System.Windows.Forms.RadioButton
    Friend WithEvents rb_space As System.Windows.Forms.RadioButton
    Friend WithEvents rb_comma As System.Windows.Forms.RadioButton
    Friend WithEvents rb_semicolon As System.Windows.Forms.RadioButton
    Friend WithEvents rb_tab As System.Windows.Forms.RadioButton
    Friend WithEvents lb_text_qualifier As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rb_delimiters_none As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so reading it into an integer or character type needs an
    ''' explicit conversion.
    ''' </summary>
    Friend WithEvents num_other As System.Windows.Forms.NumericUpDown
    Friend WithEvents cb_cr_lf_present As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbl_enter_unlock_pathfile As System.Windows.Forms.Label
    Friend WithEvents txt_import_pathfile As System.Windows.Forms.TextBox
    Friend WithEvents Button_Browse As System.Windows.Forms.Button
    Friend WithEvents lb_sample_data As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cb_ebcdic_conversion As System.Windows.Forms.CheckBox
    Friend WithEvents num_source_rcd_lgth As System.Windows.Forms.NumericUpDown
    Friend WithEvents gb_record_processing As System.Windows.Forms.GroupBox
    Friend WithEvents rb_updating As System.Windows.Forms.RadioButton
    Friend WithEvents rb_creating As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_source_rcd_lgth As System.Windows.Forms.Label
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents gb_display_errors As System.Windows.Forms.GroupBox
    Friend WithEvents rb_display_errors_no As System.Windows.Forms.RadioButton
    Friend WithEvents rb_display_errors_yes As System.Windows.Forms.RadioButton

#Region " Variables "
    ''' <summary>
    ''' Numeric fields start at 0 and String fields at Nothing until they are assigned.
    ''' </summary>
    Public Abort As Integer, ErStat As Integer
    Public ErMsg As String, EOFile As Integer, Eoc As Integer
    ''' <summary>
    ''' In VB.NET a trailing As clause applies to every name before it on the line, so both fields
    ''' are String.
    ''' </summary>
    Public temp_selfil_line, temp_chain_selfil_line As String
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short

    ''' <summary>
    ''' Stays Nothing until it is assigned, so any method that uses it must run after the
    ''' assignment.
    ''' </summary>
    Private Gl_DB As btrnet.Acc
    Public op_code As Short
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer
    Public b_series_card_present As Boolean
    ''' <summary>
    ''' Arrays declared with empty parentheses are Nothing until ReDim or an assignment gives them a
    ''' size, so indexing them before that throws NullReferenceException.
    ''' </summary>
    Public b_ppn_addr() As Short
    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_sales_ratio_report As Short
    Public lsn As Integer
    Private add_in_progress As Boolean
    Private user_abort As Boolean
    Private add_table_nr As Integer
    ''' <summary>
    ''' Held at class level so a reader opened in one method stays available to later calls.
    ''' </summary>
    Private sr As System.IO.StreamReader
    Public selfil_in_use_flag As Boolean
    Public MyPath As String, selfil_file_id As String
    Public data_path As String, exe_path As String
    ''' <summary>
    ''' filechar has its own As clause, so it is Object while selfil_pathfile is String.
    ''' </summary>
    Public selfil_pathfile As String, filechar As Object
    Public cmdline() As Object, fileid As String
    Public u011_pathfile As String, u011_file_id As String
    Private bypass_buffer As String
    Private printFont As System.Drawing.Font
    Public using_card() As Boolean
    Private doing_multi_pages As Boolean
    Private print_page_count As Integer, line_count As Integer
    Private line As String, return_value As String
    Private pressed_enter_in_nr_box As Boolean
    Private pressed_enter_in_description_box As Boolean
    Private set_landscape As Boolean
    Private selected_assessed_value As Integer
    Private selected_sales_price As Integer

    'selfil variables all dimmed in class now
    Public selfil_line() As String, sl As Integer
    ''' <summary>
    ''' Byte fields hold 0 to 255; with VB's default overflow checking, assigning a value outside
    ''' that range raises OverflowException.
    ''' </summary>
    Public selfil_first_buffer As String, selfil_index_lock As Byte
    Public selfil_max_tables As Short, selfil_lock As Byte
    Public selfil_nr As String, selfil_name As String
    Public selfil_date1 As Byte, selfil_date2 As Byte
    Public selfil_date_yr As Integer, selfil_date_mo As Integer, selfil_date_da As Integer
    Public selfil_access_key As Short, disp_selfil_access_key As String
    Public selfil_low_value As String, disp_selfil_low_value As String
    Public selfil_high_value As String, disp_selfil_high_value As String
    Public selfil_card_type() As Byte, disp_selfil_card_type As String
    Public selfil_set_nr() As Byte, disp_selfil_set_nr As String
    Public selfil_card_nr() As Byte, disp_selfil_card_nr As String
    Public selfil_srch_card_type() As Byte
    Public selfil_srch_item_nr() As Byte
    Public selfil_srch_condition() As Byte
    Public selfil_srch_relation() As Byte
    Public selfil_srch_string() As String
    Public disp_selfil_srch_line() As String
    Public selfil_nr_of_finds As Short
    Public selfil_read_write_flag As Byte, disp_selfil_read_write_flag As String
    Public selfil_table_dept_security As Byte, selfil_table_read_write_security As Byte

    Public progress_bar_max_set As Boolean
    Public found_parcel_id_key As Boolean
    Public parcel_id_key_field As Integer
    Public record_not_found As Boolean
    Public found_series_card As Boolean
    Public valid_series_card_fields() As Byte
    Public valid_ppn_fields() As Byte

    ''' <summary>
    ''' The single trailing As String covers all four names, so each one is a String.
    ''' </summary>
    Public temp_integer_string, temp_single_string, temp_double_string, temp_true_integer_string As String

    Public import_file_opened As Boolean
    Public import_data_file_id As String
    Public import_data_pathfile As String
    Public univers_control_data_file_id As String
    Public univers_control_data_pathfile As String
    Public univers_control_data_buffer As String
    ''' <summary>
    ''' As a Short this length can hold at most 32,767; assigning a larger value overflows.
    ''' </summary>
    Public univers_cdb_source_rcd_lgth As Short
    Public import_record_eof As Boolean
    Public import_record_eor As Boolean
    Public import_record_data As String
    Public ird_ptr As Integer
    Public temp_import_record_field As String
    Public temp_import_delimiter As String
    Public temp_import_text_qualifier As String
    ''' <summary>
    ''' Elements are Object, so each can hold a string or a number and is late bound when read.
    ''' </summary>
    Public import_record_field() As Object
    Public irf As Integer
    Public import_record_max_compiled As Integer
    Public import_record_validation_failed As Boolean
    Public import_record_validation_failed_msg As String
    Public import_file_size As Long
    ''' <summary>
    ''' Both names share the As Object clause, so either can hold a number or a string.
    ''' </summary>
    Public import_num_default_value, import_string_default_value As Object
    Public import_field2_card As Byte
    Public import_bytes_read As Integer
    Public ebcdic_char() As Byte
    Public ebcdic_record As String
    Public disp_error_msg_txt As String
#End Region

    'print file variables
    Private print_file_open As Boolean
    Private my_path As String
    Private print_file_id As String, file_id As String
    Private file_id_ext As Integer
    Private file_ready As Boolean
    Private print_pathfile As String
    ''' <summary>
    ''' Like sr, kept at class level so a writer opened in one method can be written to and closed
    ''' in another.
    ''' </summary>
    Private sw As System.IO.StreamWriter

    'printer print variables
    Private print_buffer As String, last_print_pos As Integer
    Private print_temp_format As String, first_half_header As String
    Private second_half_header As String

    ''' <summary>
    ''' Shared, so every Form3 instance sees the same value and it lasts for the life of the
    ''' application domain.
    ''' </summary>
    Private Shared defaultPath As String

End Class
