' Part of a Windows form: its Dispose override releases the designer's component container before
' the base form cleans up, and its fields hold state for one data file and for laying out
' controls. The public fields (change and error flags, file id, path, handle number, table count,
' first buffer and two headings with their lengths) can be read and set from outside the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are disposed only on an explicit dispose with a container present; during
        ' finalization (disposing False) they are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases, after the components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    '******************************************************
    '*               Data portion of Form
    '******************************************************
    '------- sets for single univers file ------
    Public something_changed As Boolean
    Public flash_error As Boolean

    Public univers_data_file_id As String
    Public univers_data_pathfile As String      'C:\UNIVERS\credits(empty)   eg  c:\univers\credits
    Public univers_data_in_use_flag As Boolean
    Public ud As Integer                       'varible assigned to a filehandle
    Public univers_data_max_tables As Short
    Public univers_data_first_buffer As String

    ''' <summary>
    ''' Byte lengths limit each heading length to 0 through 255.
    ''' </summary>
    Public ud_lgth_heading1 As Byte
    Public ud_lgth_heading2 As Byte
    Public ud_heading1 As String
    Public ud_heading2 As String

    Private temp_byte As Byte
    Private temp_buffer As String
    Private start_pos As Integer
    Private hold_text As String
    Private hold_label_text As String
    Private hold_item_nr As String

    '---------------------------------------------------------------------------


    Private doing_populate As Boolean
    ''' <summary>
    ''' A Color structure, so it holds Color.Empty until assigned.
    ''' </summary>
    Private default_textbox_color As System.Drawing.Color
    Private current_x As Integer
    Private current_y As Integer
    ''' <summary>
    ''' Point structures start at (0, 0) until assigned.
    ''' </summary>
    Private current_location As System.Drawing.Point
    Private label_location As System.Drawing.Point
    Private box_location As System.Drawing.Point

    ''' <summary>
    ''' Byte fields, so card type and item number stay within 0 through 255.
    ''' </summary>
    Private current_card_type As Byte
    Private current_item_nr As Byte

End Class
