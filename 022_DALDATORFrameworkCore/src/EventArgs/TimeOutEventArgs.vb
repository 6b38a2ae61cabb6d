' Exposes a timeout's configured length, running state, current value and maximum to handlers.
' Each is read from the wrapped ITimeOut when the property is accessed, so the values reflect the
' moment of reading.
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace EventArgs
    Public Class TimeOutEventArgs
        Inherits System.EventArgs
        Implements ITimeOutProperty


        ''' <summary>
        ''' Must be non-Nothing, because every property dereferences it and nothing here checks it.
        ''' </summary>
        Private _vTimeOutImpl As ITimeOut

        Public Sub New(ByVal TimeOutImpl As ITimeOut)
            _vTimeOutImpl = TimeOutImpl
        End Sub

        Public ReadOnly Property TimeOut As Integer Implements ITimeOutProperty.TimeOut
            Get
                Return _vTimeOutImpl.TimeOut
            End Get
        End Property
        Public ReadOnly Property IsRunning As Boolean Implements ITimeOutProperty.IsRunning
            Get
                Return _vTimeOutImpl.IsRunning
            End Get
        End Property
        ''' <summary>
        ''' Returns the current value only; how it relates to TimeOut and Maximum is set by
        ''' ITimeOut.
        ''' </summary>
        Public ReadOnly Property value As Integer Implements ITimeOutProperty.value
            Get
                Return _vTimeOutImpl.value
            End Get
        End Property
        Public ReadOnly Property Maximum As Integer Implements ITimeOutProperty.Maximum
            Get
                Return _vTimeOutImpl.Maximum
            End Get
        End Property
    End Class
End Namespace
