' Stands in for Microsoft.Office.Interop.Excel: a workbook whose cells stay in memory; Open reads a plain tab-separated file.

Public Enum XlWBATemplate
    xlWBATWorksheet = -4167
End Enum

Public Class Application
    Public Property Visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks
End Class

Public Class Workbooks
    Public Function Add(Optional ByVal template As Object = Nothing) As _Workbook
        Return New _Workbook
    End Function

    ''' <summary>Line n of the file is sheet row n; its tab-separated fields fill columns A, B, ...</summary>
    Public Function Open(ByVal filename As String) As _Workbook
        Dim book As New _Workbook
        Dim sheet As _Worksheet = CType(book.Worksheets.Item(1), _Worksheet)
        Dim lines() As String = System.IO.File.ReadAllLines(filename)
        For r As Integer = 0 To lines.Length - 1
            Dim fields() As String = Split(lines(r), vbTab)
            For c As Integer = 0 To fields.Length - 1
                sheet.Range(If(c < 26, "", Chr(64 + c \ 26)) & Chr(65 + c Mod 26) & CStr(r + 1)).Value2 = fields(c)
            Next
        Next
        Return book
    End Function
End Class

Public Class _Workbook
    Public ReadOnly Property Worksheets As New Sheets
End Class

Public Class Sheets
    Private ReadOnly first As New _Worksheet
    ''' <summary>
    ''' Item ignores index and always returns the same single sheet, unlike Excel, which returns the
    ''' sheet at that index or with that name and throws for one that does not exist.
    ''' </summary>
    Public Function Item(ByVal index As Object) As Object
        Return first
    End Function
End Class

Public Class _Worksheet
    Friend ReadOnly cells As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Function Range(ByVal cell1 As Object) As Range
        Return New Range(Me, CStr(cell1))
    End Function
End Class

Public Class Range
    Private ReadOnly sheet As _Worksheet
    Private ReadOnly address As String
    Friend Sub New(ByVal sheet As _Worksheet, ByVal address As String)
        Me.sheet = sheet
        Me.address = address
    End Sub
    Public Property Value2 As Object
        Get
            Dim v As Object = Nothing
            sheet.cells.TryGetValue(address, v)
            Return v
        End Get
        Set(ByVal value As Object)
            sheet.cells(address) = value
        End Set
    End Property
End Class
