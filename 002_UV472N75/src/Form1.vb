' Holds the designer-generated side of a Windows Forms form, which frees the form's component
' container on disposal and declares form-level state. The fields include file ids and paths for
' several data files, the unpacked fields of one selection record, counters and running totals for
' a ratio summary, and print and preview paging state. Any of the form's methods can read and
' write these fields, so values persist from one event handler to the next.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Printing
Imports System.Globalization.CultureInfo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose, not from a finalizer, and only if
        ' the designer created one. Forms without components leave it Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is set, so the base Form always releases its
        ' window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and rebinds them if
    ''' a field is reassigned.
    ''' </summary>
    Friend WithEvents txt_chain_to_table_entry As System.Windows.Forms.TextBox
    Friend WithEvents lbl_chain_to_table_entry As System.Windows.Forms.Label
    Friend WithEvents rb_chain_to_table_chain As System.Windows.Forms.RadioButton
    Friend WithEvents rb_chain_to_table_none As System.Windows.Forms.RadioButton
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#Region " Global Variables "
    ''' <summary>
    ''' These status fields are Public, so code outside the form can read and set them through the
    ''' form instance.
    ''' </summary>
    Public Abort As Integer
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer
    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    ''' <summary>
    ''' Short fields accept only -32768 to 32767. VB's default overflow checking raises
    ''' OverflowException on larger assignments.
    ''' </summary>
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer

    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_sales_ratio_report As Short

    Public lsn As Integer
    ''' <summary>
    ''' Dim inside a class declares a Private field, so these fields are visible only within Form1.
    ''' </summary>
    Dim add_in_progress As Boolean
    Dim add_table_nr As Integer
    ''' <summary>
    ''' The reader outlives any single method call, so whichever code opens it must also close it,
    ''' or the file handle stays open.
    ''' </summary>
    Dim sr As System.IO.StreamReader

    Public nr_file_id As String
    Public nr_pathfile As String

    'sales_ratio
    Public sales_ratio_file_id As String
    Public sales_ratio_pathfile As String
    Public sales_ratio_index_lock As Byte
    Public sales_ratio_in_use_flag As Boolean

    Public srl As Integer 'line in table srch
    Public sales_ratio_max_tables As Short
    Public sales_ratio_first_buffer As String
    Public sales_ratio_lock As Byte
    Public sales_ratio_nr As String
    ''' <summary>
    ''' Byte fields hold 0 to 255. Assigning 256 or a negative value throws OverflowException.
    ''' </summary>
    Public sales_ratio_date1 As Byte
    Public sales_ratio_date2 As Byte
    Public sales_ratio_date_yr As Integer
    Public sales_ratio_date_mo As Integer
    Public sales_ratio_date_da As Integer
    Public sales_ratio_user_name As String

    'sales_ratio_data
    Public sales_ratio_data_file_id As String
    Public sales_ratio_data_pathfile As String
    Public sales_ratio_data_in_use_flag As Boolean

    Public srd As Integer 'line in table srch
    Public sales_ratio_data_max_tables As Short
    Public sales_ratio_data_first_buffer As String
    Public srd_card_type As Byte
    Public srd_item_nr As Byte
    Public srd_item_name As String
    Public srd_data_format As String
    Public srd_data_field_size As Short
    Public srd_data_starting_pos As Short


    'sales_ratio_break
    Public sales_ratio_break_file_id As String
    Public sales_ratio_break_pathfile As String
    Public sales_ratio_break_in_use_flag As Boolean
    Public sales_ratio_break_max_tables As Short
    Public sales_ratio_break_first_buffer As String
    Public srt As Integer 'line in table slsr_rep_rec
    Public srt_card_type As Byte
    Public srt_item_nr As Byte
    Public srb As Integer 'line in table break_ptr

    Public sales_ratio_temp_file_id As String
    Public sales_ratio_temp_pathfile As String

    Public sales_ratio_temp_break_file_id As String
    Public sales_ratio_temp_break_pathfile As String

    Public sales_ratio_chi_file_id As String
    Public sales_ratio_chi_pathfile As String

    Public nc_file_id As String
    Public nc_pathfile As String

    Public na_file_id As String
    Public na_pathfile As String


    Public nf_file_id As String     'NF
    Public nf_pathfile As String

    Public selfil_in_use_flag As Boolean
    Public MyPath As String
    Public selfil_file_id As String
    Public data_path As String
    Public exe_path As String
    Public selfil_pathfile As String
    ''' <summary>
    ''' Declared As Object, so this field is late-bound and boxes any value type stored in it.
    ''' </summary>
    Public filechar As Object
    Public fileid As String
    Public u011_pathfile As String
    Public u011_file_id As String
    Dim bypass_buffer As String
    ''' <summary>
    ''' A Font holds an unmanaged GDI handle, so a font that is replaced should be disposed.
    ''' </summary>
    Private printFont As Drawing.Font
    ''' <summary>
    ''' These paging fields keep their values between separate calls, so a multi-page run needs them
    ''' reset before it starts.
    ''' </summary>
    Dim doing_multi_pages As Boolean
    Dim print_page_count As Integer
    Dim line_count As Integer
    Dim line As String
    Dim return_value As String


    Dim pressed_enter_in_nr_box As Boolean
    Dim pressed_enter_in_description_box As Boolean
    Dim set_landscape As Boolean

    Dim selected_assessed_value As Integer
    Dim selected_sales_price As Integer

    Public sl As Integer
    Public selfil_first_buffer As String
    Public selfil_index_lock As Byte
    Public selfil_max_tables As Short
    Public selfil_lock As Byte
    Public selfil_nr As String
    Public selfil_name As String
    Public selfil_date1 As Byte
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

    Private doing_preview As Boolean
    Dim time_to_do_final_totals As Boolean

    ''' <summary>
    ''' Totals are Double, while the per-record values at 145 and 146 are Integer. Adding an Integer
    ''' to a Double widens it without loss.
    ''' </summary>
    Dim TotalAssessedValue As Double
    Dim TotalSalePrice As Double
    Dim SumRatios As Double
    Dim SumSqRatios As Double
    ''' <summary>
    ''' These counters are Integer, so they overflow past 2,147,483,647.
    ''' </summary>
    Dim INV As Integer
    Dim RatiosLT1 As Integer
    Dim RatiosGT1 As Integer
    Dim RatiosEQ1 As Integer
    Dim RatiosLTMean As Integer
    Dim RatiosGTMean As Integer
    Dim RatiosEQMean As Integer
    Dim RecordCount As Integer
    Dim SalesInStudy As Integer
    Dim NumRatios As Integer
    Dim WgtMean As Double
    Dim MeanRatio As Double
    Dim StandardDeviation As Double
    Dim StdDev As Double
    Dim MeanStandardDeviation As Double
    ''' <summary>
    ''' Median and MDN are Single, which keeps about seven significant digits, fewer than the Double
    ''' means and deviations above it.
    ''' </summary>
    Dim Median As Single
    Dim MDN As Single
    Dim NumSmallerRatios As Single
    Dim NumSmallerRatios2 As Single
    Dim NSTD As Double
    Dim CODM As Double
    Dim CODMEAN As Double
    Dim BRO As Double
    Dim SPAN As Double
    Dim BASS As Double
    Dim BSP As Double
    Dim BSU As Double
    Dim RTO As Single
    ''' <summary>
    ''' As a Byte, FactorType holds values from 0 to 255.
    ''' </summary>
    Dim FactorType As Byte
    Dim which_summary_to_print As Integer
    Dim which_break_am_i_on As Integer
    Dim DateItem As Integer
    'Print preview Vars
    Dim ppcnt As Integer
    ''' <summary>
    ''' MaxPcnt, like ppcnt, is Private to the form and starts at zero until code assigns it.
    ''' </summary>
    Dim MaxPcnt As Integer
#End Region
End Class
