' Designer half of a form class that declares the list boxes and text box for numbered search
' rows, a help provider, a tooltip and a group box, plus string, byte and flag fields that live as
' long as the form; Dispose frees the designer's component container before the base form cleans
' up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit dispose, and it stays Nothing when the
        ' form created no components, hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses.
    ''' </summary>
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
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gb_srch As System.Windows.Forms.GroupBox

    Dim temp_selfil_line As String
    Dim temp_buffer As String
    Dim temp_selfil_line_byte() As Byte

    ''' <summary>
    ''' Public, unlike the flags below, so code outside the form can read or reset it.
    ''' </summary>
    Public something_changed As Boolean
    Dim something_changed_in_gb_ct As Boolean
    Dim something_changed_in_gb_sn As Boolean
    Dim something_changed_in_gb_cn As Boolean
    Dim empty_srch_line As String
    Dim flash_error As Boolean

End Class
