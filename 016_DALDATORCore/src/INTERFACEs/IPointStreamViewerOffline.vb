Imports System.IO
Imports System.ComponentModel
Imports System.Drawing
Namespace INTERFACEs
''' <summary>
''' Offline trend viewer that loads streams through readers and adds saving, comments, logo and
''' cursor display.
''' </summary>
Public Interface IPointStreamViewerOffline
    Inherits ITrendControl


#Region "Settings"

#Region "DoubleFormat"
    Sub SetDoubleFormat(ByVal value As String)
    ReadOnly Property DoubleFormat() As String
#End Region

#End Region

#Region "Properties"

    '''SymbolArray
    ReadOnly Property SymbolArray() As Drawing.Bitmap()

#End Region

#Region "Functions"

#Region "ShowCursors"
    ''' <summary>
    ''' SetShowCursors returns Boolean, while ShowCursors is read-only; _ShowCursorsChanged
    ''' announces changes.
    ''' </summary>
    Function SetShowCursors(ByVal value As Boolean) As Boolean
    ReadOnly Property ShowCursors() As Boolean

    Event _ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Logo"
    Sub SetLogo(ByVal value As Bitmap)
    ReadOnly Property Logo() As Bitmap
    ''' <summary>
    ''' Logo disposal and viewer disposal both raise events with cancel args.
    ''' </summary>
    Event _LogoDisposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
#End Region

#Region "Disposing"
    Event _Disposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
#End Region

#Region "Comment"
#Region "CommentText"
    Sub SetCommentText(ByVal value As String)
    ReadOnly Property CommentText() As String
#End Region
#End Region

#Region "Load"

    ''' <summary>
    ''' LoadFileAsync is asynchronous. Progress, header and end come through _LoadProgress,
    ''' _StreamHeaderLoaded and _LoadEnd, and IsLoading, IsLoadSuccess and IsLoadCanceled give the
    ''' state.
    ''' </summary>
    Overloads Sub LoadFileAsync(ByVal fullFilename As String)
    Overloads Sub LoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As Classes.OsiTabpageSettings)
    Sub CancelLoadingAndWaitForExit()

#End Region

#Region " Diagram"

    ''' close this diagramm
    Overloads Function Close() As Boolean
#End Region

#Region "Reader"
    Sub AddReader(ByVal value As INTERFACEs.IPointStreamReader)
    ''' <summary>
    ''' Saving is asynchronous and reported through _SaveBegin and _SaveEnd; IsSaving and
    ''' SavingFullFilename expose the running save.
    ''' </summary>
    Sub SaveToFileAsync(ByVal fullFilename As String)
    ''' <summary>
    ''' CreateReader returns a reader for a file, while AddReader is a separate call.
    ''' </summary>
    Function CreateReader(ByVal fullFilename As String) As IPointStreamReader

#End Region


#End Region

#Region "Events"

#Region "Load"
#Region "Begin"
    Event _LoadBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
#End Region
#Region "End"
    Event _LoadEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
#End Region
#End Region

#Region "Save"
#Region "Begin"
    Event _SaveBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveBeginEventArgs)
#End Region
    ReadOnly Property SavingFullFilename() As String
#Region "End"
    Event _SaveEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveEndEventArgs)
#End Region
#End Region

#Region "Channels"
    Event _ViewerRequired(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineFileEventArgs)
    Event _StreamReaderCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _StreamHeaderLoaded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerHeaderLoadedEventArgs)
    Event _LoadProgress(ByVal sender As Object, ByVal e As EventArgs.ProgressChangedEventArgs)
#End Region

#End Region

#Region "Properties"

#Region "Load/Save"

    ''' True if this viewer is loading off a file
    ReadOnly Property IsLoading() As Boolean
    ''' True if loading off a file succeeded
    ReadOnly Property IsLoadSuccess() As Boolean
    ''' True if loading off a file canceled
    ReadOnly Property IsLoadCanceled() As Boolean

#End Region

#Region "Reader"

    ''' <summary>
    ''' Reader is a single reader, and Readers is the whole collection.
    ''' </summary>
    ReadOnly Property Reader() As INTERFACEs.IPointStreamReader
    ReadOnly Property Readers() As classes.PointStreamReaderCollection

    'readed keys in the active stream
    ReadOnly Property ReaderInfoSupported() As Boolean
    '' key writing supported
    ReadOnly Property ReaderSaveSupported() As Boolean
    '' key paint supported
    ReadOnly Property ReaderPaintSupported() As Boolean

#Region "Save"
    ''' True if this viewer is saving into a file
    ReadOnly Property IsSaving() As Boolean
    ''' True if saving in a file supported
    ReadOnly Property SaveSupported() As Boolean

#End Region

#End Region

#End Region

#Region "TemperatureCorrection"
    ''' <summary>
    ''' Both correction inputs (effective wavelength in µm, emissivity in %) are set together and
    ''' read back through two properties; the viewer shows the history corrected for them.
    ''' </summary>
    Sub SetTemperatureCorrectionData(ByVal detectorEffectiveWaveLength As Single, ByVal userEmissivity As Single)
    ReadOnly Property TemperatureCorrectionDetectorEffectiveWaveLength() As Single
    ReadOnly Property TemperatureCorrectionUserEmissivity() As Single
#End Region

End Interface
End Namespace
