' Declares a pausable, disposable demo generator that is opened with a viewer and demo data and
' closed again. It reports its run through begin, progress and end events. IsBusy and the online,
' offline and demo data properties expose its state.
Namespace INTERFACEs

    Public Interface IPointStreamDemo

        Inherits IDisposableEx

        ReadOnly Property PauseRequired() As Boolean
        Property Paused() As Boolean
        Sub SetPaused(ByVal value As Boolean)

        'OnlineData/Offline/Demo:
        Sub Open(ByVal viewer As IPointStreamViewerOffline, ByVal demoData As Classes.OsiDemoData)
        Sub Close()

        ''' <summary>
        ''' _Begin passes the OsiOnlineData object itself as the event argument, not an EventArgs
        ''' subclass.
        ''' </summary>
        Event _Begin(ByVal sender As Object, ByVal e As Classes.OsiOnlineData)
        Event _Progress(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerDemoProgressEventArgs)
        Event _End(ByVal sender As Object, ByVal e As System.EventArgs) '(Stopped or Canceled)

        ReadOnly Property IsBusy() As Boolean
        ReadOnly Property OnlineData() As Classes.OsiOnlineData
        ReadOnly Property OfflineData() As Classes.OsiOfflineData
        ReadOnly Property DemoData() As Classes.OsiDemoData
        ReadOnly Property DemoFullFilename() As String
    End Interface

End Namespace
