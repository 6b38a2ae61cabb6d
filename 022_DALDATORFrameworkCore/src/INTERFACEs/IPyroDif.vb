' Declares a disposable device object combining communication settings, parameter settings and
' events. It holds another IPyroDif set through SetPyroDifImpl and offers Save to a file path and
' Connect returning a CHECKRESULT.
Imports DALDATOR.Framework.Core.ENUMs
Namespace INTERFACEs
    Public Interface IPyroDif
        Inherits IPyroDifCommSettings
        Inherits IPyroDifParaSettings
        Inherits IPyroDifEvents
        Inherits IDisposable

        Sub SetPyroDifImpl(ByVal vPyroDifImpl As IPyroDif)
        ReadOnly Property PyroDifImpl() As IPyroDif
        Sub Save(ByVal vFullFilename As String)
        Function Connect() As CHECKRESULT

        ReadOnly Property Description() As String
        ReadOnly Property Number() As Integer
        ReadOnly Property IsDisposed() As Boolean

    End Interface
End Namespace
