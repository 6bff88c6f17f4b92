' Holds Form5's form-level state (command-line text, abort and error values, record counters, and
' two matching groups of path, buffer, card, item and record-count fields) and releases the
' designer's component container when the form is disposed. None of these fields is initialised
' here, so each starts at its type default (False, 0 or Nothing).
Imports UniversRtns
Imports System.Diagnostics.Process
Imports System.Runtime.InteropServices.Marshal

Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Font

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String

    Dim add_in_progress As Boolean

    Dim add_table_nr As Integer
    Dim sr As StreamReader
    Dim row As Int32
    Dim col As Int32
    Dim ele As Int32
    Dim temp_byte As Byte
    Dim found_table_lookup_error As Boolean
    Dim row_arg As Object

    Public current_command_seq_nr As Integer
    Public current_command_line As String
    Public next_command_line As String

    Public Abort As Integer
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer

    Public b_series_card_present As Boolean
    Private pressed_enter_in_nr_box As Boolean
    Private pressed_enter_in_description_box As Boolean

    Private disp_error_msg_txt As String
    Private disp_error_msg_variable As String

    Private temp_buffer As String
    Private user_abort As Boolean
    Private processed_quit As Boolean

    Private first_time_gen_write As Boolean
    Private first_time_nbhd_write As Boolean

    ''' <summary>
    ''' This group and the one starting at univers_nbhd_pathfile match field for field, except that
    ''' only the second has a separate length field, nbhd_len.
    ''' </summary>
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

    Public progress_bar_max_set As Boolean
    Private hold_ud As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose (disposing True), not during
        ' finalization; components stays Nothing if the form never created it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Form cleanup runs in both cases, and only after the child components are gone.
        MyBase.Dispose(disposing)
    End Sub

End Class
