' Declares the controls and field state of a Windows Forms dialog. It has save and quit buttons
' and text boxes for a low value, a high value and a number of finds. It has nine checkboxes in
' each of the sn, ct and cn sets, all/select radio buttons for sn and cn, and a read-write versus
' read-only choice. It has five numbered search rows, each built from card type, item number,
' condition and line combo boxes, a relation list box and a search string box. Private strings, a
' byte buffer and Boolean change and error flags hold the state shared by the class's methods.
' Option Strict Off allows late binding and implicit narrowing conversions, such as assigning a
' String to an Integer, which then fail only at run time.
Option Strict Off

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2c
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of the class bind to these controls' events with Handles clauses,
    ''' and assigning a new control to a field moves those handlers to it. Friend exposes every
    ''' control to any code in the same assembly.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    Friend WithEvents gb_sn As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons exclude each other only when they share one parent container, so the parent
    ''' each is placed in decides whether these two act as one choice.
    ''' </summary>
    Friend WithEvents rb_sn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_sn_all As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The order of these declarations has no effect on layout or tab order, which come from each
    ''' control's Location and TabIndex properties.
    ''' </summary>
    Friend WithEvents cb_sn2 As System.Windows.Forms.CheckBox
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
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The read-write and read-only buttons follow the same shared-parent rule as the other radio
    ''' buttons.
    ''' </summary>
    Friend WithEvents rb_rw_read_write As System.Windows.Forms.RadioButton
    Friend WithEvents rb_rw_read_only As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_relation1 As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_srch_string1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_srch_string2 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation2 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string3 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation3 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string4 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation4 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string5 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation5 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' HelpProvider and ToolTip are components rather than controls, and they add help and tooltip
    ''' text to other controls through extender properties.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gb_srch As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_selfil_access_key As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line5 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' A field declared with Dim at class level is Private, so unlike something_changed it is
    ''' reachable only from inside Form2c.
    ''' </summary>
    Dim temp_selfil_line As String
    Dim temp_buffer As String
    ''' <summary>
    ''' The array is Nothing until code assigns it, so reading its Length or an element first throws
    ''' a NullReferenceException.
    ''' </summary>
    Dim temp_selfil_line_byte() As Byte

    ''' <summary>
    ''' Defaults to False. It is the only flag other classes can read or reset, while the per-group
    ''' flags below stay private.
    ''' </summary>
    Public something_changed As Boolean
    Dim something_changed_in_gb_ct As Boolean
    Dim something_changed_in_gb_sn As Boolean
    Dim something_changed_in_gb_cn As Boolean
    ''' <summary>
    ''' Starts as Nothing rather than an empty string. The VB = operator treats the two as equal,
    ''' but calling a String method such as Length on it before assignment throws.
    ''' </summary>
    Dim empty_srch_line As String
    ''' <summary>
    ''' Defaults to False until code in the class sets it.
    ''' </summary>
    Dim flash_error As Boolean

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Runs only on an explicit Dispose or Close (disposing True) and only if the container was
        ' created. On the finalizer path managed objects may already be finalized, so they are
        ' left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base Form releases its window handle and child controls even
        ' when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub
End Class
