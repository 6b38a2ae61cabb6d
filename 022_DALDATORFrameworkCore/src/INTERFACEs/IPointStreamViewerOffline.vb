' Declares a trend control that shows point-stream data from files. Loading and saving run
' asynchronously and are bracketed by begin and end events. Further events cover progress, viewer
' requests, reader creation and header loading. A viewer holds a reader collection plus a current
' reader and reports what that reader supports. It also carries display settings such as number
' format, cursor symbols, logo and comment text, and two temperature correction values.
Namespace INTERFACEs

    Public Interface IPointStreamViewerOffline
        Inherits INTERFACEs.ITrendControl

        'FileManager:
        'Properties:

        Sub SetDoubleFormat(ByVal value As String)
        ReadOnly Property DoubleFormat() As String

        'Cursor Symbols
        ReadOnly Property SymbolArray() As Drawing.Bitmap()

        ''' <summary>
        ''' SetShowCursors returns a Boolean and ShowCursors is read-only, so cursor display changes
        ''' only through the Set function. _ShowCursorsChanged is its change event.
        ''' </summary>
        Function SetShowCursors(ByVal value As Boolean) As Boolean
        ReadOnly Property ShowCursors() As Boolean
        Event _ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' Logo is likewise changed only through SetLogo. _LogoDisposing and _Disposing use the
        ''' cancel-args type.
        ''' </summary>
        Sub SetLogo(ByVal value As System.Drawing.Bitmap)
        ReadOnly Property Logo() As System.Drawing.Bitmap
        Event _LogoDisposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
        Event _Disposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)

        Sub SetCommentText(ByVal value As String)
        ReadOnly Property CommentText() As String

        'Methods:

        'Desktop/Mobile:
        Sub LoadFileAsync(ByVal fullFilename As String)
        ''' <summary>
        ''' This overload adds tab-page settings to the asynchronous load.
        ''' </summary>
        Sub LoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As Classes.OsiTabpageSettings)
        Sub CancelLoadingAndWaitForExit()

        'Online:
        Function Close() As Boolean
        ''' <summary>
        ''' Besides the single Reader property, a viewer holds the Readers collection, and
        ''' CreateReader takes a file path.
        ''' </summary>
        Sub AddReader(ByVal value As INTERFACEs.IPointStreamReader)
        Sub SaveToFileAsync(ByVal fullFilename As String)
        Function CreateReader(ByVal fullFilename As String) As INTERFACEs.IPointStreamReader

        'Events:
        Event _LoadBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
        Event _LoadEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _SaveBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveBeginEventArgs)
        ReadOnly Property SavingFullFilename() As String
        Event _SaveEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveEndEventArgs)
        Event _ViewerRequired(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineFileEventArgs)
        Event _StreamReaderCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs) 'Important Events
        Event _StreamHeaderLoaded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerHeaderLoadedEventArgs) 'Important Events
        Event _LoadProgress(ByVal sender As Object, ByVal e As EventArgs.ProgressChangedEventArgs)

        ''' <summary>
        ''' Loading state is split into three flags: running, succeeded and canceled.
        ''' </summary>
        ReadOnly Property IsLoading() As Boolean
        ReadOnly Property IsLoadSuccess() As Boolean
        ReadOnly Property IsLoadCanceled() As Boolean
        ReadOnly Property Reader() As INTERFACEs.IPointStreamReader
        ReadOnly Property Readers() As Classes.PointStreamReaderCollection
        ReadOnly Property ReaderInfoSupported() As Boolean
        ReadOnly Property ReaderSaveSupported() As Boolean
        ReadOnly Property ReaderPaintSupported() As Boolean

        ReadOnly Property IsSaving() As Boolean
        ReadOnly Property SaveSupported() As Boolean

        ''' <summary>
        ''' Both correction values are set together in one call and read back through the two Single
        ''' properties below.
        ''' </summary>
        Sub SetTemperatureCorrectionData(ByVal detectorEffectiveWaveLength As Single, ByVal userEmissivity As Single)

        ReadOnly Property TemperatureCorrectionDetectorEffectiveWaveLength() As Single
        ReadOnly Property TemperatureCorrectionUserEmissivity() As Single
    End Interface

End Namespace
