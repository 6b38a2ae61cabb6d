' Declares a demo player that is opened on an IPointStreamViewerOffline with OsiDemoData and
' stopped with Close. It reports through the _Begin, _Progress and _End events and can be paused
' through Paused and SetPaused.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace INTERFACEs
Public Interface IPointStreamDemo
    Inherits IDisposableEx

    ReadOnly Property PauseRequired() As Boolean
    Property Paused() As Boolean
    Sub SetPaused(ByVal value As Boolean)

    ''' <summary>
    ''' The e parameter of this event is typed OsiOnlineData.
    ''' </summary>
    Event _Begin(ByVal sender As Object, ByVal e As OsiOnlineData)
    Event _Progress(ByVal sender As Object, ByVal e As PointStreamViewerDemoProgressEventArgs)
    Event _End(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub Open(ByVal viewer As IPointStreamViewerOffline, ByVal demoData As OsiDemoData)
    Sub Close()

    ReadOnly Property IsBusy() As Boolean

    ReadOnly Property OnlineData() As OsiOnlineData
    ReadOnly Property OfflineData() As OsiOfflineData
    ReadOnly Property DemoData() As OsiDemoData
    ReadOnly Property DemoFullFilename() As String

End Interface
End Namespace
