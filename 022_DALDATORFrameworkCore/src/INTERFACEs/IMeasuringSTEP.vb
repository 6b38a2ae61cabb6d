Imports System

Namespace INTERFACEs
Public Interface IMeasuringSTEP
    Inherits IMeasuringSTEPFunction, IMeasuringSTEPProperty, IDisposable

#Region "Common for all STPEP"

    ''' <summary>
    ''' The implementation is assigned only through this setter, because MeasuringSTEPImpl is
    ''' read-only.
    ''' </summary>
    Sub SetMeasuringSTEPImpl(value As IMeasuringSTEP)
    ReadOnly Property MeasuringSTEPImpl() As IMeasuringSTEP

    ''' <summary>
    '''       Prevents a method call on a Measuring STEP which is disposed as 
    '''       System.ObjectdisposedException 
    '''       Each Measuring STEP has to dispose the measuring STEP class IMeasuringSTEP
    ''' </summary>
    ReadOnly Property IsDisposed() As Boolean
    ReadOnly Property Now() As DateTime

#End Region

End Interface
End Namespace
