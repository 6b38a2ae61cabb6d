' Wrappers that expose the port opened, closing and closed event data of the API port layer to
' handlers of this library. Each class keeps the wrapped object and forwards every property to it,
' ToString included. The settable properties write straight into the wrapped object, so a
' handler's choice to close a port or to cancel closing is held in that shared instance, where the
' code that created it can read it.
Imports System.ComponentModel
Imports System.Security.Permissions

''' <summary>
''' Daten des Ereignisses "DeviceDriver.PortOpend".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class PortOpenedEventArgs : Inherits RaiseEventNameEventArgs

  Private _e As Global.DALDATOR.API.Port.Port.PortOpenedEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  ''' <summary>
  ''' The base constructor runs implicitly; e is stored without a check, and every property reads
  ''' from it.
  ''' </summary>
  Public Sub New(e As Global.DALDATOR.API.Port.Port.PortOpenedEventArgs)
    _e = e
  End Sub

  'properties
  Public ReadOnly Property ErrorMessage() As String
    Get
      Return _e.ErrorMessage
    End Get
  End Property
  Public ReadOnly Property PortName() As String
    Get
      Return _e.PortName
    End Get
  End Property

  Public ReadOnly Property FoundPortCount() As Integer
    Get
      Return _e.FoundPortCount
    End Get
  End Property
  Public ReadOnly Property OpenedPortCount() As Integer
    Get
      Return _e.OpenedPortCount
    End Get
  End Property
  Public ReadOnly Property PortNumber() As Integer
    Get
      Return _e.PortNumber
    End Get
  End Property
  Public ReadOnly Property PortOpened() As Boolean
    Get
      Return _e.PortOpened
    End Get
  End Property

  ''' <summary>
  ''' Setting this writes into the wrapped event data, so the change is visible to anyone holding
  ''' that object.
  ''' </summary>
  Public Overridable Property CloseThisPort() As Boolean
    Get
      Return _e.CloseThisPort
    End Get
    Set(ByVal value As Boolean)
      _e.CloseThisPort = value
    End Set
  End Property
  ''' <summary>
  ''' Auch false setzen, wenn Alle Geräte geschlossen werden sollen.
  ''' </summary>
  Public Overridable Property CloseAllPorts() As Boolean
    Get
      Return _e.CloseAllPorts
    End Get
    Set(ByVal value As Boolean)
      _e.CloseAllPorts = value
    End Set
  End Property
End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.PortClosing".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class PortClosingEventArgs : Inherits RaiseEventNameEventArgs

  Private _e As Global.DALDATOR.API.Port.Port.PortClosingEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  Public Sub New(e As Global.DALDATOR.API.Port.Port.PortClosingEventArgs)
    _e = e
  End Sub


  ''' <summary>
  ''' Das Schließen dieses Ports abbrechen.
  ''' </summary>
  Public Overridable Property CancelClosingThisPort() As String
    Get
      ' The wrapped Boolean is exposed as text: CStr gives "True" or "False", and the setter
      ' converts back with CBool, which throws InvalidCastException for text such as "yes".
      Return CStr(_e.CancelClosingThisPort)
    End Get
    Set(ByVal value As String)
      _e.CancelClosingThisPort = CBool(value)
    End Set
  End Property

  ''' <returns>Name des zu schließenden port</returns>
  Public Overridable ReadOnly Property PortName() As String
    Get
      Return _e.PortName
    End Get
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.PortClosed".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class PortClosedEventArgs : Inherits RaiseEventNameEventArgs
  Private _e As Global.DALDATOR.API.Port.Port.PortClosedEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  ''' <summary>
  ''' Same forwarding pattern: nothing is copied, so the error message and port name are read from
  ''' the wrapped object on each access.
  ''' </summary>
  Public Sub New(e As Global.DALDATOR.API.Port.Port.PortClosedEventArgs)
    _e = e
  End Sub


  Public ReadOnly Property ErrorMessage() As String
    Get
      Return _e.ErrorMessage
    End Get
  End Property

  Public ReadOnly Property PortName() As String
    Get
      Return _e.PortName
    End Get
  End Property
End Class
