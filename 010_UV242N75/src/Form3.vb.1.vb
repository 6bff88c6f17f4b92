Partial Public Class Form3z

    ''' <summary>
    ''' A class-level Dim makes this field Private. Its type is Object, so any member use on it is
    ''' resolved at run time.
    ''' </summary>
    Dim update_arg_value As Object

    ''' <summary>
    ''' The card_item fields are Public, so code outside this form can read or set them directly.
    ''' card_item_integer is a 16-bit Short.
    ''' </summary>
    Public card_item_string As String
    Public card_item_integer As Short
    Public card_item_single As Single
    Public card_item_double As Double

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

    ''' <summary>
    ''' Unlike the label flag below, this one is Public, so other classes can set it.
    ''' </summary>
    Public bypass_find_storage_err_msg As Boolean
    Private bypass_find_label_err_msg As Boolean

    Private doing_a_copy_cmd As Boolean
    Private found_table_lookup_error As Boolean

    Public update_database As Boolean

    ''' <summary>
    ''' These three timing fields are typed Object rather than a numeric type.
    ''' </summary>
    Private last_ms_time As Object
    Private diff_ms_time As Object
    Private ms_time As Object


    ''' <summary>
    ''' InitializeComponent creates Button_Quit, Button_Start and the other controls, so it must run
    ''' before any of them is used.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub


    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try

        Catch ex As Exception
            ' ex.ToString shows the exception type, message and stack trace, and the handler does
            ' not rethrow.
            MsgBox("Button_Quit rtn failed: " & ex.ToString)
        End Try
    End Sub

End Class
