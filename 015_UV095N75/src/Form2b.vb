' Declares the designer-managed part of a Windows Forms dialog and the private state it shares
' with the rest of the partial class. The controls are a selection block (low and high values, an
' access-key list and a number-of-finds box), three group boxes of nine check boxes each with an
' all/select radio pair, a read-only versus read-write choice, single-row search fields, and a
' list of search conditions. Option Strict forces explicit conversions when text from these boxes
' is turned into numbers or bytes. Dispose releases the component container before the base form
' tears down its window and child controls.
Option Explicit On
Option Strict On
Imports UniversRtns

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2b
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing when the designer created no components that need it, and
        ' managed objects are released only when disposing is True, not on the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must always run, even when the container is Nothing, so the form's own
        ' handle and controls are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any Sub in this class bind to a control's events with a Handles
    ''' clause and exposes the control to the rest of the assembly.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lb_selfil_access_key As System.Windows.Forms.ListBox
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    Friend WithEvents gb_sn As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons that share a container are mutually exclusive, so this pair inside gb_sn lets
    ''' the user choose either all or a selected set, never both.
    ''' </summary>
    Friend WithEvents rb_sn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_sn_all As System.Windows.Forms.RadioButton
    Friend WithEvents cb_sn2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The nine cb_sn boxes are declared in reverse order, so their numbers, not their declaration
    ''' order, identify each one.
    ''' </summary>
    Friend WithEvents cb_sn1 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn3 As System.Windows.Forms.CheckBox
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
    ''' rb_cn_select and rb_cn_all form the same kind of exclusive pair for gb_cn, beside that
    ''' group's nine check boxes.
    ''' </summary>
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These two buttons share GroupBox1, so checking one clears the other.
    ''' </summary>
    Friend WithEvents rb_rw_read_write As System.Windows.Forms.RadioButton
    Friend WithEvents rb_rw_read_only As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The controls ending in 1 are a single row of search inputs: card type, item number,
    ''' condition, relation, search string and line.
    ''' </summary>
    Friend WithEvents lb_srch_card_type1 As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_item_nr1 As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_condition1 As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_relation1 As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_srch_string1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_line1 As System.Windows.Forms.ListBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gb_srch As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Holds the search conditions as a list, separate from the single-row inputs above.
    ''' </summary>
    Friend WithEvents lb_search_conditions As System.Windows.Forms.ListBox
    Friend WithEvents Button_Done As System.Windows.Forms.Button
    Friend WithEvents gb_modify As System.Windows.Forms.GroupBox

    Private temp_selfil_line As String
    Private temp_buffer As String
    Private temp_selfil_line_byte() As Byte
    ''' <summary>
    ''' Public so that code holding the form can read it after the dialog closes, unlike the
    ''' per-group flags below.
    ''' </summary>
    Public something_changed As Boolean
    ''' <summary>
    ''' Each of these three flags tracks one group box (gb_ct, gb_sn and gb_cn) on its own, so a
    ''' change in one group can be told apart from a change in the others.
    ''' </summary>
    Private something_changed_in_gb_ct As Boolean
    Private something_changed_in_gb_sn As Boolean
    Private something_changed_in_gb_cn As Boolean
    Private empty_srch_line As String
    Private flash_error As Boolean
End Class
