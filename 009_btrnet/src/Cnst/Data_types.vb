Namespace Cnst
''' <summary>
''' Field data type codes. Codes 12, 16 and 21 to 24 have no name here. tnull is 255, the largest
''' value one byte holds.
''' </summary>
Public Class Data_types
    ''' <summary>
    ''' Gives each named field data type a fixed Short code, read as Data_types.tchar and so on
    ''' without an instance. These are Shared ReadOnly fields rather than Const, so their values are
    ''' set when the class initializes and cannot be used where Visual Basic needs a constant
    ''' expression, such as a Const declaration, an attribute argument or an optional parameter
    ''' default.
    ''' </summary>
    Public Shared ReadOnly tchar As Short = 0
    Public Shared ReadOnly tinteger As Short = 1
    Public Shared ReadOnly tfloat As Short = 2
    Public Shared ReadOnly tdate As Short = 3
    Public Shared ReadOnly ttime As Short = 4
    Public Shared ReadOnly tdecimal As Short = 5
    Public Shared ReadOnly tmoney As Short = 6
    Public Shared ReadOnly tlogical As Short = 7
    Public Shared ReadOnly tnumeric As Short = 8
    Public Shared ReadOnly tbfloat As Short = 9
    Public Shared ReadOnly tlstring As Short = 10
    Public Shared ReadOnly tzstring As Short = 11
    Public Shared ReadOnly tlvar As Short = 13
    Public Shared ReadOnly tunsigned_binary As Short = 14
    Public Shared ReadOnly tautoinc As Short = 15
    Public Shared ReadOnly tnumericsts As Short = 17
    Public Shared ReadOnly tnumericsa As Short = 18
    Public Shared ReadOnly tcurrency As Short = 19
    Public Shared ReadOnly ttimestamp As Short = 20
    Public Shared ReadOnly twstring As Short = 25
    Public Shared ReadOnly twzstring As Short = 26
    ''' <summary>
    ''' Since this is a Short, comparing it with a Byte widens the Byte first, so no value is lost.
    ''' </summary>
    Public Shared ReadOnly tnull As Short = 255
End Class
End Namespace
