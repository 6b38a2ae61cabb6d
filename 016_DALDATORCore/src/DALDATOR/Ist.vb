' Contract for a parameter reporting a string value plus PlAvailable, xAvailable, yAvailable and
' zAvailable flags.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface Ist
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Value As String
    ReadOnly Property PlAvailable As Boolean
    ReadOnly Property xAvailable As Boolean
    ReadOnly Property yAvailable As Boolean
    ReadOnly Property zAvailable As Boolean

End Interface
End Namespace
