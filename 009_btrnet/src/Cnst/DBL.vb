' Three shared read-only Short values, visible only within this assembly.
Namespace Cnst
Public Class DBL
    Friend Shared ReadOnly XFIELD As Short = 32
    Friend Shared ReadOnly XFILE As Short = 97
    Friend Shared ReadOnly XINDEX As Short = 10
End Class
End Namespace
