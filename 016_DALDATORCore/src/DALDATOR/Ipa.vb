' Contract for a parameter that reports its value, address, T90, Tcl and baud rate as strings.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface Ipa
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Value As String
    ReadOnly Property Address As String
    ReadOnly Property T90 As String
    ReadOnly Property Tcl As String
    ReadOnly Property Baudrate As String

End Interface
End Namespace
