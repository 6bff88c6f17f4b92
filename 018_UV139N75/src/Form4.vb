Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.IO.MemoryMappedFiles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. On a finalizer call other
        ' managed objects may already be collected, so only the base class runs.
        If disposing Then
            ' components stays Nothing when the designer added no component needing a container,
            ' hence the check.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form releases its window handle and child controls here, so it runs last and on
        ' both paths.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents num_ab3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_ab2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents num_ab1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_item_name4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_item_name3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_item_name2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_item_name1 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cbo_srch_item_nr4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
#End Region
    Public Abort As Int32
    Public ErStat As Int32
    Public ErMsg As String
    Public EOFile As Int32
    Public Eoc As Int32
    Public b_max_base_rcds As Int32 ' used to display total number of cards in file and
    ' also how many were selected
    Public b_processed_count As Int32  ' used to display total number of cards in file and
    ' also how many were selected

    Public b_series_card_present As Boolean

    'Used to hold temp values for manipulation
    Dim temp_string As String
    Dim temp_string_diff As Integer
    ''' <summary>
    ''' Despite the name this is a 16-bit Short, range -32768 to 32767. temp_true_integer below is
    ''' the 32-bit Integer.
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
    ''' A Byte, 0 to 255, with the same overflow rule as the Byte arrays below.
    ''' </summary>
    Dim temp_byte As Byte
    Dim disp_error_msg_txt As String 'non window display (no caption)
    Dim disp_error_msg_variable As String
    Public bypass_find_storage_err_msg As Boolean
    Dim bypass_find_label_err_msg As Boolean
    Dim doing_a_copy_cmd As Boolean
    Dim found_table_lookup_error As Boolean
    Private how_many_get_selfils As Int32

    Private print_file_open As Boolean
    Private my_path As String
    Private print_file_id As String
    Private file_id As String
    Private print_pathfile As String
    Private sw As StreamWriter
    Private print_buffer As String
    Private last_print_pos As Int32
    Private print_temp_format As String
    Private first_half_header As String
    Private second_half_header As String
    Private disp_index As Int32
    ''' <summary>
    ''' These times are held as Object rather than a numeric type, so subtracting them is late-bound
    ''' and checked only at run time.
    ''' </summary>
    Private last_ms_time As Object
    Private diff_ms_time As Object
    Private ms_time As Object
    Private user_abort As Boolean
    Private processed_quit As Boolean
    Dim FactorType As Byte
    Dim which_summary_to_print As Integer
    Private which_break_am_i_on As Integer
    Dim DateItem As Integer
    Dim ppcnt As Integer
    ''' <summary>
    ''' All three names share the trailing As Integer, so each is a 32-bit Integer. In VB.NET a
    ''' comma list takes the type written after the last name.
    ''' </summary>
    Dim MaxPcnt, print_page_count, line_count As Integer
    ''' <summary>
    ''' Both line and return_value are String for the same reason.
    ''' </summary>
    Dim line, return_value As String
    Dim set_landscape As Boolean
    Dim time_to_do_final_totals As Boolean
    Private printFont As System.Drawing.Font
    Private median_count As Integer

    'SELFIL FIELDS
    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public sl As Int32 ' selfil index
    Public selfil_first_buffer As String
    Public selfil_index_lock As Byte
    ''' <summary>
    ''' A Short as well, limited to 32767 tables.
    ''' </summary>
    Public selfil_max_tables As Short
    Public selfil_lock As Byte '1 byte  Second Byte
    Public selfil_nr As String '     3 bytes
    'first byte type of character
    Public selfil_name As String '     2 bytes
    '2 characters, if a-v, first digit is (a-v) - 96
    '  second digit is 0 - 9
    Public selfil_date1 As Byte '    1 byte ' packed date
    Public selfil_date2 As Byte '    1 byte ' packed date
    Public selfil_date_yr As Int32
    Public selfil_date_mo As Int32
    Public selfil_date_da As Int32
    ''' <summary>
    ''' A Short holds at most 32767, so any four-digit key up to 9999 fits, while values above 32767
    ''' overflow.
    ''' </summary>
    Public selfil_access_key As Short ' positions 1-4
    Public disp_selfil_access_key As String
    Public selfil_low_value As String '     x bytes
    Public disp_selfil_low_value As String
    Public selfil_high_value As String '    x bytes
    Public disp_selfil_high_value As String
    Public disp_selfil_card_type As String
    Public disp_selfil_set_nr As String
    Public disp_selfil_card_nr As String
    ''' <summary>
    ''' Also a Short, so a count above 32767 overflows.
    ''' </summary>
    Public selfil_nr_of_finds As Short
    Public selfil_read_write_flag As Byte
    Public disp_selfil_read_write_flag As String
    Public selfil_table_dept_security As Byte
    Public selfil_table_read_write_security As Byte
    Private doing_preview As Boolean

    Private found_duplicate_storage As Boolean  'Checks for duplicate storage of section fld

    Dim KS As Single 'AUXILIARY STRUTURE
    Dim VF12 As Single 'VARIANCE OF F1OBS * F2OBS - F1PRE * F2PRE
    Dim TDIFF As Double 'TOTAL DIFF BETWEEN  ADJUSTED DATA BASE AND pre-bid
    Dim SDAD As Double '  SUM OF DATA BASE CARDS (ATND) ADJUSTED FOR ALL SIGNS
    ''' <summary>
    ''' Single keeps about seven significant digits, so a reciprocal stored here is rounded more
    ''' coarsely than the Double totals it may be combined with.
    ''' </summary>
    Dim INVF1 As Single ' INVERCE OF F1PRE
    Dim INVF2 As Single 'INVERCE OF F2PRE
    Dim TDENO As Double
    Dim TNUMO As Double
    Dim INV12 As Single
    Dim F1OBS As Double ' OBSERVED FACTOR, SUM F1 DIVIDED BY SUM ADBO
    Dim F2OBS As Double ' OBSERVED FACTOR, SUM F2 DIVIDED SY SUM ADB0
    Dim SDPD As Double ' SUM OF POST CARDS, PDO
    Dim TPDIF As Double
    Dim DIFF As Double
    ''' <summary>
    ''' Kept as text, so using it as a number needs an explicit conversion.
    ''' </summary>
    Dim PND As String ' ABSOLUTE PERCENT DIFFERENCE
    Dim PPND As String ' PERCENT CHANGE FROM PREBID TO POST
    Dim AH1 As Single 'ADJ BASE
    Dim AH2 As Single 'ADJ BASE CARDS OF SERIES 2
    Dim AH3 As Single 'ADJ BASE CARDS OF SERIES 3
    Dim PDIF As Double 'PERCENT DIFFERENCE
    Dim PH1 As Single 'POST BASE
    Dim PH2 As Single 'POST BASE CARDS OF SERIES 2
    Dim PH3 As Single 'POST BASE CARDS OF SERIES 3
    Dim PctPrintCount As Single  ' Percent of bid select count
    Dim DNO As Int32 ' 'DUMMY NUMERIC OBSERVED VALUES
    Dim NUO As Int32 ' 'NUMBER OF USABLE OBSERVED VALUES
    Dim PLEN As Int32 ' 'LENGTH OF THE PROFILE
    Dim VLD1 As Int32 'numbers of pairs OF VALUES, THATTHEY CAN BE
    ' ' 'USED IN REGRESSON
    Dim temp_export_field As Object
    Dim temp_cat_name As String
    Private allow_update As Boolean


End Class
