' Combines start, stop and reset with sample timing for one measuring step. An implementing object
' can be assigned through SetMeasuringSTEPImpl.
Namespace INTERFACEs
Public Interface IMeasuringSTEP
    Inherits IDisposable
    Inherits IMeasuringSTEPFunction
    Inherits IMeasuringSTEPProperty

#Region "Property"
    ''' <summary>
    ''' Holds another IMeasuringSTEP under the name Impl.
    ''' </summary>
    Sub SetMeasuringSTEPImpl(value As IMeasuringSTEP)
    ReadOnly Property MeasuringSTEPImpl() As IMeasuringSTEP
    ReadOnly Property IsDisposed() As Boolean
    ReadOnly Property Now() As Date
#End Region
End Interface
End Namespace
