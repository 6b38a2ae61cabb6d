' Builds a drop-down tool menu whose entries are grouped into file, comment, zoom, same-scaling,
' measured-value and trend items, plus a blue, translated label type that heads the file group.
' CreateToolMenuItems fills one private field per entry by calling a protected overridable factory
' for each one. InsertToolMenuItems then walks those fields in a fixed order, adds every
' non-Nothing entry to DropDownItems, and closes each of the first five groups with a separator
' only when that group added something. Both overrides call the base first, and insertion reads
' the fields that creation wrote, so creation has to run before insertion. Subclasses change the
' menu by overriding a factory, either to return a derived item or to return Nothing and drop that
' entry, and the public read-only properties hand out the same instances that were inserted.
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs
Imports System.Drawing

''' <summary>
''' Keeps every entry in its own field so that derived menus and callers can reach a specific item
''' through its property once the menu has been built; the container itself runs no action of its
''' own.
''' </summary>
Public Class ToolMenuItemCarSystemTools

    Inherits ToolMenuItemCarSystemcore
#Region "members"
    '--------------------------------------------------------------------------------
    ' File Group
    Private _FileLabel As ToolStripLabelCarSystemFile
    ''' <summary>
    ''' Each field stays Nothing until CreateToolMenuItems assigns it, and stays Nothing afterwards
    ''' when its factory is overridden to return Nothing; InsertToolMenuItems skips such fields and
    ''' the matching property returns Nothing.
    ''' </summary>
    Private _Open As ToolMenuItemCarSystemFileOpen
    Private _viewHistory As ToolMenuItemCarSystemFileViewHistory
    Private _viewHistoryForTemperatureCorrection As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
    Private _RecentUsedFiles As ToolMenuItemCarSystemFileLastUsedFiles
    Private _Save As ToolMenuItemCarSystemFileSave
    Private _SaveAs As ToolMenuItemCarSystemFileSaveAs
    Private _Print As ToolMenuItemCarSystemFilePrint
    Private _FastPrint As ToolMenuItemCarSystemFileFastPrint
    Private _Preview As ToolMenuItemCarSystemFilePreview
    Private _CopClip As ToolMenuItemCarSystemFileCopyClip
    '--------------------------------------------------------------------------------
    ' Comment
    Private _CommentLbl As ToolStripLabelCarSystemComment
    ''' <summary>
    ''' In the menu the edit-off entry is placed before the edit-on entry, which is the reverse of
    ''' the order of these two fields.
    ''' </summary>
    Private _CommentEditOn As ToolMenuItemCarSystemCommentEditOn
    Private _CommentEditOff As ToolMenuItemCarSystemCommentEditOff
    Private _CommentLabel As ToolMenuItemCarSystemCommentLabel
    Private _CommentPoint As ToolMenuItemCarSystemCommentPoint
    Private _CommentLine As ToolMenuItemCarSystemCommentLine
    Private _CommentRectangle As ToolMenuItemCarSystemCommentRectangle
    Private _CommentEllipse As ToolMenuItemCarSystemCommentEllipse
    Private _CommentPolygon As ToolMenuItemCarSystemCommentPolygon
    Private _CommentDeleteAll As ToolMenuItemCarSystemCommentDeleteAll
    Private _CommentDeleteSelected As ToolMenuItemCarSystemCommentDeleteSelected
    '--------------------------------------------------------------------------------
    ' Zoom
    Private _ZoomLabel As ToolStripLabelCarSystemZoom
    ''' <summary>
    ''' The menu order here is ZoomOn, ZoomX, ZoomY, ZoomIn, ZoomOut, then the four step entries and
    ''' the total view, so this field order is not the menu order.
    ''' </summary>
    Private _ZoomOn As ToolMenuItemCarSystemZoomOn
    Private _ZoomIn As ToolMenuItemCarSystemZoomIn
    Private _ZoomOut As ToolMenuItemCarSystemZoomOut
    Private _ZoomX As ToolMenuItemCarSystemZoomX
    Private _ZoomY As ToolMenuItemCarSystemZoomY
    Private _RangeXzoomStepforward As ToolMenuItemCarSystemZoomStepforward
    ''' <summary>
    ''' This field is filled by createToolMenuItemCarSystemRangeXzoomStepbackword, so that is the
    ''' factory to override to replace it.
    ''' </summary>
    Private _RangeXzoomStepbackward As ToolMenuItemCarSystemZoomStepbackward
    Private _RangeYzoomStepup As ToolMenuItemCarSystemZoomStepup
    Private _RangeYzoomStepdown As ToolMenuItemCarSystemZoomStepdown
    Private _ShowTotalView As ToolMenuItemCarSystemShowTotalView
    '--------------------------------------------------------------------------------
    ' Scaleing
    Private _SameScalingLabel As ToolStripLabelCarSystemSameScaling
    ''' <summary>
    ''' The same-scaling group is a label with an on entry and an off entry, and it is closed by its
    ''' own separator when any of the three exists.
    ''' </summary>
    Private _SameScalingOn As ToolMenuItemCarSystemSameScalingOn
    Private _SameScalingOff As ToolMenuItemCarSystemSameScalingOff
    '--------------------------------------------------------------------------------
    ' Measured Values
    Private _MeasuredValuesLabel As ToolStripLabelCarSystemMeasuredValues
    ''' <summary>
    ''' These entries are inserted after their label in this same field order.
    ''' </summary>
    Private _RangeXcounted As ToolMenuItemCarSystemRangeXcounted
    Private _RangeXstepped As ToolMenuItemCarSystemRangeXstepped
    Private _markPoints As ToolMenuItemCarSystemMarkPoints
    '--------------------------------------------------------------------------------
    ' Trends
    Private _TrendsLabel As ToolStripLabelCarSystemTrends
    ''' <summary>
    ''' This is the only trend entry, and because its group comes last it is never followed by a
    ''' separator.
    ''' </summary>
    Private _TrendFocused As ToolMenuItemCarSystemFocusSelectedChannel

#End Region
#Region "Constructor"

    ''' <summary>
    ''' All three constructors only forward to the base class and none of them touches the item
    ''' fields, which are filled only by CreateToolMenuItems.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' FunctionEnabled reads CarSystem from the base class, so what the base keeps from these
    ''' arguments decides whether the tools report as usable.
    ''' </summary>
    Sub New(ByVal carSystem As INTERFACEs.ICarSystem, ByVal fileManager As INTERFACEs.IFileManager)
        MyBase.New(carSystem, fileManager)
    End Sub

    ''' <summary>
    ''' This variant takes an explorer instead of a car system and passes it, together with the file
    ''' manager, to the base unchanged.
    ''' </summary>
    Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer, ByVal fileManager As INTERFACEs.IFileManager)
        MyBase.New(explorer, fileManager)
    End Sub

#End Region

#Region "methods"

    ''' <summary>
    ''' The container entry has no image of its own.
    ''' </summary>
    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' No shortcut key is assigned to the container itself.
    ''' </summary>
    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.None
        End Get
    End Property
    ''' <summary>
    ''' GetType returns the runtime type, so a derived menu shows its own class name, while this
    ''' class itself shows ToolMenuItemCarSystemTools.
    ''' </summary>
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return Me.GetType.Name
        End Get
    End Property
    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            ' This converts the integer -1 to Enums.Translate; CType does not check that the enum
            ' defines that value.
            Return CType(-1, Enums.Translate)
        End Get
    End Property
    ''' <summary>
    ''' This is fixed to True, so the container never disables itself through this property.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' This is also fixed to True, which leaves FunctionEnabled as the only availability check here
    ''' whose result can vary.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The result depends on CarSystem alone; the file manager passed to the constructor is not
    ''' checked here.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' If GetCarSystemControl is set to nothing, the file manager could not be
            ' founded anymore and the tools of the ToolMenuItemCarSystemTools should not be enabled.
            If CarSystem Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

#Region "File group"
    ''' <summary>
    ''' The same pattern repeats for every entry below. A protected overridable factory returns a
    ''' new default instance, and it is paired with a read-only property that returns the field
    ''' CreateToolMenuItems filled from that factory. Overriding the factory to return Nothing
    ''' removes the entry from the menu and makes the property return Nothing.
    ''' </summary>
    Protected Overridable Function createToolStripLabelCarSystemFile() As ToolStripLabelCarSystemFile
        Return New ToolStripLabelCarSystemFile()
    End Function
    ''' <summary>
    ''' This returns Nothing until CreateToolMenuItems has run.
    ''' </summary>
    Public ReadOnly Property ToolStripLabelCarSystemFile() As ToolStripLabelCarSystemFile
        Get
            Return _FileLabel
        End Get
    End Property

    ''' <summary>
    ''' The open entry is inserted directly after the file label.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemFileOpen() As ToolMenuItemCarSystemFileOpen
        Return New ToolMenuItemCarSystemFileOpen()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileOpen() As ToolMenuItemCarSystemFileOpen
        Get
            Return _Open
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFileViewHistory() As ToolMenuItemCarSystemFileViewHistory
        Return New ToolMenuItemCarSystemFileViewHistory()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileViewHistory() As ToolMenuItemCarSystemFileViewHistory
        Get
            Return _viewHistory
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection() As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
        Return New ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection() As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
        Get
            Return _viewHistoryForTemperatureCorrection
        End Get
    End Property

    ''' <summary>
    ''' This factory fills _RecentUsedFiles, and the public property ToolMenuItemRecentUsedFiles
    ''' exposes that field; the three names differ, so match them by their type.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemFileRecentUsedFiles() As ToolMenuItemCarSystemFileLastUsedFiles
        Return New ToolMenuItemCarSystemFileLastUsedFiles()
    End Function
    ''' <summary>
    ''' This is the same instance that InsertToolMenuItems placed between the open entry and the
    ''' history entries.
    ''' </summary>
    Public ReadOnly Property ToolMenuItemRecentUsedFiles() As ToolMenuItemCarSystemFileLastUsedFiles
        Get
            Return _RecentUsedFiles
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFileSave() As ToolMenuItemCarSystemFileSave
        Return New ToolMenuItemCarSystemFileSave()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileSave() As ToolMenuItemCarSystemFileSave
        Get
            Return _Save
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFileSaveAs() As ToolMenuItemCarSystemFileSaveAs
        Return New ToolMenuItemCarSystemFileSaveAs()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileSaveAs() As ToolMenuItemCarSystemFileSaveAs
        Get
            Return _SaveAs
        End Get
    End Property

    ''' <summary>
    ''' The print entry opens the second file-related group, which is closed by its own separator.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemFilePrint() As ToolMenuItemCarSystemFilePrint
        Return New ToolMenuItemCarSystemFilePrint()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFilePrint() As ToolMenuItemCarSystemFilePrint
        Get
            Return _Print
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFileFastPrint() As ToolMenuItemCarSystemFileFastPrint
        Return New ToolMenuItemCarSystemFileFastPrint()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileFastPrint() As ToolMenuItemCarSystemFileFastPrint
        Get
            Return _FastPrint
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemFilePreview() As ToolMenuItemCarSystemFilePreview
        Return New ToolMenuItemCarSystemFilePreview()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFilePreview() As ToolMenuItemCarSystemFilePreview
        Get
            Return _Preview
        End Get
    End Property

    ''' <summary>
    ''' The clipboard copy entry is the last entry of the print group, so the separator after that
    ''' group follows it when any print-group entry exists.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemFileCopyClip() As ToolMenuItemCarSystemFileCopyClip
        Return New ToolMenuItemCarSystemFileCopyClip()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFileCopyClip() As ToolMenuItemCarSystemFileCopyClip
        Get
            Return _CopClip
        End Get
    End Property
#End Region

#Region "Comment group"

    ''' <summary>
    ''' The comment label is created first in the comment block and is also inserted first in its
    ''' group.
    ''' </summary>
    Protected Overridable Function createToolStripLabelCarSystemComment() As ToolStripLabelCarSystemComment
        Return New ToolStripLabelCarSystemComment()
    End Function
    Public ReadOnly Property ToolStripLabelCarSystemComment() As ToolStripLabelCarSystemComment
        Get
            Return _CommentLbl
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentEditOn() As ToolMenuItemCarSystemCommentEditOn
        Return New ToolMenuItemCarSystemCommentEditOn()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentEditOn() As ToolMenuItemCarSystemCommentEditOn
        Get
            Return _CommentEditOn
        End Get
    End Property

    ''' <summary>
    ''' Although this factory is declared after the edit-on factory, CreateToolMenuItems calls it
    ''' first and its item is inserted first.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemCommentEditOff() As ToolMenuItemCarSystemCommentEditOff
        Return New ToolMenuItemCarSystemCommentEditOff()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentEditOff() As ToolMenuItemCarSystemCommentEditOff
        Get
            Return _CommentEditOff
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentLabel() As ToolMenuItemCarSystemCommentLabel
        Return New ToolMenuItemCarSystemCommentLabel()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentLabel() As ToolMenuItemCarSystemCommentLabel
        Get
            Return _CommentLabel
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentPoint() As ToolMenuItemCarSystemCommentPoint
        Return New ToolMenuItemCarSystemCommentPoint()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentPoint() As ToolMenuItemCarSystemCommentPoint
        Get
            Return _CommentPoint
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentLine() As ToolMenuItemCarSystemCommentLine
        Return New ToolMenuItemCarSystemCommentLine()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentLine() As ToolMenuItemCarSystemCommentLine
        Get
            Return _CommentLine
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentRectangle() As ToolMenuItemCarSystemCommentRectangle
        Return New ToolMenuItemCarSystemCommentRectangle()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentRectangle() As ToolMenuItemCarSystemCommentRectangle
        Get
            Return _CommentRectangle
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentEllipse() As ToolMenuItemCarSystemCommentEllipse
        Return New ToolMenuItemCarSystemCommentEllipse()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentEllipse() As ToolMenuItemCarSystemCommentEllipse
        Get
            Return _CommentEllipse
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentPolygon() As ToolMenuItemCarSystemCommentPolygon
        Return New ToolMenuItemCarSystemCommentPolygon()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentPolygon() As ToolMenuItemCarSystemCommentPolygon
        Get
            Return _CommentPolygon
        End Get
    End Property

    ''' <summary>
    ''' Delete-all and delete-selected are the last two comment entries, in that order.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemCommentDeleteAll() As ToolMenuItemCarSystemCommentDeleteAll
        Return New ToolMenuItemCarSystemCommentDeleteAll()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentDeleteAll() As ToolMenuItemCarSystemCommentDeleteAll
        Get
            Return _CommentDeleteAll
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemCommentDeleteSelected() As ToolMenuItemCarSystemCommentDeleteSelected
        Return New ToolMenuItemCarSystemCommentDeleteSelected()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemCommentDeleteSelected() As ToolMenuItemCarSystemCommentDeleteSelected
        Get
            Return _CommentDeleteSelected
        End Get
    End Property
#End Region

#Region "Zoom group"

    ''' <summary>
    ''' The zoom label heads the largest group, which has eleven possible entries including the
    ''' label itself.
    ''' </summary>
    Protected Overridable Function createToolStripLabelCarSystemZoom() As ToolStripLabelCarSystemZoom
        Return New ToolStripLabelCarSystemZoom()
    End Function
    Public ReadOnly Property ToolStripLabelCarSystemZoom() As ToolStripLabelCarSystemZoom
        Get
            Return _ZoomLabel
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomOn() As ToolMenuItemCarSystemZoomOn
        Return New ToolMenuItemCarSystemZoomOn()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomOn() As ToolMenuItemCarSystemZoomOn
        Get
            Return _ZoomOn
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomIn() As ToolMenuItemCarSystemZoomIn
        Return New ToolMenuItemCarSystemZoomIn()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomIn() As ToolMenuItemCarSystemZoomIn
        Get
            Return _ZoomIn
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomOut() As ToolMenuItemCarSystemZoomOut
        Return New ToolMenuItemCarSystemZoomOut()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomOut() As ToolMenuItemCarSystemZoomOut
        Get
            Return _ZoomOut
        End Get
    End Property

    ''' <summary>
    ''' ZoomX and ZoomY are placed right after ZoomOn in the menu, ahead of ZoomIn and ZoomOut.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemZoomX() As ToolMenuItemCarSystemZoomX
        Return New ToolMenuItemCarSystemZoomX()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomX() As ToolMenuItemCarSystemZoomX
        Get
            Return _ZoomX
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomY() As ToolMenuItemCarSystemZoomY
        Return New ToolMenuItemCarSystemZoomY()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomY() As ToolMenuItemCarSystemZoomY
        Get
            Return _ZoomY
        End Get
    End Property


    ''' <summary>
    ''' This factory fills _RangeXzoomStepforward, and its item follows ZoomOut in the menu.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemZoomStepforward() As ToolMenuItemCarSystemZoomStepforward
        Return New ToolMenuItemCarSystemZoomStepforward()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomStepforward() As ToolMenuItemCarSystemZoomStepforward
        Get
            Return _RangeXzoomStepforward
        End Get
    End Property

    ''' <summary>
    ''' CreateToolMenuItems calls this factory by this exact name, so an override has to use the
    ''' same name to replace the backward step item.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemRangeXzoomStepbackword() As ToolMenuItemCarSystemZoomStepbackward
        Return New ToolMenuItemCarSystemZoomStepbackward()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomStepbackward() As ToolMenuItemCarSystemZoomStepbackward
        Get
            Return _RangeXzoomStepbackward
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomStepup() As ToolMenuItemCarSystemZoomStepup
        Return New ToolMenuItemCarSystemZoomStepup()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomStepup() As ToolMenuItemCarSystemZoomStepup
        Get
            Return _RangeYzoomStepup
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemZoomStepdown() As ToolMenuItemCarSystemZoomStepdown
        Return New ToolMenuItemCarSystemZoomStepdown()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemZoomStepdown() As ToolMenuItemCarSystemZoomStepdown
        Get
            Return _RangeYzoomStepdown
        End Get
    End Property

    ''' <summary>
    ''' The total view entry is the last zoom entry and is followed by the zoom group's separator
    ''' when any zoom entry exists.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemShowTotalView() As ToolMenuItemCarSystemShowTotalView
        Return New ToolMenuItemCarSystemShowTotalView()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemShowTotalView() As ToolMenuItemCarSystemShowTotalView
        Get
            Return _ShowTotalView
        End Get
    End Property

#End Region

#Region "Same Scaling Group"


    ''' <summary>
    ''' If this factory returns Nothing and so do both of the on and off factories, the whole
    ''' same-scaling group and its separator disappear.
    ''' </summary>
    Protected Overridable Function createToolStripLabelCarSystemSameScaling() As ToolStripLabelCarSystemSameScaling
        Return New ToolStripLabelCarSystemSameScaling()
    End Function
    Public ReadOnly Property ToolStripLabelCarSystemSameScaling() As ToolStripLabelCarSystemSameScaling
        Get
            Return _SameScalingLabel
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemSameScalingOn() As ToolMenuItemCarSystemSameScalingOn
        Return New ToolMenuItemCarSystemSameScalingOn()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemSameScalingOn() As ToolMenuItemCarSystemSameScalingOn
        Get
            Return _SameScalingOn
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemSameScalingOff() As ToolMenuItemCarSystemSameScalingOff
        Return New ToolMenuItemCarSystemSameScalingOff()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemSameScalingOff() As ToolMenuItemCarSystemSameScalingOff
        Get
            Return _SameScalingOff
        End Get
    End Property

#End Region

#Region "Measured Values group"


    Protected Overridable Function createToolStripLabelCarSystemMeasuredValues() As ToolStripLabelCarSystemMeasuredValues
        Return New ToolStripLabelCarSystemMeasuredValues()
    End Function
    Public ReadOnly Property ToolStripLabelCarSystemMeasuredValues() As ToolStripLabelCarSystemMeasuredValues
        Get
            Return _MeasuredValuesLabel
        End Get
    End Property

    ''' <summary>
    ''' The counted and stepped entries are inserted in that order, followed by the mark-points
    ''' entry.
    ''' </summary>
    Protected Overridable Function createToolMenuItemCarSystemRangeXcounted() As ToolMenuItemCarSystemRangeXcounted
        Return New ToolMenuItemCarSystemRangeXcounted()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemRangeXcounted() As ToolMenuItemCarSystemRangeXcounted
        Get
            Return _RangeXcounted
        End Get
    End Property


    Protected Overridable Function createToolMenuItemCarSystemRangeXstepped() As ToolMenuItemCarSystemRangeXstepped
        Return New ToolMenuItemCarSystemRangeXstepped()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemRangeXstepped() As ToolMenuItemCarSystemRangeXstepped
        Get
            Return _RangeXstepped
        End Get
    End Property

    Protected Overridable Function createToolMenuItemCarSystemMarkPoints() As ToolMenuItemCarSystemMarkPoints
        Return New ToolMenuItemCarSystemMarkPoints()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemMarkPoints() As ToolMenuItemCarSystemMarkPoints
        Get
            Return _markPoints
        End Get
    End Property

#End Region

#Region "Trends Group"

    ''' <summary>
    ''' The trend label and the focused-channel entry make up the final group.
    ''' </summary>
    Protected Overridable Function createToolStripLabelCarSystemTrends() As ToolStripLabelCarSystemTrends
        Return New ToolStripLabelCarSystemTrends()
    End Function
    Public ReadOnly Property ToolStripLabelCarSystemTrends() As ToolStripLabelCarSystemTrends
        Get
            Return _TrendsLabel
        End Get
    End Property


    Protected Overridable Function createToolMenuItemCarSystemFocusSelectedChannel() As ToolMenuItemCarSystemFocusSelectedChannel
        Return New ToolMenuItemCarSystemFocusSelectedChannel()
    End Function
    Public ReadOnly Property ToolMenuItemCarSystemFocusSelectedChannel() As ToolMenuItemCarSystemFocusSelectedChannel
        Get
            Return _TrendFocused
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Base creation runs first, then one factory per entry, group by group. The order of these
    ''' calls does not set the menu order, because InsertToolMenuItems does that. Each factory
    ''' result is stored as it is, Nothing included.
    ''' </summary>
    Protected Overrides Sub CreateToolMenuItems()
        MyBase.CreateToolMenuItems()

        '--------------------------------------------------------------------------------
        ' File Group
        _FileLabel = createToolStripLabelCarSystemFile()
        _Open = createToolMenuItemCarSystemFileOpen()
        _viewHistory = createToolMenuItemCarSystemFileViewHistory()
        _viewHistoryForTemperatureCorrection = createToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection()
        _RecentUsedFiles = createToolMenuItemCarSystemFileRecentUsedFiles()
        _Save = createToolMenuItemCarSystemFileSave()
        _SaveAs = createToolMenuItemCarSystemFileSaveAs()
        _Print = createToolMenuItemCarSystemFilePrint()
        _FastPrint = createToolMenuItemCarSystemFileFastPrint()
        _Preview = createToolMenuItemCarSystemFilePreview()
        _CopClip = createToolMenuItemCarSystemFileCopyClip()

        '--------------------------------------------------------------------------------
        ' Comment
        _CommentLbl = createToolStripLabelCarSystemComment()
        ' Edit-off is created before edit-on, which is the same order InsertToolMenuItems uses
        ' later.
        _CommentEditOff = createToolMenuItemCarSystemCommentEditOff()
        _CommentEditOn = createToolMenuItemCarSystemCommentEditOn()
        _CommentLabel = createToolMenuItemCarSystemCommentLabel()
        _CommentPoint = createToolMenuItemCarSystemCommentPoint()
        _CommentLine = createToolMenuItemCarSystemCommentLine()
        _CommentRectangle = createToolMenuItemCarSystemCommentRectangle()
        _CommentEllipse = createToolMenuItemCarSystemCommentEllipse()
        _CommentPolygon = createToolMenuItemCarSystemCommentPolygon()
        _CommentDeleteAll = createToolMenuItemCarSystemCommentDeleteAll()
        _CommentDeleteSelected = createToolMenuItemCarSystemCommentDeleteSelected()

        '--------------------------------------------------------------------------------
        ' Zoom
        _ZoomLabel = createToolStripLabelCarSystemZoom()
        ' ZoomX and ZoomY are created between ZoomOn and ZoomIn, which matches their place in the
        ' menu.
        _ZoomOn = createToolMenuItemCarSystemZoomOn()
        _ZoomX = createToolMenuItemCarSystemZoomX()
        _ZoomY = createToolMenuItemCarSystemZoomY()
        _ZoomIn = createToolMenuItemCarSystemZoomIn()
        _ZoomOut = createToolMenuItemCarSystemZoomOut()
        _RangeXzoomStepforward = createToolMenuItemCarSystemZoomStepforward()
        ' The factory name here must match the overridable method's spelling exactly, because VB
        ' resolves the call by that name.
        _RangeXzoomStepbackward = createToolMenuItemCarSystemRangeXzoomStepbackword()
        _RangeYzoomStepup = createToolMenuItemCarSystemZoomStepup()
        _RangeYzoomStepdown = createToolMenuItemCarSystemZoomStepdown()
        _ShowTotalView = createToolMenuItemCarSystemShowTotalView()

        '--------------------------------------------------------------------------------
        ' Scaling
        _SameScalingLabel = createToolStripLabelCarSystemSameScaling()
        _SameScalingOn = createToolMenuItemCarSystemSameScalingOn()
        _SameScalingOff = createToolMenuItemCarSystemSameScalingOff()

        '--------------------------------------------------------------------------------
        ' Measured Values
        _MeasuredValuesLabel = createToolStripLabelCarSystemMeasuredValues()
        _RangeXcounted = createToolMenuItemCarSystemRangeXcounted()
        _RangeXstepped = createToolMenuItemCarSystemRangeXstepped()
        _markPoints = createToolMenuItemCarSystemMarkPoints()

        '--------------------------------------------------------------------------------
        ' Trends


        _TrendsLabel = createToolStripLabelCarSystemTrends()
        ' After this assignment every field has been set once, so a second call would replace all
        ' of the entries with new instances.
        _TrendFocused = createToolMenuItemCarSystemFocusSelectedChannel()

    End Sub
    ''' <summary>
    ''' Entries are added after whatever the base inserted. ItemCount counts the non-Nothing entries
    ''' of the current group, labels included. A separator is appended only when that count is above
    ''' zero, and the count is reset with it, so an empty group never produces a doubled separator.
    ''' For example, if all four print-group factories return Nothing, ItemCount is still 0 at the
    ''' check after _CopClip, no separator is added there, and the comment label follows straight
    ''' after the file group's separator.
    ''' </summary>
    Protected Overrides Sub InsertToolMenuItems()
        MyBase.InsertToolMenuItems()

        ' One counter is shared by every group and reset after each separator.
        Dim ItemCount As Integer = 0

        ' The colon chains the increment onto the single-line If, so ItemCount grows only when the
        ' entry was actually added.
        If Not _FileLabel Is Nothing Then DropDownItems.Add(_FileLabel) : ItemCount += 1
        If Not _Open Is Nothing Then DropDownItems.Add(_Open) : ItemCount += 1
        ' Recent files are inserted before the two history entries, unlike the field and creation
        ' order.
        If Not _RecentUsedFiles Is Nothing Then DropDownItems.Add(_RecentUsedFiles) : ItemCount += 1
        If Not _viewHistory Is Nothing Then DropDownItems.Add(_viewHistory) : ItemCount += 1
        If Not _viewHistoryForTemperatureCorrection Is Nothing Then DropDownItems.Add(_viewHistoryForTemperatureCorrection) : ItemCount += 1
        If Not _Save Is Nothing Then DropDownItems.Add(_Save) : ItemCount += 1
        If Not _SaveAs Is Nothing Then DropDownItems.Add(_SaveAs) : ItemCount += 1
        ' A label counts on its own: with only _FileLabel present, ItemCount is 1 and this
        ' separator is still added.
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("")) : ItemCount = 0

        If Not _Print Is Nothing Then DropDownItems.Add(_Print) : ItemCount += 1
        If Not _FastPrint Is Nothing Then DropDownItems.Add(_FastPrint) : ItemCount += 1
        If Not _Preview Is Nothing Then DropDownItems.Add(_Preview) : ItemCount += 1
        If Not _CopClip Is Nothing Then DropDownItems.Add(_CopClip) : ItemCount += 1
        ' Like every separator here, this one is built by this class's CreateToolStripSeparator,
        ' which tags it with this item's Text.
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("Comment")) : ItemCount = 0

        If Not _CommentLbl Is Nothing Then DropDownItems.Add(_CommentLbl) : ItemCount += 1
        ' Edit-off comes before edit-on in the menu.
        If Not _CommentEditOff Is Nothing Then DropDownItems.Add(_CommentEditOff) : ItemCount += 1
        If Not _CommentEditOn Is Nothing Then DropDownItems.Add(_CommentEditOn) : ItemCount += 1
        If Not _CommentLabel Is Nothing Then DropDownItems.Add(_CommentLabel) : ItemCount += 1
        If Not _CommentPoint Is Nothing Then DropDownItems.Add(_CommentPoint) : ItemCount += 1
        If Not _CommentLine Is Nothing Then DropDownItems.Add(_CommentLine) : ItemCount += 1
        If Not _CommentRectangle Is Nothing Then DropDownItems.Add(_CommentRectangle) : ItemCount += 1
        If Not _CommentEllipse Is Nothing Then DropDownItems.Add(_CommentEllipse) : ItemCount += 1
        If Not _CommentPolygon Is Nothing Then DropDownItems.Add(_CommentPolygon) : ItemCount += 1
        If Not _CommentDeleteAll Is Nothing Then DropDownItems.Add(_CommentDeleteAll) : ItemCount += 1
        If Not _CommentDeleteSelected Is Nothing Then DropDownItems.Add(_CommentDeleteSelected) : ItemCount += 1
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("")) : ItemCount = 0

        If Not _ZoomLabel Is Nothing Then DropDownItems.Add(_ZoomLabel) : ItemCount += 1
        If Not _ZoomOn Is Nothing Then DropDownItems.Add(_ZoomOn) : ItemCount += 1
        ' ZoomX and ZoomY sit between ZoomOn and ZoomIn.
        If Not _ZoomX Is Nothing Then DropDownItems.Add(_ZoomX) : ItemCount += 1
        If Not _ZoomY Is Nothing Then DropDownItems.Add(_ZoomY) : ItemCount += 1
        If Not _ZoomIn Is Nothing Then DropDownItems.Add(_ZoomIn) : ItemCount += 1
        If Not _ZoomOut Is Nothing Then DropDownItems.Add(_ZoomOut) : ItemCount += 1
        If Not _RangeXzoomStepforward Is Nothing Then DropDownItems.Add(_RangeXzoomStepforward) : ItemCount += 1
        If Not _RangeXzoomStepbackward Is Nothing Then DropDownItems.Add(_RangeXzoomStepbackward) : ItemCount += 1
        If Not _RangeYzoomStepup Is Nothing Then DropDownItems.Add(_RangeYzoomStepup) : ItemCount += 1
        If Not _RangeYzoomStepdown Is Nothing Then DropDownItems.Add(_RangeYzoomStepdown) : ItemCount += 1
        If Not _ShowTotalView Is Nothing Then DropDownItems.Add(_ShowTotalView) : ItemCount += 1
        ' This closes the zoom group under the same rule: at least one zoom entry, label included,
        ' must have been added.
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("")) : ItemCount = 0

        If Not _SameScalingLabel Is Nothing Then DropDownItems.Add(_SameScalingLabel) : ItemCount += 1
        If Not _SameScalingOn Is Nothing Then DropDownItems.Add(_SameScalingOn) : ItemCount += 1
        If Not _SameScalingOff Is Nothing Then DropDownItems.Add(_SameScalingOff) : ItemCount += 1
        ' With only the same-scaling label present, ItemCount is 1 and the separator still
        ' appears.
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("")) : ItemCount = 0

        If Not _MeasuredValuesLabel Is Nothing Then DropDownItems.Add(_MeasuredValuesLabel) : ItemCount += 1
        If Not _RangeXcounted Is Nothing Then DropDownItems.Add(_RangeXcounted) : ItemCount += 1
        If Not _RangeXstepped Is Nothing Then DropDownItems.Add(_RangeXstepped) : ItemCount += 1
        If Not _markPoints Is Nothing Then DropDownItems.Add(_markPoints) : ItemCount += 1
        ' This is the last separator the method can add; the trend group that follows has none.
        If ItemCount > 0 Then DropDownItems.Add(CreateToolStripSeparator("")) : ItemCount = 0

        ' Because the trend group comes last, no separator is added after it and the menu never
        ' ends with one.
        If Not _TrendsLabel Is Nothing Then DropDownItems.Add(_TrendsLabel) : ItemCount += 1
        If Not _TrendFocused Is Nothing Then DropDownItems.Add(_TrendFocused) : ItemCount += 1

    End Sub
#End Region
    ''' <summary>
    ''' This overloads the base's parameterless CreateToolStripSeparator. It takes the separator the
    ''' base creates and sets its Tag to this menu item's Text, so each separator carries the Text
    ''' of the menu it was added to.
    ''' </summary>
    Protected Function CreateToolStripSeparator(ByVal title As String) As ToolStripSeparator
        ' MyBase makes this call reach the base class's parameterless version instead of this
        ' overload.
        Dim separator As ToolStripSeparator = MyBase.CreateToolStripSeparator()
        separator.Tag = Me.Text
        Return separator
    End Function

    ''' <summary>
    ''' The container runs no action of its own when it is clicked; only its drop-down entries act.
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' FunctionMethod likewise does nothing for the container itself.
    ''' </summary>
    Public Overrides Sub FunctionMethod()

    End Sub
End Class

''' <summary>
''' This is the heading label for the file group, drawn in blue with text that follows the current
''' language.
''' </summary>
Public Class ToolStripLabelCarSystemFile
    Inherits ToolMenuLabelBase


    Sub New()
        MyBase.New()
        ' The colour is set here once and nothing else in this class changes it.
        Me.ForeColor = System.Drawing.Color.Blue
        ' This triggers the base class's language handling while the label is still being built,
        ' instead of waiting for a later language change.
        Me.PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' This is left empty because the label has no state to refresh; its look comes only from the
    ''' constructor and the language handler.
    ''' </summary>
    Public Overrides Sub SetState()

    End Sub

    ''' <summary>
    ''' This handles the base _LanguageChanged event and sets the label's text from the event's
    ''' Language.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        ' When the event carries no language, the label falls back to the fixed English text.
        If e.Language Is Nothing Then
            Me.Text = "File"
        Else
            ' This asks Language.Get for the File translation and passes "File" as the second
            ' argument, the same text used in the no-language branch.
            Me.Text = Language.Get(Core.Enums.Translate.File, "File")
        End If
    End Sub
End Class
