' Parameter contract with the same shape as Ist: a string value and four availability flags.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface Isu
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Value As String
    ReadOnly Property PlAvailable As Boolean
    ReadOnly Property xAvailable As Boolean
    ReadOnly Property yAvailable As Boolean
    ReadOnly Property zAvailable As Boolean

End Interface
End Namespace
