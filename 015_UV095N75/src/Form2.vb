' Declares the designer half of a Windows Forms dialog for editing filter settings. Its controls
' are an access-key list, low and high value boxes, a count of finds, three group boxes that each
' pair an all/select radio choice with nine check boxes, a read-only versus read-write choice, and
' five search rows. Each search row is built from the same six kinds of control, numbered 1 to 5.
' Every control is a WithEvents field, so event handlers in the class can attach with Handles
' clauses. The private fields after the region hold working text, a byte buffer and change flags
' that persist between events.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "Windows Form-Designer erzeugter Code "

    ''' <summary>
    ''' Releases the component container only when disposing is True, meaning an explicit Dispose
    ''' rather than finalization, when other managed objects may already be collected. The Nothing
    ''' check covers a form that never created the container. The base call runs in both cases and
    ''' comes last, so the form's own resources go after its components.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Quit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Both bounds are plain text boxes, so nothing in these declarations limits them to numbers.
    ''' </summary>
    Friend WithEvents txt_selfil_low_value As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lb_selfil_access_key As System.Windows.Forms.ListBox
    Friend WithEvents txt_selfil_high_value As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_selfil_nr_of_finds As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The sn group. rb_sn_all and rb_sn_select are exclusive only while they share the same parent
    ''' container. Check boxes cb_sn1 to cb_sn9 give the individual choices.
    ''' </summary>
    Friend WithEvents gb_sn As System.Windows.Forms.GroupBox
    Friend WithEvents rb_sn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_sn_all As System.Windows.Forms.RadioButton
    Friend WithEvents cb_sn2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn1 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn9 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn8 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn7 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn6 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn5 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sn3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The ct group has nine labels, one per check box. labelxx sits where Label30 would fall in
    ''' the sequence, so any code that refers to it must use that name.
    ''' </summary>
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
    ''' Mirrors the sn group: nine check boxes plus an all/select radio pair.
    ''' </summary>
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
    ''' <summary>
    ''' Holds the read-only versus read-write radio pair.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_rw_read_write As System.Windows.Forms.RadioButton
    Friend WithEvents rb_rw_read_only As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Search row 1: card type, item number, condition, relation, search string and line.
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
    ''' <summary>
    ''' Rows 2 to 5 repeat row 1's six controls. When adding or removing a row, keep the numeric
    ''' suffix identical across all six so the rows stay aligned.
    ''' </summary>
    Friend WithEvents lb_srch_line2 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string2 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_line3 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string3 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_line4 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string4 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation4 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition4 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr4 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type4 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_line5 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string5 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation5 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition5 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr5 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type5 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Both are extender components: they attach help text and tooltips to other controls instead
    ''' of drawing anything themselves.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Container for the five search rows.
    ''' </summary>
    Friend WithEvents gb_srch As System.Windows.Forms.GroupBox
#End Region

    Private temp_selfil_line As String 'i think, i don't need any consistency-checks
    Private temp_buffer As String  '---"--- so everything is handled as string
    ''' <summary>
    ''' Byte array field; it is Nothing until something assigns it.
    ''' </summary>
    Private temp_selfil_line_byte() As Byte
    ''' <summary>
    ''' Public, unlike the other flags, so code outside the form can read or reset whether anything
    ''' was edited. It starts as False.
    ''' </summary>
    Public something_changed As Boolean

    ''' <summary>
    ''' One change flag per check-box group (gb_ct, gb_sn, gb_cn), so each group's edits can be
    ''' tracked apart from the form-wide flag. All three start as False.
    ''' </summary>
    Private something_changed_in_gb_ct As Boolean
    Private something_changed_in_gb_sn As Boolean
    Private something_changed_in_gb_cn As Boolean
    ''' <summary>
    ''' Holds text for an empty search row. It is Nothing, not an empty string, until assigned.
    ''' </summary>
    Private empty_srch_line As String

    ''' <summary>
    ''' Boolean error flag; it defaults to False when the form is created.
    ''' </summary>
    Private flash_error As Boolean

End Class
