''' <summary>
''' Daten der Diagnose-Ereignisse EventRaising, EventRaised und EventQueued: der Name des
''' Ereignisses und seine Daten. Die Ereigniswarteschlange der DeviceCollection hält diese Einträge.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class RaiseEventArgs : Inherits RaiseEventNameEventArgs
  ''' <summary>
  ''' Friend, so the queue can give a queued name the newest args.
  ''' </summary>
  Friend _e As EventArgs
  Private _eventname As Enums.EventName
  Public Overrides Function ToString() As String
    Return String.Format("{0} ({1})", _eventname, _e)
  End Function
  Public Sub New(eventname As Enums.EventName, e As EventArgs)
    MyBase.New()
    _eventname = eventname
    _e = e
  End Sub
  Public ReadOnly Property EventName As Enums.EventName
    Get
      Return _eventname
    End Get
  End Property
  Public ReadOnly Property e As EventArgs
    Get
      Return _e
    End Get
  End Property
End Class

''' <summary>
''' Ereigniswarteschlange der DeviceCollection im EventMode Manual; je Ereignisname höchstens ein
''' Eintrag.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")>
Public Class DeviceEventCollection : Inherits List(Of RaiseEventArgs)
  Public Overloads Function Contains(eventname As Enums.EventName) As Boolean
    Return GetEventArgs(eventname) IsNot Nothing
  End Function
  Public Function GetEventArgs(eventname As Enums.EventName) As RaiseEventArgs
    For Each ea In Me
      If ea.EventName = eventname Then Return ea
    Next
    Return Nothing
  End Function
End Class
