' Holds the designer half of a Windows Forms form: it releases the designer component container on
' dispose, declares the form's event-bound controls, and keeps a large set of public fields as
' shared state. The controls and fields carry no logic of their own. Because the fields are
' Public, any code holding the form can read or change them, and nothing here checks their values.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only a managed dispose (disposing True) touches the container, since during finalization
        ' other managed objects may already be gone. components stays Nothing when the form owns
        ' no container-held components, hence the null check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the form's window handle and child controls are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events, and assigning a new instance
    ''' to a field moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents cb_ct9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ct1 As System.Windows.Forms.CheckBox
    Friend WithEvents gb_cn As System.Windows.Forms.GroupBox
    Friend WithEvents cb_cn9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' RadioButtons exclude each other only among siblings of the same parent, so these two toggle
    ''' each other only if they share a container.
    ''' </summary>
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents txt_selfil_access_key As System.Windows.Forms.TextBox
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so storing it in a Byte field such as ud_static_set needs
    ''' a conversion that throws OverflowException above 255 or below 0.
    ''' </summary>
    Friend WithEvents num_static_set As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lbl_generate_error As System.Windows.Forms.Label

#Region " universe data "
    Public something_changed As Boolean
    Public flash_error As Boolean

    Public univers_data_file_id As String
    Public univers_data_pathfile As String
    Public univers_data_in_use_flag As Boolean
    Public ud As Integer
    Public univers_data_max_tables As Short
    Public univers_data_first_buffer As String
    ''' <summary>
    ''' An array declared without bounds is Nothing until assigned or ReDim'd, so indexing
    ''' univers_data before that throws NullReferenceException.
    ''' </summary>
    Public univers_data() As String

    ''' <summary>
    ''' Five groups of fields, suffixed 1 to 5, each hold the same six values (card type, item
    ''' number, factor name, factor type, factor format, format places). ud_factor_types sits among
    ''' them but has no suffix. The Byte fields reject values outside 0 to 255 when converted.
    ''' </summary>
    Public ud_card_type1 As Byte
    Public ud_item_nr1 As Byte
    Public ud_factor_name1 As String
    Public ud_factor_types() As String
    Public ud_factor_type1 As Byte
    Public ud_factor_format1 As Byte
    Public ud_format_places1 As Byte

    Public ud_card_type2 As Byte
    Public ud_item_nr2 As Byte
    Public ud_factor_name2 As String
    Public ud_factor_type2 As Byte
    Public ud_factor_format2 As Byte
    Public ud_format_places2 As Byte

    Public ud_card_type3 As Byte
    Public ud_item_nr3 As Byte
    Public ud_factor_name3 As String
    Public ud_factor_type3 As Byte
    Public ud_factor_format3 As Byte
    Public ud_format_places3 As Byte

    Public ud_card_type4 As Byte
    Public ud_item_nr4 As Byte
    Public ud_factor_name4 As String
    Public ud_factor_type4 As Byte
    Public ud_factor_format4 As Byte
    Public ud_format_places4 As Byte

    Public ud_card_type5 As Byte
    Public ud_item_nr5 As Byte
    Public ud_factor_name5 As String
    Public ud_factor_type5 As Byte
    Public ud_factor_format5 As Byte
    Public ud_format_places5 As Byte

    Public ud_static_set As Byte

#End Region

#Region " static fincs vars "
    Public ud_sf_access_key As Short
    Public ud_sf_low_value As String
    Public ud_sf_high_value As String
    Public ud_sf_find_nr As Short
    Public ud_sf_search1 As String
    Public ud_sf_search2 As String
    Public ud_sf_search3 As String
    Public ud_sf_search4 As String
    Public ud_sf_search5 As String
    Public ud_sf_card_type1 As Byte
    Public ud_sf_card_type2 As Byte
    Public ud_sf_card_type3 As Byte
    Public ud_sf_card_type4 As Byte
    Public ud_sf_card_type5 As Byte
    Public ud_sf_card_nr As Byte
    Public ud_sf_set_nr As Byte
    ''' <summary>
    ''' Each of these search arrays is Nothing until sized, and nothing here ties their lengths to
    ''' one another.
    ''' </summary>
    Public ud_sf_srch_card_type() As Byte
    Public ud_sf_srch_item_nr() As Byte
    Public ud_sf_srch_condition() As Byte
    Public ud_sf_srch_relation() As Byte
    Public ud_sf_srch_string() As String
    Public disp_ud_sf_srch_line() As String
#End Region

    ''' <summary>
    ''' Unlike the fields above, these are Private, so only the form's own code can reach them.
    ''' </summary>
    Private print_line_lgth_error As Boolean
    Private temp_byte As Byte
    Private temp_buffer As String


End Class
