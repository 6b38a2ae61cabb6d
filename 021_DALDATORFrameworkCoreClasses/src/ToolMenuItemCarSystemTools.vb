' Builds a tools drop-down for the car system view by creating a fixed set of child entries and
' adding them to DropDownItems in grouped order. The work happens in two phases:
' CreateToolMenuItems first lets the base create its items, then fills one private field per child
' by calling a matching Overridable create function. InsertToolMenuItems later lets the base
' insert its items, then adds each field that is not Nothing, grouped as file, print, comment,
' zoom, same scaling, measured values and trends. A separator follows each group that received at
' least one entry. Because Nothing fields are skipped, a subclass can remove an entry by
' overriding its factory to return Nothing, or replace it by returning a derived item.
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes
Namespace DALDATOR.Framework.Core.Classes


    ''' <summary>
    ''' Parent entry for the tools drop-down. A subclass changes the menu by overriding individual
    ''' create functions rather than editing InsertToolMenuItems. The public read-only properties
    ''' hand back the same instances that were inserted, so callers can reach the live child
    ''' entries.
    ''' </summary>
    Public Class ToolMenuItemCarSystemTools
        Inherits ToolMenuItemCarSystemcore

#Region "Construct"

        ''' <summary>
        ''' Passes nothing to the base, so CarSystem is whatever the base leaves it as.
        ''' FunctionEnabled reports False for as long as CarSystem is Nothing.
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Hands the car system and file manager straight to the matching base constructor. This
        ''' class keeps no field of its own for either; FunctionEnabled reads CarSystem back through
        ''' the inherited property.
        ''' </summary>
        Sub New(carSystem As INTERFACEs.ICarSystem, fileManager As INTERFACEs.IFileManager)
            MyBase.New(carSystem, fileManager)
        End Sub

        ''' <summary>
        ''' Explorer-hosted variant: the explorer and file manager go to the base constructor.
        ''' Nothing in this class distinguishes this construction path from the car system one
        ''' afterwards.
        ''' </summary>
        Sub New(explorer As INTERFACEs.IPointStreamViewerExplorer, fileManager As INTERFACEs.IFileManager)
            MyBase.New(explorer, fileManager)
        End Sub

#End Region

#Region "Property"
        ''' <summary>
        ''' Returns Nothing, so this parent entry supplies no image of its own. A subclass can
        ''' override the property to provide one.
        ''' </summary>
        Public Overrides ReadOnly Property ItemImage As Bitmap
            Get
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' Keys.None means no keyboard shortcut is assigned to the parent entry itself.
        ''' </summary>
        Public Overrides ReadOnly Property ItemShortCutKeys As Keys
            Get
                Return Keys.None
            End Get
        End Property

        ''' <summary>
        ''' Uses the runtime type name rather than a literal, so a subclass shows its own class
        ''' name. An instance of this class yields ToolMenuItemCarSystemTools, while an instance of
        ''' a derived class named ToolsX would yield ToolsX.
        ''' </summary>
        Public Overrides ReadOnly Property ItemText As String
            Get
                Return Me.GetType.Name
            End Get
        End Property

        ''' <summary>
        ''' The integer -1 is converted implicitly to Enums.Translate, which Visual Basic accepts
        ''' only with Option Strict off. No named member of the enum is referenced here.
        ''' </summary>
        Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Enabled and Supported are both constant True. Unlike FunctionEnabled, they do not depend
        ''' on any state of the instance.
        ''' </summary>
        Public Overrides ReadOnly Property Enabled As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Supported As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Evaluated on every read, so it follows the current CarSystem value. It is True exactly
        ''' when the inherited CarSystem reference is not Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property FunctionEnabled As Boolean
            Get
                Return (Not Me.CarSystem Is Nothing)
            End Get
        End Property

#End Region

#Region "Function"

        Public Overrides Sub FunctionMethod()
        End Sub

        Protected Overrides Sub Clicked(sender As Object, e As EventArgs)
        End Sub
#End Region


        ''' <summary>
        ''' Label that opens the file group. Like every child field in this class, it stays Nothing
        ''' until CreateToolMenuItems assigns it, and stays Nothing after that if its factory is
        ''' overridden to return Nothing.
        ''' </summary>
        Private _FileLabel As ToolStripLabelCarSystemFile
        ''' <summary>
        ''' Factory hook: returning a derived label changes the entry, and returning Nothing removes
        ''' it, because InsertToolMenuItems then skips the field.
        ''' </summary>
        Protected Overridable Function createToolStripLabelCarSystemFile() As ToolStripLabelCarSystemFile
            Return New ToolStripLabelCarSystemFile
        End Function
        ''' <summary>
        ''' Returns the exact instance held in the field, not a new one. Reading it before
        ''' CreateToolMenuItems has run gives Nothing.
        ''' </summary>
        Public ReadOnly Property ToolStripLabelCarSystemFile() As ToolStripLabelCarSystemFile
            Get
                Return Me._FileLabel
            End Get
        End Property
        ''' <summary>
        ''' Second entry of the file group, inserted directly after the file label.
        ''' </summary>
        Private _Open As ToolMenuItemCarSystemFileOpen
        Protected Overridable Function createToolMenuItemCarSystemFileOpen() As ToolMenuItemCarSystemFileOpen
            Return New ToolMenuItemCarSystemFileOpen
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileOpen As ToolMenuItemCarSystemFileOpen
            Get
                Return Me._Open
            End Get
        End Property
        ''' <summary>
        ''' Created right after _viewHistory and inserted right after it too, so the two history
        ''' entries appear next to each other.
        ''' </summary>
        Private _viewHistoryForTemperatureCorrection As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
        Protected Overridable Function createToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection() As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
            Return New ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection As ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
            Get
                Return Me._viewHistoryForTemperatureCorrection
            End Get
        End Property
        Private _viewHistory As ToolMenuItemCarSystemFileViewHistory
        Protected Overridable Function createToolMenuItemCarSystemFileViewHistory() As ToolMenuItemCarSystemFileViewHistory
            Return New ToolMenuItemCarSystemFileViewHistory
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileViewHistory As ToolMenuItemCarSystemFileViewHistory
            Get
                Return Me._viewHistory
            End Get
        End Property
        ''' <summary>
        ''' The field type uses the LastUsedFiles wording while the factory uses RecentUsedFiles,
        ''' and the public accessor is ToolMenuItemRecentUsedFiles, without CarSystemFile in its
        ''' name. It is created after both history entries but inserted before them, directly after
        ''' _Open.
        ''' </summary>
        Private _RecentUsedFiles As ToolMenuItemCarSystemFileLastUsedFiles
        Protected Overridable Function createToolMenuItemCarSystemFileRecentUsedFiles() As ToolMenuItemCarSystemFileLastUsedFiles
            Return New ToolMenuItemCarSystemFileLastUsedFiles
        End Function
        Public ReadOnly Property ToolMenuItemRecentUsedFiles As ToolMenuItemCarSystemFileLastUsedFiles
            Get
                Return Me._RecentUsedFiles
            End Get
        End Property
        ''' <summary>
        ''' _Save and _SaveAs close the file group. After them a separator is added only if at least
        ''' one file entry was inserted.
        ''' </summary>
        Private _Save As ToolMenuItemCarSystemFileSave
        Protected Overridable Function createToolMenuItemCarSystemFileSave() As ToolMenuItemCarSystemFileSave
            Return New ToolMenuItemCarSystemFileSave
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileSave As ToolMenuItemCarSystemFileSave
            Get
                Return Me._Save
            End Get
        End Property
        Private _SaveAs As ToolMenuItemCarSystemFileSaveAs
        Protected Overridable Function createToolMenuItemCarSystemFileSaveAs() As ToolMenuItemCarSystemFileSaveAs
            Return New ToolMenuItemCarSystemFileSaveAs
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileSaveAs As ToolMenuItemCarSystemFileSaveAs
            Get
                Return Me._SaveAs
            End Get
        End Property
        ''' <summary>
        ''' First entry of the print group. Count is reset to 0 just before this group, so the group
        ''' is tallied on its own.
        ''' </summary>
        Private _Print As ToolMenuItemCarSystemFilePrint
        Protected Overridable Function createToolMenuItemCarSystemFilePrint() As ToolMenuItemCarSystemFilePrint
            Return New ToolMenuItemCarSystemFilePrint
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFilePrint As ToolMenuItemCarSystemFilePrint
            Get
                Return Me._Print
            End Get
        End Property
        Private _FastPrint As ToolMenuItemCarSystemFileFastPrint
        Protected Overridable Function createToolMenuItemCarSystemFileFastPrint() As ToolMenuItemCarSystemFileFastPrint
            Return New ToolMenuItemCarSystemFileFastPrint
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileFastPrint As ToolMenuItemCarSystemFileFastPrint
            Get
                Return Me._FastPrint
            End Get
        End Property
        Private _Preview As ToolMenuItemCarSystemFilePreview
        Protected Overridable Function createToolMenuItemCarSystemFilePreview() As ToolMenuItemCarSystemFilePreview
            Return New ToolMenuItemCarSystemFilePreview
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFilePreview As ToolMenuItemCarSystemFilePreview
            Get
                Return Me._Preview
            End Get
        End Property
        ''' <summary>
        ''' Last entry of the print group. The separator after this group appears only if at least
        ''' one of print, fast print, preview or copy-clip was inserted.
        ''' </summary>
        Private _CopClip As ToolMenuItemCarSystemFileCopyClip
        Protected Overridable Function createToolMenuItemCarSystemFileCopyClip() As ToolMenuItemCarSystemFileCopyClip
            Return New ToolMenuItemCarSystemFileCopyClip
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFileCopyClip As ToolMenuItemCarSystemFileCopyClip
            Get
                Return Me._CopClip
            End Get
        End Property
        ''' <summary>
        ''' A ToolStripLabel that leads the comment group. It is separate from _CommentLabel further
        ''' down, which is a ToolMenuItem inserted among the drawing entries.
        ''' </summary>
        Private _CommentLbl As ToolStripLabelCarSystemComment
        Protected Overridable Function createToolStripLabelCarSystemComment() As ToolStripLabelCarSystemComment
            Return New ToolStripLabelCarSystemComment
        End Function
        Public ReadOnly Property ToolStripLabelCarSystemComment As ToolStripLabelCarSystemComment
            Get
                Return Me._CommentLbl
            End Get
        End Property
        ''' <summary>
        ''' Created after _CommentEditOff and also inserted after it, so the Off entry precedes the
        ''' On entry in the menu.
        ''' </summary>
        Private _CommentEditOn As ToolMenuItemCarSystemCommentEditOn
        Protected Overridable Function createToolMenuItemCarSystemCommentEditOn() As ToolMenuItemCarSystemCommentEditOn
            Return New ToolMenuItemCarSystemCommentEditOn
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentEditOn As ToolMenuItemCarSystemCommentEditOn
            Get
                Return Me._CommentEditOn
            End Get
        End Property
        Private _CommentEditOff As ToolMenuItemCarSystemCommentEditOff
        Protected Overridable Function createToolMenuItemCarSystemCommentEditOff() As ToolMenuItemCarSystemCommentEditOff
            Return New ToolMenuItemCarSystemCommentEditOff
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentEditOff As ToolMenuItemCarSystemCommentEditOff
            Get
                Return Me._CommentEditOff
            End Get
        End Property

        ''' <summary>
        ''' First of the six drawing entries: label, point, line, rectangle, ellipse and polygon,
        ''' which are created and inserted in that order.
        ''' </summary>
        Private _CommentLabel As ToolMenuItemCarSystemCommentLabel
        Protected Overridable Function createToolMenuItemCarSystemCommentLabel() As ToolMenuItemCarSystemCommentLabel
            Return New ToolMenuItemCarSystemCommentLabel
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentLabel As ToolMenuItemCarSystemCommentLabel
            Get
                Return Me._CommentLabel
            End Get
        End Property

        Private _CommentPoint As ToolMenuItemCarSystemCommentPoint
        Protected Overridable Function createToolMenuItemCarSystemCommentPoint() As ToolMenuItemCarSystemCommentPoint
            Return New ToolMenuItemCarSystemCommentPoint
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentPoint As ToolMenuItemCarSystemCommentPoint
            Get
                Return Me._CommentPoint
            End Get
        End Property

        Private _CommentLine As ToolMenuItemCarSystemCommentLine
        Protected Overridable Function createToolMenuItemCarSystemCommentLine() As ToolMenuItemCarSystemCommentLine
            Return New ToolMenuItemCarSystemCommentLine
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentLine As ToolMenuItemCarSystemCommentLine
            Get
                Return Me._CommentLine
            End Get
        End Property

        Private _CommentRectangle As ToolMenuItemCarSystemCommentRectangle
        Protected Overridable Function createToolMenuItemCarSystemCommentRectangle() As ToolMenuItemCarSystemCommentRectangle
            Return New ToolMenuItemCarSystemCommentRectangle
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentRectangle As ToolMenuItemCarSystemCommentRectangle
            Get
                Return Me._CommentRectangle
            End Get
        End Property

        Private _CommentEllipse As ToolMenuItemCarSystemCommentEllipse
        Protected Overridable Function createToolMenuItemCarSystemCommentEllipse() As ToolMenuItemCarSystemCommentEllipse
            Return New ToolMenuItemCarSystemCommentEllipse
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentEllipse As ToolMenuItemCarSystemCommentEllipse
            Get
                Return Me._CommentEllipse
            End Get
        End Property

        Private _CommentPolygon As ToolMenuItemCarSystemCommentPolygon
        Protected Overridable Function createToolMenuItemCarSystemCommentPolygon() As ToolMenuItemCarSystemCommentPolygon
            Return New ToolMenuItemCarSystemCommentPolygon
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentPolygon As ToolMenuItemCarSystemCommentPolygon
            Get
                Return Me._CommentPolygon
            End Get
        End Property

        ''' <summary>
        ''' Both delete entries close the comment group, with delete-all placed before
        ''' delete-selected.
        ''' </summary>
        Private _CommentDeleteAll As ToolMenuItemCarSystemCommentDeleteAll
        Protected Overridable Function createToolMenuItemCarSystemCommentDeleteAll() As ToolMenuItemCarSystemCommentDeleteAll
            Return New ToolMenuItemCarSystemCommentDeleteAll
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentDeleteAll As ToolMenuItemCarSystemCommentDeleteAll
            Get
                Return Me._CommentDeleteAll
            End Get
        End Property

        Private _CommentDeleteSelected As ToolMenuItemCarSystemCommentDeleteSelected
        Protected Overridable Function createToolMenuItemCarSystemCommentDeleteSelected() As ToolMenuItemCarSystemCommentDeleteSelected
            Return New ToolMenuItemCarSystemCommentDeleteSelected
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemCommentDeleteSelected As ToolMenuItemCarSystemCommentDeleteSelected
            Get
                Return Me._CommentDeleteSelected
            End Get
        End Property

        ''' <summary>
        ''' Leads the zoom group, which holds up to eleven entries counting this label.
        ''' </summary>
        Private _ZoomLabel As ToolStripLabelCarSystemZoom
        Protected Overridable Function createToolStripLabelCarSystemZoom() As ToolStripLabelCarSystemZoom
            Return New ToolStripLabelCarSystemZoom
        End Function
        Public ReadOnly Property ToolStripLabelCarSystemZoom As ToolStripLabelCarSystemZoom
            Get
                Return Me._ZoomLabel
            End Get
        End Property

        Private _ZoomOn As ToolMenuItemCarSystemZoomOn
        Protected Overridable Function createToolMenuItemCarSystemZoomOn() As ToolMenuItemCarSystemZoomOn
            Return New ToolMenuItemCarSystemZoomOn
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomOn As ToolMenuItemCarSystemZoomOn
            Get
                Return Me._ZoomOn
            End Get
        End Property

        ''' <summary>
        ''' Created after _ZoomX and _ZoomY and inserted after them, so the zoom entries read on, X,
        ''' Y, in, out.
        ''' </summary>
        Private _ZoomIn As ToolMenuItemCarSystemZoomIn
        Protected Overridable Function createToolMenuItemCarSystemZoomIn() As ToolMenuItemCarSystemZoomIn
            Return New ToolMenuItemCarSystemZoomIn
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomIn As ToolMenuItemCarSystemZoomIn
            Get
                Return Me._ZoomIn
            End Get
        End Property

        Private _ZoomOut As ToolMenuItemCarSystemZoomOut
        Protected Overridable Function createToolMenuItemCarSystemZoomOut() As ToolMenuItemCarSystemZoomOut
            Return New ToolMenuItemCarSystemZoomOut
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomOut As ToolMenuItemCarSystemZoomOut
            Get
                Return Me._ZoomOut
            End Get
        End Property

        Private _ZoomX As ToolMenuItemCarSystemZoomX
        Protected Overridable Function createToolMenuItemCarSystemZoomX() As ToolMenuItemCarSystemZoomX
            Return New ToolMenuItemCarSystemZoomX
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomX As ToolMenuItemCarSystemZoomX
            Get
                Return Me._ZoomX
            End Get
        End Property

        Private _ZoomY As ToolMenuItemCarSystemZoomY
        Protected Overridable Function createToolMenuItemCarSystemZoomY() As ToolMenuItemCarSystemZoomY
            Return New ToolMenuItemCarSystemZoomY
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomY As ToolMenuItemCarSystemZoomY
            Get
                Return Me._ZoomY
            End Get
        End Property

        ''' <summary>
        ''' The field keeps a RangeX prefix while its type, factory and property use the
        ''' ZoomStepforward wording. All of them refer to the same instance.
        ''' </summary>
        Private _RangeXzoomStepforward As ToolMenuItemCarSystemZoomStepforward
        Protected Overridable Function createToolMenuItemCarSystemZoomStepforward() As ToolMenuItemCarSystemZoomStepforward
            Return New ToolMenuItemCarSystemZoomStepforward
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomStepforward As ToolMenuItemCarSystemZoomStepforward
            Get
                Return Me._RangeXzoomStepforward
            End Get
        End Property

        ''' <summary>
        ''' This entry's factory is named createToolMenuItemCarSystemRangeXzoomStepbackword, unlike
        ''' the pattern its siblings follow. A subclass must override exactly that name to replace
        ''' the item.
        ''' </summary>
        Private _RangeXzoomStepbackward As ToolMenuItemCarSystemZoomStepbackward
        Protected Overridable Function createToolMenuItemCarSystemRangeXzoomStepbackword() As ToolMenuItemCarSystemZoomStepbackward
            Return New ToolMenuItemCarSystemZoomStepbackward
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomStepbackward As ToolMenuItemCarSystemZoomStepbackward
            Get
                Return Me._RangeXzoomStepbackward
            End Get
        End Property

        ''' <summary>
        ''' _RangeYzoomStepup and _RangeYzoomStepdown follow the two X step entries in the zoom
        ''' group.
        ''' </summary>
        Private _RangeYzoomStepup As ToolMenuItemCarSystemZoomStepup
        Protected Overridable Function createToolMenuItemCarSystemZoomStepup() As ToolMenuItemCarSystemZoomStepup
            Return New ToolMenuItemCarSystemZoomStepup
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomStepup As ToolMenuItemCarSystemZoomStepup
            Get
                Return Me._RangeYzoomStepup
            End Get
        End Property

        Private _RangeYzoomStepdown As ToolMenuItemCarSystemZoomStepdown
        Protected Overridable Function createToolMenuItemCarSystemZoomStepdown() As ToolMenuItemCarSystemZoomStepdown
            Return New ToolMenuItemCarSystemZoomStepdown
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemZoomStepdown As ToolMenuItemCarSystemZoomStepdown
            Get
                Return Me._RangeYzoomStepdown
            End Get
        End Property
        ''' <summary>
        ''' Last entry of the zoom group, placed just before that group's separator.
        ''' </summary>
        Private _ShowTotalView As ToolMenuItemCarSystemShowTotalView
        Protected Overridable Function createToolMenuItemCarSystemShowTotalView() As ToolMenuItemCarSystemShowTotalView
            Return New ToolMenuItemCarSystemShowTotalView
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemShowTotalView As ToolMenuItemCarSystemShowTotalView
            Get
                Return Me._ShowTotalView
            End Get
        End Property
        ''' <summary>
        ''' The same-scaling group is label, on, off. It gets its own separator, so it stays apart
        ''' from the zoom entries whenever either group is non-empty.
        ''' </summary>
        Private _SameScalingLabel As ToolStripLabelCarSystemSameScaling
        Protected Overridable Function createToolStripLabelCarSystemSameScaling() As ToolStripLabelCarSystemSameScaling
            Return New ToolStripLabelCarSystemSameScaling
        End Function
        Public ReadOnly Property ToolStripLabelCarSystemSameScaling() As ToolStripLabelCarSystemSameScaling
            Get
                Return Me._SameScalingLabel
            End Get
        End Property
        Private _SameScalingOn As ToolMenuItemCarSystemSameScalingOn
        Protected Overridable Function createToolMenuItemCarSystemSameScalingOn() As ToolMenuItemCarSystemSameScalingOn
            Return New ToolMenuItemCarSystemSameScalingOn
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemSameScalingOn As ToolMenuItemCarSystemSameScalingOn
            Get
                Return Me._SameScalingOn
            End Get
        End Property
        Private _SameScalingOff As ToolMenuItemCarSystemSameScalingOff
        Protected Overridable Function createToolMenuItemCarSystemSameScalingOff() As ToolMenuItemCarSystemSameScalingOff
            Return New ToolMenuItemCarSystemSameScalingOff
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemSameScalingOff As ToolMenuItemCarSystemSameScalingOff
            Get
                Return Me._SameScalingOff
            End Get
        End Property
        ''' <summary>
        ''' The measured-values group runs label, counted range, stepped range, then mark points.
        ''' </summary>
        Private _MeasuredValuesLabel As ToolStripLabelCarSystemMeasuredValues
        Protected Overridable Function createToolStripLabelCarSystemMeasuredValues() As ToolStripLabelCarSystemMeasuredValues
            Return New ToolStripLabelCarSystemMeasuredValues
        End Function
        Public ReadOnly Property ToolStripLabelCarSystemMeasuredValues() As ToolStripLabelCarSystemMeasuredValues
            Get
                Return Me._MeasuredValuesLabel
            End Get
        End Property
        Private _RangeXcounted As ToolMenuItemCarSystemRangeXcounted
        Protected Overridable Function createToolMenuItemCarSystemRangeXcounted() As ToolMenuItemCarSystemRangeXcounted
            Return New ToolMenuItemCarSystemRangeXcounted
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemRangeXcounted As ToolMenuItemCarSystemRangeXcounted
            Get
                Return Me._RangeXcounted
            End Get
        End Property
        Private _RangeXstepped As ToolMenuItemCarSystemRangeXstepped
        Protected Overridable Function createToolMenuItemCarSystemRangeXstepped() As ToolMenuItemCarSystemRangeXstepped
            Return New ToolMenuItemCarSystemRangeXstepped
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemRangeXstepped As ToolMenuItemCarSystemRangeXstepped
            Get
                Return Me._RangeXstepped
            End Get
        End Property

        ''' <summary>
        ''' Last entry of the measured-values group.
        ''' </summary>
        Private _markPoints As ToolMenuItemCarSystemMarkPoints
        Protected Overridable Function createToolMenuItemCarSystemMarkPoints() As ToolMenuItemCarSystemMarkPoints
            Return New ToolMenuItemCarSystemMarkPoints
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemMarkPoints As ToolMenuItemCarSystemMarkPoints
            Get
                Return Me._markPoints
            End Get
        End Property
        ''' <summary>
        ''' The trends group is the last one added, and no separator follows it.
        ''' </summary>
        Private _TrendsLabel As ToolStripLabelCarSystemTrends
        Protected Overridable Function createToolStripLabelCarSystemTrends() As ToolStripLabelCarSystemTrends
            Return New ToolStripLabelCarSystemTrends
        End Function
        Public ReadOnly Property ToolStripLabelCarSystemTrends() As ToolStripLabelCarSystemTrends
            Get
                Return Me._TrendsLabel
            End Get
        End Property
        ''' <summary>
        ''' The final entry this class adds to DropDownItems.
        ''' </summary>
        Private _TrendFocused As ToolMenuItemCarSystemFocusSelectedChannel
        Protected Overridable Function createToolMenuItemCarSystemFocusSelectedChannel() As ToolMenuItemCarSystemFocusSelectedChannel
            Return New ToolMenuItemCarSystemFocusSelectedChannel
        End Function
        Public ReadOnly Property ToolMenuItemCarSystemFocusSelectedChannel() As ToolMenuItemCarSystemFocusSelectedChannel
            Get
                Return Me._TrendFocused
            End Get
        End Property

        ''' <summary>
        ''' The base creates its items first, then each field here is overwritten with a fresh
        ''' instance from its factory. The order of these assignments does not set the menu order;
        ''' InsertToolMenuItems decides that.
        ''' </summary>
        Protected Overrides Sub CreateToolMenuItems()
            MyBase.CreateToolMenuItems()


            ' File-group instances. _RecentUsedFiles is created fifth here but inserted third,
            ' after the label and _Open.
            Me._FileLabel = Me.createToolStripLabelCarSystemFile
            Me._Open = Me.createToolMenuItemCarSystemFileOpen
            Me._viewHistory = Me.createToolMenuItemCarSystemFileViewHistory
            Me._viewHistoryForTemperatureCorrection = Me.createToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
            Me._RecentUsedFiles = Me.createToolMenuItemCarSystemFileRecentUsedFiles
            Me._Save = Me.createToolMenuItemCarSystemFileSave
            Me._SaveAs = Me.createToolMenuItemCarSystemFileSaveAs
            Me._Print = Me.createToolMenuItemCarSystemFilePrint
            Me._FastPrint = Me.createToolMenuItemCarSystemFileFastPrint
            Me._Preview = Me.createToolMenuItemCarSystemFilePreview
            Me._CopClip = Me.createToolMenuItemCarSystemFileCopyClip
            ' Comment group: _CommentEditOff is created before _CommentEditOn, the same order used
            ' when inserting.
            Me._CommentLbl = Me.createToolStripLabelCarSystemComment
            Me._CommentEditOff = Me.createToolMenuItemCarSystemCommentEditOff
            Me._CommentEditOn = Me.createToolMenuItemCarSystemCommentEditOn


            ' Drawing entries for comments, created in the same order they are later inserted.
            Me._CommentLabel = Me.createToolMenuItemCarSystemCommentLabel
            Me._CommentPoint = Me.createToolMenuItemCarSystemCommentPoint
            Me._CommentLine = Me.createToolMenuItemCarSystemCommentLine
            Me._CommentRectangle = Me.createToolMenuItemCarSystemCommentRectangle
            Me._CommentEllipse = Me.createToolMenuItemCarSystemCommentEllipse
            Me._CommentPolygon = Me.createToolMenuItemCarSystemCommentPolygon

            Me._CommentDeleteAll = Me.createToolMenuItemCarSystemCommentDeleteAll
            Me._CommentDeleteSelected = Me.createToolMenuItemCarSystemCommentDeleteSelected

            ' Zoom-group instances. _ZoomIn and _ZoomOut are created after the X and Y entries,
            ' which is also their menu order.
            Me._ZoomLabel = Me.createToolStripLabelCarSystemZoom
            Me._ZoomOn = Me.createToolMenuItemCarSystemZoomOn
            Me._ZoomX = Me.createToolMenuItemCarSystemZoomX
            Me._ZoomY = Me.createToolMenuItemCarSystemZoomY
            Me._ZoomIn = Me.createToolMenuItemCarSystemZoomIn
            Me._ZoomOut = Me.createToolMenuItemCarSystemZoomOut
            Me._RangeXzoomStepforward = Me.createToolMenuItemCarSystemZoomStepforward
            Me._RangeXzoomStepbackward = Me.createToolMenuItemCarSystemRangeXzoomStepbackword
            Me._RangeYzoomStepup = Me.createToolMenuItemCarSystemZoomStepup
            Me._RangeYzoomStepdown = Me.createToolMenuItemCarSystemZoomStepdown
            Me._ShowTotalView = Me.createToolMenuItemCarSystemShowTotalView

            ' Calls written with parentheses and without Me behave the same as the forms above.
            ' Each invokes the Overridable factory on the current instance, so subclass overrides
            ' still apply.
            Me._SameScalingLabel = createToolStripLabelCarSystemSameScaling()
            Me._SameScalingOn = createToolMenuItemCarSystemSameScalingOn()
            Me._SameScalingOff = createToolMenuItemCarSystemSameScalingOff()

            ' Measured-values group instances, in their insertion order.
            Me._MeasuredValuesLabel = createToolStripLabelCarSystemMeasuredValues()
            Me._RangeXcounted = createToolMenuItemCarSystemRangeXcounted()
            Me._RangeXstepped = createToolMenuItemCarSystemRangeXstepped()
            Me._markPoints = createToolMenuItemCarSystemMarkPoints()

            ' Trends group instances.
            Me._TrendsLabel = Me.createToolStripLabelCarSystemTrends
            Me._TrendFocused = Me.createToolMenuItemCarSystemFocusSelectedChannel
        End Sub

        ''' <summary>
        ''' Appends this class's entries after whatever the base inserted. No separator is placed
        ''' between the base entries and the file label, so the file group follows the base items
        ''' directly.
        ''' </summary>
        Protected Overrides Sub InsertToolMenuItems()
            MyBase.InsertToolMenuItems()

            'OPEN
            Dim Count As Integer = 0
            If Not Me._FileLabel Is Nothing Then
                Me.DropDownItems.Add(Me._FileLabel)
                Count += 1
            End If

            If Not Me._Open Is Nothing Then
                Me.DropDownItems.Add(Me._Open)
                Count += 1
            End If
            ' Recent files goes before both history entries, even though it is created after them.
            If Not Me._RecentUsedFiles Is Nothing Then
                Me.DropDownItems.Add(Me._RecentUsedFiles)
                Count += 1
            End If
            If Not Me._viewHistory Is Nothing Then
                Me.DropDownItems.Add(Me._viewHistory)
                Count += 1
            End If
            If Not Me._viewHistoryForTemperatureCorrection Is Nothing Then
                Me.DropDownItems.Add(Me._viewHistoryForTemperatureCorrection)
                Count += 1
            End If
            If Not Me._Save Is Nothing Then
                Me.DropDownItems.Add(Me._Save)
                Count += 1
            End If
            If Not Me._SaveAs Is Nothing Then
                Me.DropDownItems.Add(Me._SaveAs)
                Count += 1
            End If

            ' First separator. With only _Open and _Save present, Count is 2 and a separator
            ' follows. If every file entry is Nothing, Count stays 0, no separator is added, and
            ' the print group follows the base items directly.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator(""))
                Count = 0
            End If

            If Not Me._Print Is Nothing Then
                Me.DropDownItems.Add(Me._Print)
                Count += 1
            End If
            If Not Me._FastPrint Is Nothing Then
                Me.DropDownItems.Add(Me._FastPrint)
                Count += 1
            End If
            If Not Me._Preview Is Nothing Then
                Me.DropDownItems.Add(Me._Preview)
                Count += 1
            End If
            If Not Me._CopClip Is Nothing Then
                Me.DropDownItems.Add(Me._CopClip)
                Count += 1
            End If

            ' Closes the print group under the same rule: if all four print entries are Nothing,
            ' Count is still 0 and no separator is added.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator("Comment"))
                Count = 0
            End If


            'COMMENT 
            If Not Me._CommentLbl Is Nothing Then
                Me.DropDownItems.Add(Me._CommentLbl)
                Count += 1
            End If
            ' Off is added before On, so the two edit toggles appear in that order.
            If Not Me._CommentEditOff Is Nothing Then
                Me.DropDownItems.Add(Me._CommentEditOff)
                Count += 1
            End If
            If Not Me._CommentEditOn Is Nothing Then
                Me.DropDownItems.Add(Me._CommentEditOn)
                Count += 1
            End If

            ' The six drawing entries follow the edit toggles, each counted toward the comment
            ' group.
            If Not Me._CommentLabel Is Nothing Then
                Me.DropDownItems.Add(Me._CommentLabel)
                Count += 1
            End If
            If Not Me._CommentPoint Is Nothing Then
                Me.DropDownItems.Add(Me._CommentPoint)
                Count += 1
            End If
            If Not Me._CommentLine Is Nothing Then
                Me.DropDownItems.Add(Me._CommentLine)
                Count += 1
            End If
            If Not Me._CommentRectangle Is Nothing Then
                Me.DropDownItems.Add(Me._CommentRectangle)
                Count += 1
            End If
            If Not Me._CommentEllipse Is Nothing Then
                Me.DropDownItems.Add(Me._CommentEllipse)
                Count += 1
            End If
            If Not Me._CommentPolygon Is Nothing Then
                Me.DropDownItems.Add(Me._CommentPolygon)
                Count += 1
            End If
            ' Delete entries come last in the comment group.
            If Not Me._CommentDeleteAll Is Nothing Then
                Me.DropDownItems.Add(Me._CommentDeleteAll)
                Count += 1
            End If
            If Not Me._CommentDeleteSelected Is Nothing Then
                Me.DropDownItems.Add(Me._CommentDeleteSelected)
                Count += 1
            End If
            ' Comment-group separator. Count here covers the label, both edit toggles, the six
            ' drawing entries and the two delete entries, up to eleven in all.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator(""))
                Count = 0
            End If

            'ZOOM
            If Not Me._ZoomLabel Is Nothing Then
                ' The zoom label is counted like any other entry, so a group holding only its
                ' label still gets a trailing separator.
                Me.DropDownItems.Add(Me._ZoomLabel)
                Count += 1
            End If

            If Not Me._ZoomOn Is Nothing Then
                Me.DropDownItems.Add(Me._ZoomOn)
                Count += 1
            End If
            If Not Me._ZoomX Is Nothing Then
                Me.DropDownItems.Add(Me._ZoomX)
                Count += 1
            End If
            If Not Me._ZoomY Is Nothing Then
                Me.DropDownItems.Add(Me._ZoomY)
                Count += 1
            End If
            If Not Me._ZoomIn Is Nothing Then
                Me.DropDownItems.Add(Me._ZoomIn)
                Count += 1
            End If
            If Not Me._ZoomOut Is Nothing Then
                Me.DropDownItems.Add(Me._ZoomOut)
                Count += 1
            End If
            ' The four step entries follow in the order X forward, X backward, Y up, Y down.
            If Not Me._RangeXzoomStepforward Is Nothing Then
                Me.DropDownItems.Add(Me._RangeXzoomStepforward)
                Count += 1
            End If
            If Not Me._RangeXzoomStepbackward Is Nothing Then
                Me.DropDownItems.Add(Me._RangeXzoomStepbackward)
                Count += 1
            End If
            If Not Me._RangeYzoomStepup Is Nothing Then
                Me.DropDownItems.Add(Me._RangeYzoomStepup)
                Count += 1
            End If
            If Not Me._RangeYzoomStepdown Is Nothing Then
                Me.DropDownItems.Add(Me._RangeYzoomStepdown)
                Count += 1
            End If
            If Not Me._ShowTotalView Is Nothing Then
                Me.DropDownItems.Add(Me._ShowTotalView)
                Count += 1
            End If
            ' Closes the zoom group, which counts up to eleven entries including the label and
            ' _ShowTotalView.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator(""))
                Count = 0
            End If

            ' Same-scaling group: label, then On before Off.
            If Not Me._SameScalingLabel Is Nothing Then
                Me.DropDownItems.Add(Me._SameScalingLabel)
                Count += 1
            End If

            If Not Me._SameScalingOn Is Nothing Then
                Me.DropDownItems.Add(Me._SameScalingOn)
                Count += 1
            End If
            If Not Me._SameScalingOff Is Nothing Then
                Me.DropDownItems.Add(Me._SameScalingOff)
                Count += 1
            End If
            ' This separator appears only if at least one of the three same-scaling entries was
            ' inserted.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator(""))
                Count = 0
            End If


            ' Measured-values group, tallied afresh after the reset above.
            If Not Me._MeasuredValuesLabel Is Nothing Then
                Me.DropDownItems.Add(Me._MeasuredValuesLabel)
                Count += 1
            End If
            If Not Me._RangeXcounted Is Nothing Then
                Me.DropDownItems.Add(Me._RangeXcounted)
                Count += 1
            End If
            If Not Me._RangeXstepped Is Nothing Then
                Me.DropDownItems.Add(Me._RangeXstepped)
                Count += 1
            End If
            If Not Me._markPoints Is Nothing Then
                Me.DropDownItems.Add(Me._markPoints)
                Count += 1
            End If
            ' Separator before the trends group, added under the same non-empty rule.
            If Count > 0 Then
                Me.DropDownItems.Add(Me.CreateToolStripSeparator(""))
                Count = 0
            End If

            'TRENDS
            If Not Me._TrendsLabel Is Nothing Then
                ' Trends group. No separator follows, so the drop-down ends on the last trend
                ' entry rather than on a divider.
                Me.DropDownItems.Add(Me._TrendsLabel)
                Count += 1
            End If
            If Not Me._TrendFocused Is Nothing Then
                Me.DropDownItems.Add(Me._TrendFocused)
                Count += 1
            End If


        End Sub

        ''' <summary>
        ''' Wraps the base separator factory and puts this item's Text into the separator's Tag.
        ''' Text is read when the separator is created, so a later change to Text does not reach
        ''' separators that already exist.
        ''' </summary>
        Protected Function CreateToolStripSeparator(title As String) As ToolStripSeparator
            ' MyBase calls the base class's parameterless implementation directly, bypassing any
            ' override of it in a subclass.
            Dim Separator As ToolStripSeparator = MyBase.CreateToolStripSeparator()
            Separator.Tag = Me.Text
            Return Separator
        End Function

    End Class

End Namespace
