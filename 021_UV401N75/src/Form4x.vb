<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form4x
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed objects are released only when disposing is True. When called from a finalizer
        ' they may already have been collected.
        If disposing Then
            ' components stays Nothing unless something assigns a container, so it is checked
            ' before Dispose is called on it.
            If (Not (components) Is Nothing) Then
                ' Disposing the container also disposes each component that was added to it.
                ' Controls in the form's Controls collection are released by MyBase.Dispose
                ' instead.
                components.Dispose()
            End If
        End If
        ' The base Form must run in both cases to release its window handle and its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a different object to a WithEvents field detaches its Handles-clause handlers from
    ''' the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    ''' <summary>
    ''' A PrintDocument raises PrintPage once per page and goes on only while the handler sets
    ''' e.HasMorePages to True. Page and line counters kept in fields therefore carry over from one
    ''' run to the next unless they are reset before each run.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' A PrintDialog applies the user's printer choice only to the PrintDocument or PrinterSettings
    ''' assigned to it. ShowDialog returns DialogResult.OK only when the user confirms.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting Enabled to False on a GroupBox also disables every control placed inside it.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons with AutoCheck True clear each other only within the same parent container.
    ''' Read/write and read-only exclude each other only if they share a parent.
    ''' </summary>
    Friend WithEvents rb_rw_read_write As System.Windows.Forms.RadioButton
    Friend WithEvents rb_rw_read_only As System.Windows.Forms.RadioButton
    Friend WithEvents gb_cn As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The nine check boxes cb_cn1 through cb_cn9 are separate fields, not an array, so code that
    ''' visits each one must name all nine. The same holds for cb_ct1 through cb_ct9.
    ''' </summary>
    Friend WithEvents cb_cn9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn1 As System.Windows.Forms.CheckBox
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents gb_ct As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents labelxx As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cb_ct9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Text is always a String, so a number typed here must be converted before arithmetic.
    ''' Converting text that is not numeric, such as CShort("abc"), throws InvalidCastException.
    ''' </summary>
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_access_key As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents gb_selfil_selection As System.Windows.Forms.GroupBox
    Friend WithEvents gb_cross_tabs_selection As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A ListBox reports SelectedIndex -1 and SelectedItem Nothing when no line is selected.
    ''' </summary>
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents gb_sample_rate As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A TextBox does no range checking of its own. Any limit on the value typed here holds only if
    ''' the code that reads Text enforces it.
    ''' </summary>
    Friend WithEvents txt_sample_rate_2_32767 As System.Windows.Forms.TextBox
    Friend WithEvents rb_sample_rate_2_32767 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_sample_rate_all As System.Windows.Forms.RadioButton
    Friend WithEvents gb_chain_to_table As System.Windows.Forms.GroupBox
    Friend WithEvents txt_chain_to_table_entry As System.Windows.Forms.TextBox
    Friend WithEvents lbl_chain_to_table_entry As System.Windows.Forms.Label
    Friend WithEvents rb_chain_to_table_chain As System.Windows.Forms.RadioButton
    Friend WithEvents rb_chain_to_table_none As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A PrintPreviewDialog draws its pages by running the PrintPage events of the PrintDocument
    ''' assigned to it. The printing code therefore runs once for the preview and again when the
    ''' pages go to a printer.
    ''' </summary>
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    ''' <summary>
    ''' A ToolTip shows text only for controls given one through SetToolTip, and one ToolTip can
    ''' serve every control on the form.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Value must stay between Minimum and Maximum. With Maximum 100, setting Value to 101 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ComboBox reports SelectedIndex -1 when nothing is chosen. Unless DropDownStyle is
    ''' DropDownList, Text can hold typed text that matches no item.
    ''' </summary>
    Friend WithEvents cbo_srch_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type3 As System.Windows.Forms.ComboBox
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
    ''' The seven vertical break boxes and the six horizontal break boxes below are separate TextBox
    ''' fields declared out of numeric order, so code that walks them must name each one.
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
    ''' cb_frequency1 through cb_frequency7 are seven check boxes, the same count as the vertical
    ''' break text boxes. Each Checked value starts False unless the designer or code sets it.
    ''' </summary>
    Friend WithEvents cb_frequency7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_frequency1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Each name takes its own As clause, so all of these are Integer except ErMsg. Being Public,
    ''' they can be changed from outside the form.
    ''' </summary>
    Public Abort As Integer, ErStat As Integer, ErMsg As String, EOFile As Integer, Eoc As Integer, b_max_base_rcds As Integer, b_processed_count As Integer
    ''' <summary>
    ''' A Boolean field starts as False until code assigns it, as do the other Boolean flags below.
    ''' </summary>
    Public b_series_card_present As Boolean

    ''' <summary>
    ''' Class-level String fields start as Nothing. Calling a member such as Length or Trim on one
    ''' before it is assigned throws NullReferenceException.
    ''' </summary>
    Dim temp_string As String
    Dim temp_string_diff As Integer
    ''' <summary>
    ''' This is a Short, so it holds only -32768 to 32767, not the full Integer range.
    ''' </summary>
    Dim temp_integer As Short
    Dim temp_integer_string As String
    ''' <summary>
    ''' Integer holds about minus to plus 2.1 billion. CInt rounds halves to even, so CInt(2.5)
    ''' gives 2 and CInt(3.5) gives 4, and CShort rounds the same way for temp_integer.
    ''' </summary>
    Dim temp_true_integer As Integer
    Dim temp_true_integer_string As String
    ''' <summary>
    ''' A Single keeps about seven significant digits, so 123456789 stored here reads back as
    ''' 123456792.
    ''' </summary>
    Dim temp_single As Single
    Dim temp_single_string As String
    ''' <summary>
    ''' A Double keeps about fifteen significant digits, but 0.1 + 0.2 is not exactly 0.3, so
    ''' comparing computed Double values with = can fail.
    ''' </summary>
    Dim temp_double As Double
    Dim temp_double_string As String
    Dim temp_format As String
    Dim temp_field As String
    ''' <summary>
    ''' Byte holds 0 to 255 with no sign, and CByte(256) and CByte(-1) both throw OverflowException.
    ''' </summary>
    Dim temp_byte As Byte

    Dim disp_error_msg_txt As String
    Dim disp_error_msg_variable As String

    ''' <summary>
    ''' Public lets code outside the form set this flag, while the Dim fields around it are Private
    ''' to the class.
    ''' </summary>
    Public bypass_find_storage_err_msg As Boolean

    Dim bypass_find_label_err_msg As Boolean
    Dim doing_a_copy_cmd As Boolean
    Dim found_table_lookup_error As Boolean

    ''' <summary>
    ''' Integer fields start at 0, so this count begins at zero in each new instance of the form.
    ''' </summary>
    Dim how_many_get_selfils As Integer

    ''' <summary>
    ''' Private and Dim mean the same at class level. These fields belong to one form instance, so a
    ''' second instance keeps its own print state.
    ''' </summary>
    Private print_file_open As Boolean
    Private my_path As String
    Private print_file_id As String
    Private file_id As String
    Private print_pathfile As String
    ''' <summary>
    ''' StreamWriter buffers its output until Flush or Close, and the Dispose override does not
    ''' close it.
    ''' </summary>
    Dim sw As System.IO.StreamWriter
    Private print_buffer As String
    Private last_print_pos As Integer
    Private print_temp_format As String
    Private first_half_header As String
    Private second_half_header As String
    Private disp_index As Integer
    ''' <summary>
    ''' No As clause, so this and the other untyped fields in this class are Object. Arithmetic on
    ''' them is resolved at run time, and the file compiles only with Option Strict Off.
    ''' </summary>
    Dim last_ms_time
    Dim diff_ms_time
    Dim ms_time
    Dim user_abort As Boolean
    Dim processed_quit As Boolean
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''Table Statistics Section
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private FactorType As Byte
    Private which_summary_to_print As Integer
    Private which_break_am_i_on As Integer
    Private DateItem As Integer
    Private ppcnt As Integer
    Private MaxPcnt As Integer
    Private print_page_count As Integer
    Private line_count As Integer
    Private line As String
    Private return_value As String
    Private set_landscape As Boolean

    Private time_to_do_final_totals As Boolean
    ''' <summary>
    ''' The Dispose override releases only components, so a Font kept in this field is not disposed
    ''' with the form.
    ''' </summary>
    Private printFont As System.Drawing.Font

    ''' <summary>
    ''' Any code holding the form instance can read and write these Public fields, so each holds
    ''' whatever was last assigned from inside or outside the form.
    ''' </summary>
    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public sl As Integer
    Public selfil_first_buffer As String
    ''' <summary>
    ''' selfil_index_lock and selfil_lock are Byte and hold only 0 to 255. selfil_max_tables is a
    ''' Short and is capped at 32767.
    ''' </summary>
    Public selfil_index_lock As Byte
    Public selfil_max_tables As Short
    Public selfil_lock As Byte
    Public selfil_nr As String
    Public selfil_name As String
    ''' <summary>
    ''' selfil_date1 and selfil_date2 are Byte and hold 0 to 255, while the year, month and day
    ''' fields below are Integer.
    ''' </summary>
    Public selfil_date1 As Byte
    Public selfil_date2 As Byte
    Public selfil_date_yr As Integer
    Public selfil_date_mo As Integer
    Public selfil_date_da As Integer
    ''' <summary>
    ''' selfil_access_key is a Short and holds -32768 to 32767. Each disp_ String field is a
    ''' separate value, so assigning the numeric field beside it does not change it.
    ''' </summary>
    Public selfil_access_key As Short
    Public disp_selfil_access_key As String
    Public selfil_low_value As String
    Public disp_selfil_low_value As String
    Public selfil_high_value As String
    Public disp_selfil_high_value As String
    Public disp_selfil_card_type As String
    Public disp_selfil_set_nr As String
    Public disp_selfil_card_nr As String
    ''' <summary>
    ''' Short holds -32768 to 32767. Converting a larger number into it throws OverflowException.
    ''' </summary>
    Public selfil_nr_of_finds As Short
    ''' <summary>
    ''' These Byte flags hold 0 to 255, and assigning a value outside that range through CByte
    ''' throws OverflowException.
    ''' </summary>
    Public selfil_read_write_flag As Byte
    Public disp_selfil_read_write_flag As String
    Public selfil_table_dept_security As Byte
    Public selfil_table_read_write_security As Byte

    Dim doing_preview As Boolean
    Dim found_duplicate_storage As Boolean
    Dim temp_cat_name As String
    Dim allow_update As Boolean


    ''''''''''''''''''''''Table Frequencies Variables'''''''''''''''''''''''''''''''''''
    '''''Form Variables'
    Dim DIFF As Double
    Dim CntSelFilCalls As Integer
    Dim S_FIND1 As Double
    Dim FIRST As Integer
    Dim Msg As String
    Dim AFLAG As Integer
    Dim QA As String
    Dim INKEY As String
    ''' <summary>
    ''' Because C2, C0 and C7 are Object, each keeps the run-time type of the value last stored. A
    ''' comparison with = is resolved by whatever type each one holds at that moment.
    ''' </summary>
    Dim C2
    Dim C0
    Dim C7
    Dim QB As String
    Dim TTLINE
    ''' <summary>
    ''' F, K and A are Object too. With Option Strict Off, a String such as "5" stored in one is
    ''' converted when used in arithmetic, so "5" + 1 gives 6, while text that is not a number
    ''' throws InvalidCastException.
    ''' </summary>
    Dim F
    Dim K
    Dim A
    ''' <summary>
    ''' Factor3, Div and Mean3 are Double. A Double division by zero gives Infinity, or NaN for 0 /
    ''' 0, and raises no exception.
    ''' </summary>
    Dim Factor3 As Double
    Dim Div As Double
    Dim Mean3 As Double
    Dim Calc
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
    ''' <summary>
    ''' Single keeps about seven significant digits, so percentages stored here carry only that
    ''' precision.
    ''' </summary>
    Dim Percent As Single
    ''' <summary>
    ''' RowPercent and ColumnPercent are Single like Percent, so 1 / 3 stored here keeps about
    ''' 0.3333333.
    ''' </summary>
    Dim RowPercent As Single
    Dim ColumnPercent As Single
    Dim ContinuedSW As String
    Dim StatisticsSW As String
    Dim Bformat As String
    Dim StringBreak As String
    Dim Tbrk As String
    Dim Tnum As String
    Dim hit As Boolean
    Dim LinNum
    Dim Rename As String
    Dim Rtyp As String
    Dim Corr As Double
    Dim LowValue3 As Double
    Dim HighValue3 As Double
    ''' <summary>
    ''' TotSum3 is a Double, so adding many values into it builds up rounding error in the last
    ''' digits.
    ''' </summary>
    Dim TotSum3 As Double
    Dim Sp As Double
#End Region

End Class
