Partial Public MustInherit Class Py
  ''' <summary>
  ''' The queue of a Py is worked off by the loop of its collection, or of its device when there is
  ''' no collection.
  ''' </summary>
  Public Overridable Sub TryRunDoEventThread() Implements DoEventsGenerator.IDoEventsGenerator.TryRunDoEventThread
    If DeviceCollection IsNot Nothing Then
      DeviceCollection.TryRunDoEventThread()
    ElseIf Device IsNot Nothing Then
      Device._doeventsgenerator.TryRunDoEventThread()
    End If
  End Sub
  Public Overridable Sub StopDoEventThread() Implements DoEventsGenerator.IDoEventsGenerator.StopDoEventThread
    If DeviceCollection IsNot Nothing Then
      DeviceCollection.StopDoEventThread()
    ElseIf Device IsNot Nothing Then
      Device._doeventsgenerator.StopDoEventThread()
    End If
  End Sub
  Public Overridable Sub StopDoEventThreadAndWait(tout As Integer) Implements DoEventsGenerator.IDoEventsGenerator.StopDoEventThreadAndWait
    If DeviceCollection IsNot Nothing Then
      DeviceCollection.StopDoEventThreadAndWait(tout)
    ElseIf Device IsNot Nothing Then
      Device._doeventsgenerator.StopDoEventThreadAndWait(tout)
    End If
  End Sub
End Class
