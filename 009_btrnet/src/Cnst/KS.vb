' Shared read-only Int16 values from -2 to 7, each named after its value.
Namespace Cnst
Public Class KS
    ''' <summary>
    ''' A leading n in the name marks a negative value.
    ''' </summary>
    Public Shared ReadOnly kn2 As Int16 = -2
    Public Shared ReadOnly kn1 As Int16 = -1
    Public Shared ReadOnly k0 As Int16 = 0
    Public Shared ReadOnly k1 As Int16 = 1
    Public Shared ReadOnly k2 As Int16 = 2
    Public Shared ReadOnly k3 As Int16 = 3
    Public Shared ReadOnly k4 As Int16 = 4
    Public Shared ReadOnly k5 As Int16 = 5
    Public Shared ReadOnly k6 As Int16 = 6
    Public Shared ReadOnly k7 As Int16 = 7

End Class
End Namespace
