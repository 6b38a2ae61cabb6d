' Event arguments for the older port and protocol interfaces. Each class wraps one implementation
' object and forwards every property to it on each read, so the values are live rather than
' captured. PORTEventArgs exposes general, serial and Ethernet properties of one port.
' ProtocolEventArgs exposes sent and received data properties and can be created empty and bound
' later.
Namespace Obsolete.EventArgs

<DebuggerNonUserCode()>
Public Class PORTEventArgs : Inherits System.EventArgs : Implements INTERFACEs.IPORTProperty, INTERFACEs.IPORTCOMProperty, INTERFACEs.IPORTEthernetProperty
  Private _vPORTImpl As INTERFACEs.IPORT

  Public Sub New(value As INTERFACEs.IPORT)
    _vPORTImpl = value
  End Sub

  Public ReadOnly Property IsOpen As Boolean Implements DALDATOR.Core.Obsolete.INTERFACEs.IPORTProperty.IsOpen
    Get
      Return _vPORTImpl.IsOpen
    End Get
  End Property

  Public ReadOnly Property BytesToRead As Integer Implements INTERFACEs.IPORTProperty.BytesToRead
    Get
      Return _vPORTImpl.BytesToRead
    End Get
  End Property

  Public ReadOnly Property ReadTimeOut As Integer Implements INTERFACEs.IPORTProperty.ReadTimeOut
    Get
      Return _vPORTImpl.ReadTimeOut
    End Get
  End Property

  Public ReadOnly Property ClassDevice As Object Implements INTERFACEs.IPORTProperty.ClassDevice
    Get
      Return _vPORTImpl.ClassDevice
    End Get
  End Property

  Public ReadOnly Property Line As String Implements INTERFACEs.IPORTProperty.Line
    Get
      Return _vPORTImpl.Line
    End Get
  End Property

  Public ReadOnly Property BaudRate As Integer Implements INTERFACEs.IPORTCOMProperty.BaudRate
    Get
      ' The port is cast on every read. If it does not implement IPORTCOMProperty, DirectCast
      ' throws InvalidCastException, and the same holds for PortName.
      Return (DirectCast(_vPORTImpl, INTERFACEs.IPORTCOMProperty)).BaudRate
    End Get
  End Property

  Public ReadOnly Property PortName As String Implements INTERFACEs.IPORTCOMProperty.PortName
    Get
      Return (DirectCast(_vPORTImpl, INTERFACEs.IPORTCOMProperty)).PortName
    End Get
  End Property

  Public ReadOnly Property IP As String Implements INTERFACEs.IPORTEthernetProperty.IP
    Get
      ' IP and PortNumber need a port that implements IPORTEthernetProperty, or the cast throws
      ' InvalidCastException.
      Return (DirectCast(_vPORTImpl, INTERFACEs.IPORTEthernetProperty)).IP
    End Get
  End Property

  Public ReadOnly Property PortNumber As Integer Implements INTERFACEs.IPORTEthernetProperty.PortNumber
    Get
      Return (DirectCast(_vPORTImpl, INTERFACEs.IPORTEthernetProperty)).PortNumber
    End Get
  End Property

  Public ReadOnly Property PORTImpl As INTERFACEs.IPORT Implements INTERFACEs.IPORTProperty.PORTImpl
    Get
      ' It returns the port's own PORTImpl, not the wrapped object itself.
      Return _vPORTImpl.PORTImpl
    End Get
  End Property

  Private ReadOnly Property IsDisposed As Boolean
    Get
      Return _vPORTImpl.IsDisposed
    End Get
  End Property

  Public ReadOnly Property Type As Enums.PORTtype Implements INTERFACEs.IPORTProperty.Type
    Get
      Return _vPORTImpl.Type
    End Get
  End Property

  Public ReadOnly Property ReadError As IO.Ports.SerialError Implements INTERFACEs.IPORTProperty.ReadError
    Get
      Return _vPORTImpl.ReadError
    End Get
  End Property

  Public Overridable Property ReadWaittime As Integer Implements INTERFACEs.IPORTProperty.ReadWaittime
    Get
      Return _vPORTImpl.ReadWaittime
    End Get
    Set(value As Integer)
      ' This is the only setter. It writes through to the port, so a handler that changes it
      ' changes the port's value.
      _vPORTImpl.ReadWaittime = value
    End Set
  End Property
End Class

<Serializable()>
<DebuggerNonUserCode()>
Public Class ProtocolEventArgs : Inherits System.EventArgs : Implements INTERFACEs.IProtocolProperty, INTERFACEs.ISendDataProperty, INTERFACEs.IRecievedDataProperty
  Private _vProtocolImpl As INTERFACEs.IProtocol

  ''' <summary>
  ''' This leaves the protocol unset. Every property except ProtocolImpl throws
  ''' NullReferenceException until SetProtocolImpl is called.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(vProtocolImpl As INTERFACEs.IProtocol)
    _vProtocolImpl = vProtocolImpl
  End Sub

  Public Sub SetProtocolImpl(vProtocolImpl As INTERFACEs.IProtocol)
    ' This replaces the wrapped protocol, so anything still holding this instance then reads the
    ' new protocol's values.
    _vProtocolImpl = vProtocolImpl
  End Sub
#Region "INTERFACE Properties"
  Public ReadOnly Property Duration As Long Implements INTERFACEs.IProtocolProperty.Duration
    Get
      Return _vProtocolImpl.Duration
    End Get
  End Property

  Public ReadOnly Property ProtocolImpl As INTERFACEs.IProtocol
    Get
      ' It returns the field itself and implements no interface member, unlike the forwarding
      ' properties.
      Return _vProtocolImpl
    End Get
  End Property

#Region "ISendDataProperty Implement"
  Public ReadOnly Property Address As String Implements INTERFACEs.ISendDataProperty.Address
    Get
      Return _vProtocolImpl.Address
    End Get
  End Property

  Public ReadOnly Property Command As String Implements INTERFACEs.ISendDataProperty.Command
    Get
      Return _vProtocolImpl.Command
    End Get
  End Property

  Public ReadOnly Property AddINF As String Implements INTERFACEs.ISendDataProperty.AddINF
    Get
      Return _vProtocolImpl.AddINF
    End Get
  End Property


  Public ReadOnly Property Activity As Core.Enums.SendActivity Implements INTERFACEs.ISendDataProperty.Activity
    Get
      Return _vProtocolImpl.Activity
    End Get
  End Property

  Public ReadOnly Property Protocol As String Implements INTERFACEs.ISendDataProperty.Protocol
    Get
      Return _vProtocolImpl.Protocol
    End Get
  End Property

  Public ReadOnly Property SendDate As Date Implements INTERFACEs.ISendDataProperty.SendDate
    Get
      Return _vProtocolImpl.SendDate
    End Get
  End Property
#End Region

#Region "IRecievedDataProperty Implement"
  Public ReadOnly Property Answer As String Implements INTERFACEs.IRecievedDataProperty.Answer
    Get
      Return _vProtocolImpl.Answer
    End Get
  End Property

  Public ReadOnly Property AnswerRecievedArray As String() Implements INTERFACEs.IRecievedDataProperty.AnswerRecievedArray
    Get
      Return _vProtocolImpl.AnswerRecievedArray
    End Get
  End Property

  Public ReadOnly Property RecievedDate As Date Implements INTERFACEs.IRecievedDataProperty.RecievedDate
    Get
      Return _vProtocolImpl.RecievedDate
    End Get
  End Property

  Public ReadOnly Property Result As Core.Enums.CHECKRESULT Implements INTERFACEs.IRecievedDataProperty.Result
    Get
      Return _vProtocolImpl.Result
    End Get
  End Property
#End Region
#End Region

End Class
End Namespace
