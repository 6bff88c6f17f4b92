' A Windows Forms form class made up of designer-style declarations and one method. It declares
' combo boxes, labels, seven vertical-break and six horizontal-break text boxes and seven
' frequency check boxes, all WithEvents so that handlers elsewhere in the partial class can attach
' with Handles clauses. Most of the rest is form-level state: counters, status flags, print-file
' fields built around a StreamWriter, and a block of public selfil fields. The only logic is
' Dispose, which releases the components container and then hands off to the base Form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable from any code in the same assembly, and WithEvents
    ''' lets event handlers be bound to them by name.
    ''' </summary>
    Friend WithEvents cbo_srch_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' The vertical-break boxes are numbered 1 to 7 but not declared in that order, so no code
    ''' should depend on their declaration order.
    ''' </summary>
    Friend WithEvents txt_vertical_break5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break6 As System.Windows.Forms.TextBox
    Friend WithEvents txt_vertical_break7 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_horizontal_break1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_horizontal_break2 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txt_horizontal_break3 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_horizontal_break6 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txt_horizontal_break4 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txt_horizontal_break5 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    ''' <summary>
    ''' The frequency boxes are declared from 7 down to 1, in reverse of their numbers.
    ''' </summary>
    Friend WithEvents cb_frequency7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency1 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' These Public fields can be read and set from outside the form as well as from inside it.
    ''' </summary>
    Public Abort As Integer
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer                          'end of cabinet
    Public b_max_base_rcds As Integer               'max base file records
    Public b_processed_count As Integer            ' count of base file records processed
    Public b_series_card_present As Boolean 'found one in use

    'temp fields use    1 to 47
    Dim temp_string As String 'use as header or detail
    Dim temp_string_diff As Integer
    ''' <summary>
    ''' Short is 16-bit, so it holds only -32768 to 32767, and a larger value assigned to it
    ''' overflows; temp_true_integer below is the 32-bit alternative.
    ''' </summary>
    Dim temp_integer As Short
    Dim temp_integer_string As String
    Dim temp_true_integer As Integer
    Dim temp_true_integer_string As String
    Dim temp_single As Single
    Dim temp_single_string As String
    Dim temp_double As Double
    Dim temp_double_string As String
    Dim temp_format As String
    Dim temp_field As String
    ''' <summary>
    ''' Byte holds only 0 to 255.
    ''' </summary>
    Dim temp_byte As Byte

    Dim disp_error_msg_txt As String
    Dim disp_error_msg_variable As String

    Public bypass_find_storage_err_msg As Boolean
    Dim bypass_find_label_err_msg As Boolean
    Dim doing_a_copy_cmd As Boolean
    Dim found_table_lookup_error As Boolean

    Dim how_many_get_selfils As Integer
    Dim print_file_open As Boolean
    'print file
    Dim my_path As String
    Dim print_file_id As String
    Dim file_id As String 'campaign name last 8 characters
    Dim print_pathfile As String
    ''' <summary>
    ''' Dispose below leaves this writer alone, so whatever code opens the print file is also the
    ''' code that must close it.
    ''' </summary>
    Dim sw As System.IO.StreamWriter
    Dim print_buffer As String
    Dim last_print_pos As Integer
    Dim print_temp_format As String
    Dim first_half_header As String
    Dim second_half_header As String
    Dim disp_index As Integer
    ''' <summary>
    ''' These three have no As clause, so their type is Object.
    ''' </summary>
    Dim last_ms_time
    Dim diff_ms_time
    Dim ms_time

    Dim user_abort As Boolean
    Dim processed_quit As Boolean

    Dim FactorType As Byte
    Dim which_summary_to_print As Integer
    Dim which_break_am_i_on As Integer
    Dim DateItem As Integer
    Dim ppcnt As Integer
    Dim MaxPcnt As Integer
    Dim print_page_count As Integer
    Dim line_count As Integer 'counts total lines
    Dim line As String
    Dim return_value As String

    Dim set_landscape As Boolean
    Dim time_to_do_final_totals As Boolean


    Dim printFont As System.Drawing.Font


    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public sl As Integer
    Public selfil_first_buffer As String
    ''' <summary>
    ''' Both lock fields are Byte, so 255 is their largest value.
    ''' </summary>
    Public selfil_index_lock As Byte
    ''' <summary>
    ''' Short fields here such as this one, selfil_access_key and selfil_nr_of_finds are limited to
    ''' 32767.
    ''' </summary>
    Public selfil_max_tables As Short
    Public selfil_lock As Byte
    Public selfil_nr As String
    Public selfil_name As String
    Public selfil_date1 As Byte   '1-1-89=3.03333330
    Public selfil_date2 As Byte
    Public selfil_date_yr As Integer
    Public selfil_date_mo As Integer
    Public selfil_date_da As Integer
    Public selfil_access_key As Short
    Public disp_selfil_access_key As String
    Public selfil_low_value As String
    Public disp_selfil_low_value As String
    Public selfil_high_value As String
    Public disp_selfil_high_value As String
    Public disp_selfil_card_type As String
    Public disp_selfil_set_nr As String
    Public disp_selfil_card_nr As String

    Public selfil_nr_of_finds As Short
    Public selfil_read_write_flag As Byte
    Public disp_selfil_read_write_flag As String
    Public selfil_table_dept_security As Byte
    Public selfil_table_read_write_security As Byte

    Dim doing_preview As Boolean
    Dim found_duplicate_storage As Boolean
    ''' <summary>
    ''' Only temp_export_field is Object, and temp_cat_name is a String.
    ''' </summary>
    Dim temp_export_field As Object, temp_cat_name As String
    Dim allow_update As Boolean
#End Region

    ''' <summary>
    ''' In one Dim, an As clause also types each earlier name that has none, so Recount and NORC are
    ''' both Object, DIFF is Double and CntSelFilCalls is Integer.
    ''' </summary>
    Dim DIFF As Double, Recount, NORC As Object, CntSelFilCalls As Integer
    Dim S_FIND1 As Double
    Dim FIRST As Integer
    Dim Msg As String
    Dim AFLAG As Integer
    ''' <summary>
    ''' QA has no As clause of its own, so the trailing As String makes both names String.
    ''' </summary>
    Dim QA, INKEY As String
    ''' <summary>
    ''' By the same rule, all three of these are Object.
    ''' </summary>
    Dim C2, C0, C7 As Object
    Dim QB As String
    ''' <summary>
    ''' TTLINE, B, F and K, and the H to J and T to S groups on the next two lines, are all Object.
    ''' </summary>
    Dim TTLINE, B, F, K As Object
    Dim H, A, I, J As Object
    Dim T, L, S As Object

    ''' <summary>
    ''' All four of these names are Object.
    ''' </summary>
    Dim RC, TotCell, Row, column As Object
    ''' <summary>
    ''' All three of these share the Double type.
    ''' </summary>
    Dim Factor3, Div, Mean3 As Double
    Dim Calc, TP As Object
    Dim PageBreak As Integer
    Dim CntLnHdr As Integer
    Dim CntType As Integer
    Dim CntLnCells As Integer
    Dim CntLnStats As Integer
    Dim CntLnFt As Integer
    Dim CntLn As Integer
    Dim CntLn1stPg As Integer
    Dim Dummy As Integer
    Dim PrtSet As Integer
    Dim PadLength As Integer
    Dim Percent As Single
    Dim RowPercent As Single
    Dim ColumnPercent As Single
    Dim ContinuedSW As String
    Dim StatisticsSW As String
    Dim Bformat As String
    Dim StringBreak As String
    Dim Tbrk As String
    Dim Tnum As String
    Dim hit As Boolean

    Dim ALLDONE As Object
    'card reader definitions
    '     variable
    Dim LinNum As Object
    Dim Rename As String, Rtyp As String
    'read
    'report
    'statopt
    'variable
    Dim Corr As Double
    Dim LowValue3 As Double, HighValue3 As Double, TotSum3 As Double
    'report
    ''' <summary>
    ''' Corf and NoCorrf are plain Object fields, not arrays. Only Stdf carries the parentheses.
    ''' </summary>
    Dim Corf As Object
    Dim NoCorrf As Object
    'read
    Dim Sp As Double
    Dim Cases As Object

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method and treat it as outside user
    ''' code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, so managed components are released
        ' then and not during finalization, where they may already be gone. components is Nothing
        ' when the form never created the container, which is why it is checked first.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must run in both cases so that the Form can release its own window handle
        ' and resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
