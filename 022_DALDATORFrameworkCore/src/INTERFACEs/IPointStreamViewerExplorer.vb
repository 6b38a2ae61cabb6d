' Declares a container that manages many offline trend viewers: it adds, opens, loads, selects and
' closes them. Each viewer's lifecycle is reported through the container's own events, which carry
' the viewer in their event arguments. The container also holds shared settings such as scaling
' visibility, tab-page colours, number format, logo template and viewer template. Copy functions
' render the viewers into bitmaps for clipboard or print use. Removing, closing, disposing and
' load-begin events use a cancel-args type, unlike the plain notifications.
Namespace INTERFACEs

    Public Interface IPointStreamViewerExplorer
        Inherits INTERFACEs.ILanguageProperty

        Property [FocusingAllowed]() As Boolean

        Event _ViewerCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerDisposed(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerAdded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerRemoved(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        ''' <summary>
        ''' Removing and closing use the cancel-args type, while created, disposed, added and
        ''' removed use the plain viewer args.
        ''' </summary>
        Event _ViewerRemoving(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
        Event _ViewerClosing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)

        '[CopyClip]
        Function SetCopyClipChannelSplittTableCount(ByVal value As Integer) As Boolean
        ''' <summary>
        ''' The count can be written through this property or through
        ''' SetCopyClipChannelSplittTableCount above, which also returns a Boolean.
        ''' _CopyClipChannelSplittTableCountChanged is its change event.
        ''' </summary>
        Property CopyClipChannelSplittTableCount() As Integer
        Event _CopyClipChannelSplittTableCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Function SetDefaultTabpageTextEndColor(ByVal value As System.Drawing.Color) As Boolean
        ''' <summary>
        ''' Tab-page text colours come as an end colour and a start colour, each with the same Set
        ''' function and property pair as the copy-clip count.
        ''' </summary>
        Property DefaultTabpageTextEndColor() As System.Drawing.Color

        Function SetDefaultTabpageTextStartColor(ByVal value As System.Drawing.Color) As Boolean
        Property DefaultTabpageTextStartColor() As System.Drawing.Color

        Event _ViewerPauseChanged(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)

        ''' <summary>
        ''' Of the four AddViewer overloads, two take only tab-page data (settings, or text and
        ''' tooltip) and two also take an existing viewer. Each returns an
        ''' IPointStreamViewerOffline.
        ''' </summary>
        Function AddViewer(ByVal tabPageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline
        Function AddViewer(ByVal viewer As IPointStreamViewerOffline, ByVal tabPageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline
        Function AddViewer(ByVal tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline
        Function AddViewer(ByVal viewer As IPointStreamViewerOffline, ByVal tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline

        'Online:
        Function OpenViewer(ByVal onlineData As Classes.OsiOnlineData) As IPointStreamViewerOffline

        'OnlineData/Offline:
        Function OpenViewer(ByVal offlineData As Classes.OsiOfflineData) As IPointStreamViewerOffline

        ''' <summary>
        ''' History loading returns a single viewer, like the Add and Open methods.
        ''' </summary>
        Function LoadHistory() As IPointStreamViewerOffline
        Function ReLoadHistory() As IPointStreamViewerOffline

        ReadOnly Property RangeXcontrol() As ICarSystemControl
        ReadOnly Property RangeYcontrolRight() As ICarSystemControl
        ''' <summary>
        ''' One X range control and two Y range controls, left and right, are exposed.
        ''' </summary>
        ReadOnly Property RangeYcontrolLeft() As ICarSystemControl

        Sub SetScalingYautoVisible(ByVal value As Boolean)
        ReadOnly Property ScalingYautoVisible() As Boolean

        Sub SetScalingXvisible(ByVal value As Boolean)
        ReadOnly Property ScalingXvisible() As Boolean

        ''' <summary>
        ''' Y scaling visibility is keyed by UniqueState, whereas X scaling and automatic Y scaling
        ''' each have a single flag.
        ''' </summary>
        Sub SetScalingYvisible(ByVal unique As Enums.UniqueState, ByVal value As Boolean)
        ReadOnly Property ScalingYvisible(ByVal unique As Enums.UniqueState) As Boolean

        Event _ViewerStreamHeaderLoaded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerHeaderLoadedEventArgs)

        ''' <summary>
        ''' Comment-stream loading and saving surface as events carrying a SerializationInfo, the
        ''' name-value store of .NET serialization. Listeners can therefore read or add their own
        ''' entries.
        ''' </summary>
        Event _LoadFromCommentStream(ByVal sender As Object, ByVal info As Runtime.Serialization.SerializationInfo)
        Event _SaveToCommentStream(ByVal sender As Object, ByVal info As Runtime.Serialization.SerializationInfo)

        Sub SetLogoTemplate(ByVal value As System.Drawing.Bitmap)
        ReadOnly Property LogoTemplate() As System.Drawing.Bitmap

        ReadOnly Property DoubleFormat() As String
        ''' <summary>
        ''' The number format is a String set through SetDoubleFormat. IPointStreamViewerOffline
        ''' declares the same pair for each viewer.
        ''' </summary>
        Sub SetDoubleFormat(ByVal value As String)
        ReadOnly Property SelectingViewer() As Boolean

        ''' <summary>
        ''' ViewerTemplate and CreateViewer use ITrendControl rather than the offline viewer
        ''' interface.
        ''' </summary>
        Sub SetViewerTemplate(ByVal value As INTERFACEs.ITrendControl)
        ReadOnly Property ViewerTemplate() As INTERFACEs.ITrendControl

        Function CreateViewer() As INTERFACEs.ITrendControl
        ''' <summary>
        ''' LoadFileArrayAsync takes an array of file paths, with or without tab-page settings, and
        ''' returns an array of viewers.
        ''' </summary>
        Function LoadFileArrayAsync(ByVal fileArray() As String, ByVal tabpageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline()
        Function LoadFileArrayAsync(ByVal fileArray() As String) As IPointStreamViewerOffline()
        Function LoadDemoFileAsync(ByVal fullFilename As String) As IPointStreamViewerOffline
        Function LoadDemoFileAsync(ByVal demoData As Classes.OsiDemoData) As IPointStreamViewerOffline
        Function ReLoadFileAsync(ByVal fullFilename As String) As IPointStreamViewerOffline
        Function ReLoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline
        ''' <summary>
        ''' Only width and height are required. The rest default to no user image, an empty comment
        ''' text and the TrendAndTable target, so CopyClip(800, 600) uses TrendAndTable.
        ''' </summary>
        Function CopyClip(ByVal imageWidth As Integer, _
                          ByVal imageHeight As Integer, _
                          Optional ByVal userImage As Drawing.Bitmap = Nothing, _
                          Optional ByVal commentText As String = "", _
                          Optional ByVal target As Enums.PointStreamTrendCopyClipTarget = Enums.PointStreamTrendCopyClipTarget.TrendAndTable) As System.Drawing.Bitmap

        ''' <summary>
        ''' CopyPrintClip returns a Bitmap array rather than one bitmap. One overload takes the
        ''' comment text, the other a flag for showing a comment dialog.
        ''' </summary>
        Function CopyPrintClip(ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal commentText As String) As System.Drawing.Bitmap()
        Function CopyPrintClip(ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal showCommentDialog As Boolean) As System.Drawing.Bitmap()

        ReadOnly Property CopingMode() As Enums.PointStreamTrendCopingMode

        ''' <summary>
        ''' Close returns a Boolean, and IsClosing and IsClosed below expose the closing state.
        ''' </summary>
        Function Close() As Boolean

        'SelectedViewer/SelectedFileManager/SelectedFreezeMode should be the same, they are also pre pared for selecting multiple viewers (e.g. CopyClip )
        'Selected Viewer is used in HistoryDialog
        Sub SelectViewer(ByVal value As IPointStreamViewerOffline)
        ''' <summary>
        ''' AddReader has the same signature as on each offline viewer.
        ''' </summary>
        Sub AddReader(ByVal value As INTERFACEs.IPointStreamReader)
        ReadOnly Property Viewers() As Classes.PointStreamViewerCollection
        ''' <summary>
        ''' Together with the online and offline overloads above, OpenViewer accepts four sources:
        ''' OsiOnlineData, OsiOfflineData, a demo file path and OsiDemoData.
        ''' </summary>
        Function OpenViewer(ByVal demoFullFilename As String) As INTERFACEs.IPointStreamViewerOffline
        Function OpenViewer(ByVal demoData As Classes.OsiDemoData) As INTERFACEs.IPointStreamViewerOffline
        Sub CloseViewer(ByVal viewer As INTERFACEs.IPointStreamViewerOffline)
        Event _SelectedViewerChanged(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        ''' <summary>
        ''' _SelectedViewerChanging has its own event-args type, separate from the viewer args of
        ''' _SelectedViewerChanged.
        ''' </summary>
        Event _SelectedViewerChanging(ByVal sender As Object, ByVal e As EventArgs.PointStreamSelectedViewerChangingEventArgs)
        Event _ViewerDisposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
        Event _ViewerOpened(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerClosed(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerChannelsCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        ''' <summary>
        ''' These load and save events use the same event-args types as the viewer's _LoadBegin,
        ''' _LoadEnd, _SaveBegin and _SaveEnd.
        ''' </summary>
        Event _ViewerLoadBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
        Event _ViewerLoadEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        Event _ViewerSaveBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveBeginEventArgs)
        Event _ViewerSaveEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveEndEventArgs)
        ReadOnly Property SelectedViewer() As IPointStreamViewerOffline
        ReadOnly Property TrendsTotalViewImage() As System.Drawing.Bitmap
        ReadOnly Property IsClosing() As Boolean
        ReadOnly Property IsClosed() As Boolean
    End Interface

End Namespace
