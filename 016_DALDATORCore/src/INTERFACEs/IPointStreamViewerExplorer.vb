' Declares a container that hosts many offline point-stream viewers as tab pages. It creates,
' adds, opens, selects and closes viewers, loads files or demo data into them, and renders
' clipboard and print images of the trends. Events mark each step of a viewer's life, from
' creation and tab addition through loading and saving to closing, with cancel-args forms for
' removing, closing, disposing and load begin. Shared settings such as the logo template, number
' format, viewer template and tab text colors are written through Set members and read back
' through properties.
Imports System.Drawing
Namespace INTERFACEs
Public Interface IPointStreamViewerExplorer
    Inherits INTERFACEs.ILanguageProperty

#Region "Settings"
    Property FocusingAllowed() As Boolean

#Region "General"
    ''' <summary>
    ''' _ViewerCreated and _ViewerDisposed carry the affected viewer in
    ''' PointStreamViewerOfflineEventArgs and are grouped apart from the tab-control events below.
    ''' </summary>
    Event _ViewerCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _ViewerDisposed(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
#End Region

#Region "Tabcontrol"
    Event _ViewerAdded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _ViewerRemoved(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    ''' <summary>
    ''' _ViewerRemoving and _ViewerClosing pass PointStreamViewerOfflineCancelEventArgs, rather than
    ''' the plain args used by _ViewerAdded and _ViewerRemoved.
    ''' </summary>
    Event _ViewerRemoving(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
    Event _ViewerClosing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
#End Region

#Region "CopyClip"

#Region "Channel Splitting"
#Region "Table"
    ''' <summary>
    ''' The split-table count is an Int32 property paired with SetCopyClipChannelSplittTableCount,
    ''' which returns a Boolean, and with _CopyClipChannelSplittTableCountChanged, which carries
    ''' plain System.EventArgs.
    ''' </summary>
    Property CopyClipChannelSplittTableCount() As Int32
    '    ''function corresponding to CopyClipChannelSplittTableCount property (all variables must be ByVal)
    Function SetCopyClipChannelSplittTableCount(ByVal value As Int32) As Boolean
    Event _CopyClipChannelSplittTableCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region
#End Region

#End Region

#Region "DefaultTabpageText"

#End Region

#Region "DefaultTabpageTextEndColor"
    ''' <summary>
    ''' The start and end colors of the tab-page text each pair a read-write Color property with a
    ''' Set function that returns a Boolean.
    ''' </summary>
    Property DefaultTabpageTextEndColor() As Color
    ''function corresponding to DefaultTabpageTextEndColor property (all variables must be ByVal)
    Function SetDefaultTabpageTextEndColor(ByVal value As Color) As Boolean
#End Region

#Region "DefaultTabpageTextStartColor"
    Property DefaultTabpageTextStartColor() As Color
    ''function corresponding to DefaultTabpageTextStartColor property (all variables must be ByVal)
    Function SetDefaultTabpageTextStartColor(ByVal value As Color) As Boolean
#End Region

#End Region

#Region "Functions"

#Region "Viewer"

    ''' <summary>
    ''' AddViewer has four overloads. Settings come either as an OsiTabpageSettings object or as tab
    ''' text plus tool-tip text, either form may also take an existing viewer, and each overload
    ''' returns an IPointStreamViewerOffline.
    ''' </summary>
    Function AddViewer(ByVal tabPageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline
    Function AddViewer(ByVal viewer As IPointStreamViewerOffline, ByVal tabPageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline
    Function AddViewer(ByVal tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline
    Function AddViewer(ByVal viewer As IPointStreamViewerOffline, ByVal tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline

    ''' <summary>
    ''' OpenViewer is declared here for online and offline data and again further down for a demo
    ''' file name or OsiDemoData, and all four forms return IPointStreamViewerOffline.
    ''' </summary>
    Function OpenViewer(ByVal onlineData As Classes.OsiOnlineData) As IPointStreamViewerOffline
    Function OpenViewer(ByVal offlineData As Classes.OsiOfflineData) As IPointStreamViewerOffline
    Function LoadHistory() As IPointStreamViewerOffline
    Function ReLoadHistory() As IPointStreamViewerOffline

#End Region

#End Region

#Region "Properties"

#Region "General"

#Region "RangeControl"
    ''' <summary>
    ''' The range controls for the X axis and for the right and left Y axes are exposed read-only as
    ''' ICarSystemControl.
    ''' </summary>
    ReadOnly Property RangeXcontrol() As ICarSystemControl
    ReadOnly Property RangeYcontrolRight() As ICarSystemControl
    ReadOnly Property RangeYcontrolLeft() As ICarSystemControl
#End Region

#End Region

#Region "TimeScale"
    ''' <summary>
    ''' Each scale visibility flag is written through a Sub and read through a read-only property,
    ''' and the Y scale flag is keyed by a UniqueState value in both directions.
    ''' </summary>
    Overloads Sub SetScalingYautoVisible(ByVal value As Boolean)
    ReadOnly Property ScalingYautoVisible() As Boolean

    Overloads Sub SetScalingXvisible(ByVal value As Boolean)
    ReadOnly Property ScalingXvisible() As Boolean

    Overloads Sub SetScalingYvisible(ByVal unique As Enums.UniqueState, ByVal value As Boolean)
    ReadOnly Property ScalingYvisible(ByVal unique As Enums.UniqueState) As Boolean

#End Region

#End Region

#Region "Events"

#Region "Channels"

#Region "LoadStreamHeader"
    '<Summary>
    'Event that occurs when Viewer standart data loaded.
    '<Remarks>
    'Used for CopyClipComment
    '</Remarks>
    ' </Summary>
    Event _ViewerStreamHeaderLoaded(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerHeaderLoadedEventArgs)

#Region "Load/Save"
#Region "LoadCommentStream"
    ''' raised when Comment streams are loaded from file
    Event _LoadFromCommentStream(ByVal sender As Object, ByVal info As System.Runtime.Serialization.SerializationInfo)
#End Region
#Region "SaveToCommentStream"
    '' raised when Comment streams are saved outside the file
    Event _SaveToCommentStream(ByVal sender As Object, ByVal info As System.Runtime.Serialization.SerializationInfo)
#End Region
#End Region

#End Region

#End Region

#End Region

#Region "Properties"

#Region "LogoTemplate"
    '<Summary>Get LogoTemplate for all Viewers.</Summary>
    ReadOnly Property LogoTemplate() As Bitmap
    ''' <summary>
    ''' The logo template and the number format are set through Subs instead of property setters and
    ''' read back through read-only properties.
    ''' </summary>
    Sub SetLogoTemplate(ByVal value As Bitmap)
#End Region

#Region "DoubleFormat"
    Sub SetDoubleFormat(ByVal value As String)
    ReadOnly Property DoubleFormat() As String
#End Region

#Region "SelectingViewer"
    ReadOnly Property SelectingViewer() As Boolean
#End Region

#Region "CopyClip"

#Region "CopingMode"
    '<Summary>Gets the Coping Mode.</Summary>
    ReadOnly Property CopingMode() As Enums.PointStreamTrendCopingMode
#End Region

#End Region

#Region "Viewer"
#End Region

#Region "ViewerTemplate"
    ''' <summary>
    ''' Get ViewerTemplate for Offline Trend.
    ''' </summary>
    ReadOnly Property ViewerTemplate() As ITrendControl
    ''' <summary>
    ''' The viewer template is an ITrendControl, the same type that CreateViewer returns.
    ''' </summary>
    Sub SetViewerTemplate(ByVal value As ITrendControl)
#End Region


#End Region

#Region "Functions"

#Region "Channels"

#Region "Load"

    Function CreateViewer() As ITrendControl

    ''' <summary>
    ''' LoadFileArrayAsync returns an array of viewers for an array of file names, optionally with
    ''' one tab-page settings object, while the demo and reload loaders return a single viewer.
    ''' </summary>
    Function LoadFileArrayAsync(ByVal fileArray() As String, ByVal tabpageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline()
    Function LoadFileArrayAsync(ByVal fileArray() As String) As IPointStreamViewerOffline()
    Overloads Function LoadDemoFileAsync(ByVal fullFilename As String) As IPointStreamViewerOffline
    Overloads Function LoadDemoFileAsync(ByVal demoData As Classes.OsiDemoData) As IPointStreamViewerOffline
    Function ReLoadFileAsync(ByVal fullFilename As String) As IPointStreamViewerOffline
    Function ReLoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As Classes.OsiTabpageSettings) As IPointStreamViewerOffline

#End Region

#Region "CopyClip"
    ''' <summary>
    ''' CopyClip takes the image size and optionally a user bitmap, comment text that defaults to
    ''' empty, and a target that defaults to TrendAndTable, and returns one bitmap.
    ''' </summary>
    Overloads Function CopyClip(ByVal imageWidth As Int32, ByVal imageHeight As Int32, Optional ByVal userImage As Drawing.Bitmap = Nothing, Optional ByVal commentText As String = "", Optional ByVal target As Enums.PointStreamTrendCopyClipTarget = Enums.PointStreamTrendCopyClipTarget.TrendAndTable) As Drawing.Bitmap
    ''' <summary>
    ''' CopyPrintClip returns an array of bitmaps and takes either the comment text or a flag for
    ''' showing a comment dialog.
    ''' </summary>
    Function CopyPrintClip(ByVal imageWidth As Int32, ByVal imageHeight As Int32, ByVal commentText As String) As Drawing.Bitmap()
    Function CopyPrintClip(ByVal imageWidth As Int32, ByVal imageHeight As Int32, ByVal showCommentDialog As Boolean) As Drawing.Bitmap()
#End Region

#End Region

#Region "Viewer"
    Overloads Function Close() As Boolean
    Sub SelectViewer(ByVal value As INTERFACEs.IPointStreamViewerOffline)
    ''' <summary>
    ''' AddReader has the same signature that IPointStreamViewerOffline declares for a single
    ''' viewer.
    ''' </summary>
    Sub AddReader(ByVal value As INTERFACEs.IPointStreamReader)
#End Region

#End Region

#Region "Properties"

#Region "Channels"

#Region "Viewers"
    ReadOnly Property Viewers() As Classes.PointStreamViewerCollection
    Function OpenViewer(ByVal demoFullFilename As String) As IPointStreamViewerOffline
    Function OpenViewer(ByVal demoData As Classes.OsiDemoData) As IPointStreamViewerOffline
    Sub CloseViewer(ByVal viewer As INTERFACEs.IPointStreamViewerOffline)
#End Region

#End Region

#Region "Functions"

#Region "CopyClip"


    ''' <summary>
    ''' Selection changes come as a pair: _SelectedViewerChanging has its own args type, while
    ''' _SelectedViewerChanged uses the common viewer args.
    ''' </summary>
    Event _SelectedViewerChanged(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _SelectedViewerChanging(ByVal sender As Object, ByVal e As EventArgs.PointStreamSelectedViewerChangingEventArgs)
    Event _ViewerDisposing(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
    Event _ViewerOpened(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _ViewerClosed(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _ViewerChannelsCreated(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    ''' <summary>
    ''' Load and save are bracketed by begin and end events, with cancel args for load begin and
    ''' dedicated args types for the save pair. They mirror the _LoadBegin, _LoadEnd, _SaveBegin and
    ''' _SaveEnd events of IPointStreamViewerOffline.
    ''' </summary>
    Event _ViewerLoadBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs)
    Event _ViewerLoadEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
    Event _ViewerSaveBegin(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveBeginEventArgs)
    Event _ViewerSaveEnd(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineSaveEndEventArgs)

    Event _ViewerPauseChanged(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
#End Region

    ''' <summary>
    ''' SelectedViewer has no setter in this contract, and SelectViewer is the member that takes a
    ''' viewer.
    ''' </summary>
    ReadOnly Property SelectedViewer() As INTERFACEs.IPointStreamViewerOffline
    ReadOnly Property TrendsTotalViewImage() As Drawing.Bitmap

    ''' returns true if is in closing process
    ReadOnly Property IsClosing() As Boolean
    ''' returns true if the trend control is closed
    ReadOnly Property IsClosed() As Boolean

#End Region

#End Region

End Interface
End Namespace
