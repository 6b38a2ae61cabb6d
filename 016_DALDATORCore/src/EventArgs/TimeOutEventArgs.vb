' Event arguments that expose a timeout's limit, running state, elapsed value and maximum by
' reading through to the ITimeOut given at construction. No values are copied, so each property
' reports the timeout's state when it is read, not when the event was raised.
Namespace EventArgs
Public Class TimeOutEventArgs

    Inherits System.EventArgs

    Implements DALDATOR.Core.INTERFACEs.ITimeOutProperty

#Region " Constructors "

    Public Sub New(ByVal TimeOutImpl As DALDATOR.Core.INTERFACEs.ITimeOut)
        MyBase.New()

        ' The reference is kept for the life of the arguments and every property dereferences it,
        ' so constructing with Nothing makes each later read fail.
        _vTimeOutImpl = TimeOutImpl

    End Sub

#End Region ' Constructors  


#Region " TimeOutImpl "

    Public ReadOnly Property [TimeOut]() As Integer Implements DALDATOR.Core.INTERFACEs.ITimeOutProperty.TimeOut
        Get
            Return _vTimeOutImpl.TimeOut
        End Get
    End Property

    ''' <summary>
    ''' IsRunning
    ''' </summary>
    ''' <returns>TimeOutImpl.IsRunning</returns>
    Public ReadOnly Property [IsRunning]() As Boolean Implements DALDATOR.Core.INTERFACEs.ITimeOutProperty.IsRunning
        Get
            Return _vTimeOutImpl.IsRunning
        End Get
    End Property

    ''' <summary>
    ''' value
    ''' </summary>
    ''' <returns>TimeOutImpl.value</returns>
    Public ReadOnly Property value() As Integer Implements DALDATOR.Core.INTERFACEs.ITimeOutProperty.value
        Get
            Return _vTimeOutImpl.value
        End Get
    End Property


    ''' <summary>
    ''' Maximum
    ''' </summary>
    ''' <returns>TimeOutImpl.Maximum</returns>
    Public ReadOnly Property Maximum() As Integer Implements DALDATOR.Core.INTERFACEs.ITimeOutProperty.Maximum
        Get
            Return _vTimeOutImpl.Maximum
        End Get

    End Property


#Region " ITimeOut implementation "
    Dim _vTimeOutImpl As DALDATOR.Core.INTERFACEs.ITimeOut

#End Region ' ITimeOut implementation

#End Region ' TimeOutImpl


End Class
End Namespace
