' Event data for dispose and mask-change notifications, each holding only the Py source passed in.
' Their extra properties read the source's state when they are accessed, not when the event was
' created.
Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Daten des Ereignisses "DeviceDriver.Disposed".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DisposedEventArgs : Inherits SourceObjectEventArgs

  ''' <summary>
  ''' Gives the same text as the base: the source's own ToString.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(py As Py)
    MyBase.New(py)
  End Sub

  Public Overridable ReadOnly Property IsDisposed() As Boolean
    Get
      ' Without a source the event reports not disposed instead of throwing.
      If _py Is Nothing Then Return False
      Return _py.IsDisposed
    End Get
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.Disposing".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DisposingEventArgs : Inherits SourceObjectEventArgs

  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(ByVal py As Py)
    MyBase.New(py)
  End Sub
End Class

''' <summary>
''' Daten des Ereignisses "DeviceDriver.MaskedChanged".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class MaskedChangedEventArgs : Inherits SourceObjectEventArgs

  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(ByVal py As Py)
    MyBase.New(py)
  End Sub
  Public Overridable ReadOnly Property Masked() As Boolean
    Get
      ' Reads the source's current Masked value, so a change made after the event was raised shows
      ' here too.
      Return _py.Masked
    End Get
  End Property

End Class
