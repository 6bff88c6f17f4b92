Namespace Cnst
''' <summary>
''' Card field type codes, as nf_type holds them.
''' </summary>
Public Class FT
    Public Shared ReadOnly NCHAR As Short = 0
    Public Shared ReadOnly ALPHA As Short = 1
    Public Shared ReadOnly [INTEGER] As Short = 2
    Public Shared ReadOnly [SINGLE] As Short = 3
    Public Shared ReadOnly [DOUBLE] As Short = 4
    Public Shared ReadOnly [BYTE] As Short = 5
    Public Shared ReadOnly DTE As Short = 7
    Public Shared ReadOnly BI As Short = 9
End Class
End Namespace
