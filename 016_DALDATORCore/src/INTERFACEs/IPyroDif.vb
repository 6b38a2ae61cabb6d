' Combines the parameter, communication and event contracts with disposal. SetPyroDifImpl and
' PyroDifImpl hold a second IPyroDif, and Connect returns an Enums.CHECKRESULT.
Namespace INTERFACEs
Public Interface IPyroDif
    Inherits IDisposable
    Inherits IPyroDifParaSettings
    Inherits IPyroDifCommSettings
    Inherits IPyroDifEvents

    ReadOnly Property IsDisposed() As Boolean
#Region "IPyroDif"
    Sub SetPyroDifImpl(ByVal vPyroDifImpl As IPyroDif)
    ReadOnly Property PyroDifImpl() As IPyroDif
    Sub Save(ByVal vFullFilename As String)
    Function Connect() As Enums.CHECKRESULT
    ReadOnly Property Description() As String
    ReadOnly Property Number() As Int32

#End Region

End Interface
End Namespace
