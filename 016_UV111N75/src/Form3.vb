' Holds the designer-managed half of a Windows Forms form: it disposes the designer's component
' container together with the form, and it declares the shared state fields that the rest of this
' Partial class reads and writes. Nothing here assigns those fields, so each starts at its type's
' default (0, False, Nothing or an empty Point) until other members set it, and the Public ones
' can also be set from outside the form.
Imports btrnet
Imports UniversRtns
Imports Microsoft.VisualBasic.DateAndTime
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True, which is an explicit Dispose call
        ' rather than finalization, and only if it was ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must run on both paths so the form releases its own window and resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Both flags are declared in one statement and start as False.
	''' </summary>
	Public something_changed, flash_error As Boolean
	''' <summary>
	''' A Byte holds only 0 to 255, so assigning a larger value throws an overflow error.
	''' </summary>
	Dim temp_byte As Byte
	' the temp buffer will be what SHOULD be written to the disk image 
	Dim temp_buffer As String
	Dim start_pos As Integer
	Dim hold_text As String
	Dim hold_label_text As String
	Dim hold_item_nr As String
	Dim doing_populate As Boolean

	Public Abort As Integer
	Public ErStat As Integer
	Public ErMsg As String
	Public EOFile As Integer
	Public Eoc As Integer
	Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer
    Public record_not_found As Boolean
    Public user_abort As Boolean
    Public lsn As Integer

    Public u011_pathfile As String
    Public u011_file_id As String
    ''' <summary>
    ''' These Short fields hold only -32768 to 32767.
    ''' </summary>
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_univers_index_report As Short

    Public op_code As Short

    Public b_series_card_present As Boolean
    Public b_series_card As Integer

    Public first_get_next As Boolean

    'Following Fields are for the ONLY_10_FIELDS version.
    Dim textbox_size As Integer
    Dim current_field As Integer
    Dim current_x As Integer
    Dim current_y As Integer
    ''' <summary>
    ''' Each of these Point structures starts at (0,0), not Nothing.
    ''' </summary>
    Dim current_location As Point
    Dim label_location As Point
    Dim box_location As Point
	''' <summary>
	''' The thirty-eight fields numbered 1 to 38 are separate fields, not an array, so they can't be
	''' indexed in a loop.
	''' </summary>
	Dim hold_textbox1 As String
	Dim hold_textbox2 As String
	Dim hold_textbox3 As String
	Dim hold_textbox4 As String
	Dim hold_textbox5 As String
	Dim hold_textbox6 As String
	Dim hold_textbox7 As String
	Dim hold_textbox8 As String
	Dim hold_textbox9 As String
	Dim hold_textbox10 As String
	Dim hold_textbox11 As String
	Dim hold_textbox12 As String
	Dim hold_textbox13 As String
	Dim hold_textbox14 As String
	Dim hold_textbox15 As String
	Dim hold_textbox16 As String
	Dim hold_textbox17 As String
	Dim hold_textbox18 As String
	Dim hold_textbox19 As String
	Dim hold_textbox20 As String
	Dim hold_textbox21 As String
	Dim hold_textbox22 As String
	Dim hold_textbox23 As String
	Dim hold_textbox24 As String
	Dim hold_textbox25 As String
	Dim hold_textbox26 As String
	Dim hold_textbox27 As String
	Dim hold_textbox28 As String
	Dim hold_textbox29 As String
	Dim hold_textbox30 As String
	Dim hold_textbox31 As String
	Dim hold_textbox32 As String
	Dim hold_textbox33 As String
	Dim hold_textbox34 As String
	Dim hold_textbox35 As String
	Dim hold_textbox36 As String
	Dim hold_textbox37 As String
	Dim hold_textbox38 As String
	Dim update_live_data_text As String
	Dim which_card As Integer
	Dim which_item As Integer
	Dim temp_export_field As String
	Dim temp_cat_name As String
	Dim temp_integer_string As String
	Dim temp_single_string As String
	Dim temp_double_string As String
	Dim temp_true_integer_string As String
	Dim failed_range_check As Boolean
	''' <summary>
	''' Its default of 0 matches no named MsgBoxResult value until a message box result is stored.
	''' </summary>
	Dim range_response As MsgBoxResult

	Public enable_box As Boolean

End Class
