' Declares the designer half of a Windows Forms form. It holds the disposal override, the labels
' and buttons as WithEvents fields, and a large block of form-level state fields. Being Partial,
' it merges at compile time with the other part of Form11, which sees all of these members. Public
' fields can be read and written by any code holding a Form11 reference. Fields declared with Dim
' are private to the class. Every field starts at its type's default (0, False or Nothing) until
' assigned.
Imports System.IO
Imports btrnet
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not from the finalizer. components
        ' stays Nothing when the designer created nothing needing a container, so the guard avoids
        ' a NullReferenceException.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not the container existed, so the base Form always releases its window
        ' handle and child controls after the container is gone.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new control to a field
    ''' moves its handlers to that control. The label numbers are not contiguous.
    ''' </summary>
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    ''' <summary>
    ''' Five buttons, Button_Do1 through Button_Do5.
    ''' </summary>
    Friend WithEvents Button_Do1 As System.Windows.Forms.Button
    Friend WithEvents Button_Do2 As System.Windows.Forms.Button
    Friend WithEvents Button_Do3 As System.Windows.Forms.Button
    Friend WithEvents Button_Do4 As System.Windows.Forms.Button
    Friend WithEvents Button_Do5 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Processing As System.Windows.Forms.Label
    ''' <summary>
    ''' Ten PPN labels follow (2_10 down to 2_1), then nine series-card labels (Card10 down to
    ''' Card2) and one sequence-number label.
    ''' </summary>
    Friend WithEvents Lbl_ODBC_PPN_2_10 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_9 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_PPN_2_1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card10 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card9 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Series_Card2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_ODBC_Sequence_Nr2 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label

#End Region
    ''' <summary>
    ''' Integer fields are used here for flag-style values such as Abort, ErStat, EOFile and Eoc.
    ''' They stay 0 until set.
    ''' </summary>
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
    Public u011_key_nr As Short
    ''' <summary>
    ''' In VB.NET a comma list before one As clause gives every name that type, so both
    ''' u011_low_value and u011_high_value are String.
    ''' </summary>
    Public u011_low_value, u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public u011_current_selfil, u011_chain_selfil As Short
    Public u011_sales_ratio_report As Short
    Public op_code As Short
    Public b_series_card_present As Boolean
    Public b_which_card As Integer
    Public listbox_index As Integer
    Public which_card As Short
    Public which_factor, num_series_card As Integer
    ''' <summary>
    ''' Class-level Dim means Private, so start_abort and the fields below are hidden outside
    ''' Form11.
    ''' </summary>
    Dim start_abort As Boolean
    Dim PPNItem As Integer
    Dim MaxSubCardItem As Integer
    Dim MaxLandCardItem As Integer
    Dim MaxResBldgCardItem As Integer
    Dim MaxResObyCardItem As Integer
    Dim MaxComBldgCardItem As Integer
    Dim MaxComObyCardItem As Integer
    Dim ParcelIDItem As Integer
    Dim RoutingItem As Integer
    Dim MapBlockLotItem As Integer
    Dim SortPropLocItem As Integer
    Dim PropLocItem As Integer
    Dim LCIItem As Integer
    Dim CurrBldgValueItem As Integer
    ''' <summary>
    ''' Long is 64-bit here, so LastPPNUsed and MaxPPN hold values beyond Integer's range of about
    ''' 2.1 billion.
    ''' </summary>
    Dim LastPPNUsed As Long
    Dim MaxPPN As Long
    Dim temp_export_field As String
    Dim ResParcel, ComParcel As Long
    Dim Parcel As Long
    Dim StartPPN, EndPPN As Long
    Dim DbCorrupt As Integer
    Dim MaxSubCardErr As Integer
    Dim LCIErr As Integer
    Dim AbortFlag As Integer
    Dim LastSeriesCard As Integer
    ''' <summary>
    ''' All six Max*Card names share the trailing As Integer.
    ''' </summary>
    Dim MaxSubCard, MaxLandCard, MaxResBldgCard, MaxResObyCard, MaxComBldgCard, MaxComObyCard As Integer
    Dim CardxPPN As Long
    Dim ProcessCard As Integer
    Dim Serieswhich_card As Integer
    Dim LCI As String
    Dim ExitParcelFlag As Integer
    Dim PPN As String
    Dim Card1PPN As String
    Dim Card1PPN_Double As Double
    Dim ParcelKeyValue As String
    ''' <summary>
    ''' Both names are Object, so calls and arithmetic on them are late-bound and resolved at run
    ''' time.
    ''' </summary>
    Dim ParcelKeyNum, SetNbr As Object
    Dim FactorPosition As Integer
    Dim how_many_cycled As Integer
    Dim AllImproved As Integer
    Dim ParcelID As String
    Dim Routing As String
    Dim MapBlockLot As String
    Dim SortPropertyLocation As String
    Dim PropertyLocation As String
    Dim CurrBldgValue As Double
    Dim PPNPart, SeriesCardPart As String
    Dim CardNum, SeriesCardNum As Integer
    ''' <summary>
    ''' Five StreamWriter fields, all Nothing until assigned. Each keeps its file open until closed
    ''' or disposed.
    ''' </summary>
    Dim sw1, sw2, sw3, sw4, sw5 As StreamWriter
    Dim Q As String
    Dim update_live_data_text As String
    Dim do_an_update As Boolean
    Dim HighestSeriesCard As Object
    Dim Doing_Delete As Boolean
    ''' <summary>
    ''' Byte holds 0 to 255. With VB's default integer overflow checking, assigning 256 or more
    ''' raises OverflowException.
    ''' </summary>
    Dim temp_series_card As Byte
    Dim SeqNoItem As Object
    Dim SeqNoPos As Object

    ''' <summary>
    ''' Old and New values pair up by kind: Integer for series card, sequence number and value, and
    ''' Long for PPN2.
    ''' </summary>
    Dim DataChange As Integer
    Dim ChgSerCrd As Integer
    Dim ChgSeqNo As Integer
    Dim ChgPPN2 As Integer
    Dim OldPPN2 As Long
    Dim NewPPN2 As Long
    Dim OldSerCrd As Integer
    Dim NewSerCrd As Integer
    Dim OldSeqNo As Integer
    Dim NewSeqNo As Integer
    Dim OldValue As Integer
    Dim NewValue As Integer
    Dim CardxSeriesCard As Integer
    Dim temp_stat As Integer
    Dim sw As StreamWriter
    Dim print_msg As String
    ''' <summary>
    ''' All four error fields are Integer and start at 0.
    ''' </summary>
    Dim uscc_error, cmc_error, dg_error, odbc_error As Integer
    Dim uscc_ppn As Object
    Dim fatal_error_msg As Boolean
    ''' <summary>
    ''' Boolean, so it starts False until set.
    ''' </summary>
    Dim SectionBusy As Boolean

End Class
