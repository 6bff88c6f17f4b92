' Declares the controls and class-wide state of Form3, a Windows Forms window, and releases its
' component container when the form is disposed. Every control field is declared WithEvents, so
' any method with a Handles clause naming one of these controls is bound to that control's event
' for as long as the field holds the object. The fields in the region are class-level, so their
' values persist between calls and any method of the class can read or change them. The Public
' ones can also be read and written by any code that holds a reference to a Form3 instance.
' Dispose frees the container only on an explicit dispose and always hands off to the base form
' afterwards.
Imports System.IO
Imports UniversRtns.GblRtnMod
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds components that need disposal along with the form; it can stay Nothing, which is why
    ''' Dispose tests it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    ''' <summary>
    ''' The 24 txt_line text boxes are declared out of numeric order; declaration order has no
    ''' effect on their position or tab order.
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
    ''' NumericUpDown.Value is a Decimal, so copying it into the Integer fields row or col needs a
    ''' conversion; under VB rounding, a value of 2.5 becomes 2.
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
    Friend WithEvents Button_Pause As System.Windows.Forms.Button
    Friend WithEvents lbl_status As System.Windows.Forms.Label
    Friend WithEvents Button_Step As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' PrintDialog1 and PrintPreviewDialog1 act on a document only through their Document property,
    ''' so they work with PrintDocument1 only once that property points at it.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#Region "Global Variables"
    ''' <summary>
    ''' As Public fields, these can be set by any code holding the form, not just by this class's
    ''' own methods.
    ''' </summary>
    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public univers_data_file_id As String
    Public univers_data_pathfile As String
    Public univers_data_in_use_flag As Boolean
    Public ud As Integer
    Public univers_data_max_tables As Short
    Public univers_data_first_buffer As String
    Public current_command_seq_nr As Integer
    Public current_command_line As String
    Public card_item_string As String
    ''' <summary>
    ''' card_item_integer is a Short, so it holds -32768 to 32767; assigning 40000 to it raises an
    ''' OverflowException under default checking instead of wrapping.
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
    ''' Abort, ErStat, EOFile and Eoc are Integers rather than Booleans, so any nonzero value counts
    ''' as True when one is used directly in an If.
    ''' </summary>
    Public Abort As Integer
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer
    Public b_series_card_present As Boolean

    ''' <summary>
    ''' These private temp fields are shared across methods rather than declared locally, so a value
    ''' left by one method is still there when the next method reads it.
    ''' </summary>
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
    Private disp_error_msg_txt As String
    Private disp_error_msg_variable As String
    ''' <summary>
    ''' Only this bypass flag is Public; bypass_find_label_err_msg is Private and can be changed
    ''' only from inside the class.
    ''' </summary>
    Public bypass_find_storage_err_msg As Boolean
    Private bypass_find_label_err_msg As Boolean
    Private doing_a_copy_cmd As Boolean
    Private found_table_lookup_error As Boolean
    Private how_many_get_selfils As Integer
    Public update_database As Boolean

    Private row As Integer
    Private col As Integer
    Private ele As Integer
    Private temp_buffer As String
    Private print_file_open As Boolean
    Private my_path As String
    Private print_file_id As String
    Private file_id As String
    Private print_pathfile As String

    ''' <summary>
    ''' sw stays Nothing until a StreamWriter is assigned, so writing through it before then raises
    ''' a NullReferenceException.
    ''' </summary>
    Private sw As IO.StreamWriter
    Private print_buffer As String
    Private last_print_pos As Integer
    Private print_temp_format As String
    Private first_half_header As String
    Private second_half_header As String

    'start of VGCOM declarations and functions
    Private Msg1 As String
    Private Msg As String
    Private ErrCode As Integer
    Private TMP As String
    Private RWFLAG As Integer
    Private WritMode As Integer

    Private doing_preview As Boolean

    ''' <summary>
    ''' linesPerPage, yPos, leftMargin and topMargin are Single because System.Drawing page
    ''' coordinates and font heights are floating-point values.
    ''' </summary>
    Private linesPerPage As Single
    Private yPos As Single
    Private count As Integer
    Private leftMargin As Single
    Private topMargin As Single
    Private current_pen As Pen
    Private sketch_x As Single
    Private sketch_y As Single
    Private sketch_width As Single
    Private sketch_height As Single
    Private did_one_s_line As Boolean
    Private doing_multi_pages As Boolean
    Private print_page_count As Integer
    Private line_count As Integer
    Private line As String
    Private DateItem As Integer
    Private ppcnt As Integer
    Private MaxPcnt As Integer

    Private printFont As Font
    ''' <summary>
    ''' font_height and font_width are Public, so other code can read them once they are set.
    ''' </summary>
    Public font_height As Single
    Public font_width As Single
    Private OutputFile As Integer
    Private PrtOpen As Integer
    Private PrtErr As Integer
    Private PrtFile As Integer
    Private PrtSet As Integer

    Private dummy As Integer
    Private test_count As Integer
    Private which_card As Short
    Private which_factor As Integer
    Private temp_export_field As String
    Private temp_series_card As Byte
    Private update_live_data_text As String
    Private temp_cat_name As String
    Private starting_remark As Integer

    Private fatal_error_msg As Boolean

    Private univers_generate_pathfile As String
    Private univers_generate_file_id As String
    Private generate_string As String
    Private gen_card As Integer
    Private gen_item As Integer
    Private gen_rcd_count As Integer
    Private gen_rcd_lgth As Short
    Private gen_first_rcd As String

    Private univers_nbhd_pathfile As String
    Private univers_nbhd_file_id As String
    Private nbhd_string As String
    Private nbhd_card As Integer
    Private nbhd_item As Integer
    Private nbhd_len As Integer
    Private nbhd_rcd_count As Integer
    Private nbhd_rcd_lgth As Short
    Private nbhd_first_rcd As String

    Private row_value As Integer
    Private col_value As Integer
    Private display_string As String

    'UV240 original item MAXCNTR
    Private CLUST_FLG As Integer
    Private CUR_CLUST As Integer
    Private TOT_CLUST As Integer
    Private ACTIV_FLG As Integer
    Private SAV_CSR As Integer
    Private SAV_COL As Integer
    Private CSRLIN As Integer
    Private SingleNbhdGrp As Integer
    Private Printer As Integer
    ''' <summary>
    ''' In VB.NET a Long is 64 bits, so CL_START, CL_ITER and NO_REC range far beyond the 32-bit
    ''' Integer limit of 2147483647.
    ''' </summary>
    Private CL_START As Long
    Private CL_ITER As Long
    Private CL_COMP As Integer
    Private CL_NDX As String
    Private CL_NO As String
    Private CL_STOP As Integer
    Private NO_COMP As Integer
    Private MaxDist As Single
    Private SplitChar As Integer
    Private NO_SALES As Integer
    Private existing_sales_set_len As Short
    Private CreatDate As String
    Private TOT_LEN As Integer
    Private Hdr2temp As String
    Private WritFlg As Integer
    Private NO_REC As Long
    Private PRT_ID As Integer
    Private Q As String
    Private INKEY As String
    Private ContinueRun As Integer
    Private Exitrun As Integer
    Private PauseRpt As Integer

    'UV246 & UV252_2 variables
    Private CrdType As Integer
    Private Itype As Integer
    Private Mask As String
    Private FMTNO As String

    'UV246 & UV252_2
    Private LocalERR, LocalERL As Object
    Private LocalMsg As String
    Private CT As String

    'UniCALC variables
    Private HEAD1 As String
    Private nbhd_ix As Integer
    Private nbhd_grp_ix As Integer
    Private NO_FAC As Integer
    Private NO_SFAC As Integer
    Private Tbl As String
    Private OnlineCompFlag As Integer
    ''' <summary>
    ''' file14_rcd_len and file15_rcd_len share the single As Integer clause and are both Integer.
    ''' </summary>
    Private file14_rcd_len, file15_rcd_len As Integer

    'UV240 original item MAXRPT
    Private SALE_REC As String
    ''' <summary>
    ''' The same rule makes both TDIST and T_DIST Single, and it also makes Lambda, RawDist and Dist
    ''' Single on the line below.
    ''' </summary>
    Private TDIST, T_DIST As Single
    Private Oflow_flg As Integer
    Private Lambda, RawDist, Dist As Single
    Private Init As Integer
    Private CRTLine As Integer
    Private MaxItems As Integer
    Private ItemsProcessed As Integer
    Private ADJUSTMENT As Single
    Private Offset As Integer
    Private WGT_ESTIM, MKT_ESTIM As Single
    Private AvgAdjSale, AvgStdDev, COV As Single
    ''' <summary>
    ''' The names split by their As clauses: FCC and NumSales are Integer, and TOT_WGT is Single.
    ''' </summary>
    Private FCC, NumSales As Integer, TOT_WGT As Single
    Private TotAdjSale, TotAdjSaleSq As Single
    Private MKT_TOT, KOUNT As Integer

    ''' <summary>
    ''' Because response is an Object, member calls on it are late-bound and are resolved only at
    ''' run time.
    ''' </summary>
    Private response As Object
    Private format_nr As Integer
    Private TotRatioEst, TotRatioEstSq, TotRatioAbt1Sq As Single
    Private NumRatios As Integer
    Private AvgRatioEst, RatioStdDev, StdDevAbout1 As Single
#End Region

    ''' <summary>
    ''' This attribute makes the debugger step over Dispose instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing is True on an explicit Dispose call and False on the finalizer path. AndAlso
        ' skips the container in both of these cases: when disposing is False, and when the
        ' container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, even when the container was skipped, so the form's window
        ' handle and child controls are still released.
        MyBase.Dispose(disposing)
    End Sub
End Class
