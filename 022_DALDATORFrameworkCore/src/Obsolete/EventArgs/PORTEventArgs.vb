' Event data that exposes a port's state by reading it from the wrapped IPORT on every access, so
' values reflect the port when they are read, not when the event was raised. The general
' properties forward directly. The COM and Ethernet properties DirectCast the port to the matching
' property interface, so they work only on a port implementing that interface and raise
' InvalidCastException otherwise. ReadWaittime is the one property whose setter writes through to
' the port.
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace Obsolete.EventArgs
<System.Diagnostics.DebuggerNonUserCode> _
Public Class PORTEventArgs
    Inherits System.EventArgs
    Implements IPORTProperty, IPORTCOMProperty, IPORTEthernetProperty

#Region " Def "

    Sub New(ByVal value As IPORT)
        _vPORTImpl = value
    End Sub

#End Region

#Region " Port "

    ''' <summary>
    ''' Held by reference; every property below dereferences it.
    ''' </summary>
    Private _vPORTImpl As IPORT

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return _vPORTImpl.IsOpen
        End Get
    End Property

    Public ReadOnly Property BytesToRead As Integer Implements IPORTProperty.BytesToRead
        Get
            Return _vPORTImpl.BytesToRead
        End Get
    End Property

    Public ReadOnly Property ReadTimeOut As Integer Implements IPORTProperty.ReadTimeOut
        Get
            Return _vPORTImpl.ReadTimeOut
        End Get
    End Property

    Public ReadOnly Property ClassDevice As Object Implements IPORTProperty.ClassDevice
        Get
            Return _vPORTImpl.ClassDevice
        End Get
    End Property

    Public ReadOnly Property Line As String Implements IPORTProperty.Line
        Get
            Return _vPORTImpl.Line
        End Get
    End Property


    Public ReadOnly Property BaudRate As Integer Implements IPORTCOMProperty.BaudRate
        Get
            Return DirectCast(_vPORTImpl, IPORTCOMProperty).BaudRate
        End Get
    End Property

    Public ReadOnly Property PortName As String Implements IPORTCOMProperty.PortName
        Get
            Return DirectCast(_vPORTImpl, IPORTCOMProperty).PortName
        End Get
    End Property


    Public ReadOnly Property IP As String Implements IPORTEthernetProperty.IP
        Get
            Return DirectCast(_vPORTImpl, IPORTEthernetProperty).IP
        End Get
    End Property

    Public ReadOnly Property PortNumber As Integer Implements IPORTEthernetProperty.PortNumber
        Get
            Return DirectCast(_vPORTImpl, IPORTEthernetProperty).PortNumber
        End Get
    End Property

    ''' <summary>
    ''' Returns the wrapped port's own PORTImpl, not the wrapped object.
    ''' </summary>
    Public ReadOnly Property PORTImpl As IPORT Implements IPORTProperty.PORTImpl
        Get
            Return _vPORTImpl.PORTImpl
        End Get
    End Property

    ReadOnly Property IsDisposed As Boolean
        Get
            Return _vPORTImpl.IsDisposed
        End Get
    End Property

    Public ReadOnly Property Type As Enums.PORTtype Implements IPORTProperty.Type
        Get
            Return _vPORTImpl.Type
        End Get
    End Property

    ReadOnly Property ReadError As System.IO.Ports.SerialError Implements IPORTProperty.ReadError
        Get
            Return _vPORTImpl.ReadError
        End Get
    End Property

    Public Overridable Property ReadWaittime As Integer Implements IPORTProperty.ReadWaittime
        Get
            Return _vPORTImpl.ReadWaittime
        End Get
        Set(value As Integer)
            ' Changes the port itself, so the new wait time stays in effect after the event.
            _vPORTImpl.ReadWaittime = value
        End Set
    End Property

#End Region

End Class
End Namespace
