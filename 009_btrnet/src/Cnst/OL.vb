' Two public shared read-only Int16 values, 128 and 255.
Namespace Cnst
Public Class OL
    Public Shared ReadOnly PB_LEN As Int16 = 128
    Public Shared ReadOnly KB_LEN As Int16 = 255
End Class
End Namespace
