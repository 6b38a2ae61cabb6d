' Declares a Windows Forms user control that implements IPointStreamViewerExplorer. It brings
' together child controls: a tab pages control, X and Y scalings, zoom scroll bars, a history
' scroll bar, total-clip views, picture boxes and buttons. It also holds the control's internal
' state and the events the interface requires. Dispose releases the designer's component container
' before the base control cleans up. Fields start at their language defaults (Nothing, False, 0,
' Date.MinValue) until assigned, so any read must allow for those values.
Imports System.Drawing.Drawing2D
Imports DALDATOR.Classes


<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.TabControl))>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits System.Windows.Forms.UserControl
    Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer

#Region " Windows Form Designer generated code "

    ' UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws, so the control's window handle and child controls are still released.
        Try
            ' Managed members are disposed only on the explicit Dispose path; when disposing is
            ' False the call comes from finalization, where other managed objects may already be
            ' gone.
            If disposing Then
                ' components stays Nothing when the designer added no non-visual components, so
                ' this check avoids a NullReferenceException.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events with Handles clauses, and assigning a
    ''' new instance to one of these fields moves those handlers to it automatically. Friend scope
    ''' makes them reachable from any type in the same assembly.
    ''' </summary>
    Friend WithEvents _TabPagesControl As DaldatorTabPagesControl
    Friend WithEvents _ScalingX As DaldatorOsiScalingX
    Friend WithEvents _ScalingY_Left As DaldatorOsiScalingY
    Friend WithEvents _TotalClip_Left As DaldatorPointStreamTrendViewerTotalClip
    Friend WithEvents _ScrollBarX As DaldatorZoomScrollBarX
    Friend WithEvents _ScrollBarY As DaldatorZoomScrollBarY
    ''' <summary>
    ''' Same type as _ScalingY_Left, giving the control a second, independent Y scaling instance.
    ''' </summary>
    Friend WithEvents _ScalingY_Rght As DaldatorOsiScalingY
    Friend WithEvents _TotalClip_Unique As DaldatorPointStreamTrendViewerTotalClip
    Friend WithEvents _PictureBox_Left As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Rght As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Mdle As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_LT As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_LB As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_LR As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_RT As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_RB As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_RL As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_Offset_BB As System.Windows.Forms.PictureBox
    Friend WithEvents _Panel_RangeXshiftShadow As Panel
    Friend WithEvents _Button_RangeXshiftShadow_now As System.Windows.Forms.Button
    ''' <summary>
    ''' Fully qualified with DALDATOR.Core.Classes, while the other custom control types here
    ''' resolve by short name.
    ''' </summary>
    Friend WithEvents _ScrollBarHistory As DALDATOR.Core.Classes.DaldatorOsiScrollBarHistory
    Friend WithEvents _Button_RangeXshiftShadow_start As System.Windows.Forms.Button
    Friend WithEvents _PictureBox_left_top_cc As System.Windows.Forms.PictureBox
    Friend WithEvents _PictureBox_right_top_cc As System.Windows.Forms.PictureBox

#End Region

#Region " Fields "
    ''' <summary>
    ''' Both constants are negative, so neither can coincide with a zero-based index or a count.
    ''' </summary>
    Private Const _constDrawSymbols As Integer = -7
    Private Const _constUnknownColumn As Integer = -1
    ' work around, I dont know the reason of instability of Typecast to IPointStreamViewerOffline

    Private _TrendsTotalViewImage As System.Drawing.Bitmap
    Private _SelectingViewerFlag As Boolean

    ''' <summary>
    ''' Stays Nothing until assigned; Double.ToString(Nothing) formats like the general "G" format
    ''' rather than failing.
    ''' </summary>
    Private _DoubleFormat As String
    Private _ToolTip As System.Windows.Forms.ToolTip
    Private _IsClosing As Boolean

    ''' <summary>
    ''' Until assigned, this holds the enum member whose underlying value is 0.
    ''' </summary>
    Private _CopingMode As DALDATOR.Core.Enums.PointStreamTrendCopingMode


    ''' <summary>
    ''' Friend, so other types in the assembly can reach this row collection directly; it is Nothing
    ''' until assigned.
    ''' </summary>
    Friend _DataGridViewRows As DataGridViewRowCollection

    Private _testCopyClipBackColor As Boolean
    Private _dontShowCommentDialogAgain As Boolean

    ''' <summary>
    ''' Starts at 0; _CopyClipChannelSplittTableCountChanged at the end of the class is the
    ''' interface event declared for this count.
    ''' </summary>
    Private _copyClipChannelSplittTableCount As Integer

#End Region

#Region " IPointStreamViewerExplorer "

    Private _language As DALDATOR.Core.INTERFACEs.ILanguage

    ' For internationalization
    Private _msgLoading As String
    ''' <summary>
    ''' These texts start as Nothing: concatenating Nothing in Visual Basic gives an empty string,
    ''' but calling a String member on it throws.
    ''' </summary>
    Private _msgSaved As String
    Private _msgSymbol As String
    Private _msgNoComment As String
    Private _msgStartDate As String
    Private _msgStopDate As String
    Private _msgSamples As String
    Private _msgChannel As String
    Private _msgChannels As String
    Private _msgAddComment As String
    Private _msgContinue As String
    Private _msgCancel As String
    Private _msgDontShowAgain As String

    ''' <summary>
    ''' The Implements clause binds this event to the interface event, so handlers attached through
    ''' an ILanguageProperty reference receive what this class raises. RaiseEvent with no handlers
    ''' attached does nothing.
    ''' </summary>
    Public Event _LanguageChanged As DALDATOR.Core.INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements DALDATOR.Core.INTERFACEs.ILanguageProperty._LanguageChanged


    ''' <summary>
    ''' Load and save each have a Begin and an End event, letting listeners bracket the operation,
    ''' for example to show and then clear a busy state.
    ''' </summary>
    Public Event _ViewerLoadBegin As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerLoadBeginEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerLoadBegin
    Public Event _ViewerLoadEnd As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerLoadEndEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerLoadEnd
    Public Event _ViewerSaveBegin As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerSaveBeginEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerSaveBegin
    Public Event _ViewerSaveEnd As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerSaveEndEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerSaveEnd
    Public Event _ViewerStreamHeaderLoaded As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerStreamHeaderLoadedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerStreamHeaderLoaded
    Public Event _ViewerDisposing As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerDisposingEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerDisposing
    Public Event _ViewerOpened As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerOpenedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerOpened
    Public Event _ViewerClosed As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerClosedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerClosed
    Public Event _ViewerChannelsCreated As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerChannelsCreatedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerChannelsCreated

    Private _LogoTemplate As System.Drawing.Bitmap

    Public Event _ViewerPauseChanged As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerPauseChangedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerPauseChanged

    ''' <summary>
    ''' _refreshDate defaults to Date.MinValue and _refreshInterval to 0, so a time comparison
    ''' against them before assignment sees the earliest possible date.
    ''' </summary>
    Private _refreshDate As Date
    Private _refreshInterval As Integer

    ''' <summary>
    ''' Changed and Changing form a pair, giving listeners one notification for the pending
    ''' selection and one for the completed selection.
    ''' </summary>
    Public Event _SelectedViewerChanged As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SelectedViewerChangedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SelectedViewerChanged
    Public Event _SelectedViewerChanging As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SelectedViewerChangingEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SelectedViewerChanging

    ''' <summary>
    ''' These images are Nothing until assigned, so drawing code must check before using them.
    ''' </summary>
    Private _setState_pauseImage As Image
    Private _setState_saveImage As Image
    Private _setState_loadImage As Image


    Public Event _LoadFromCommentStream As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._LoadFromCommentStreamEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._LoadFromCommentStream
    Public Event _SaveToCommentStream As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SaveToCommentStreamEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._SaveToCommentStream


    ''' <summary>
    ''' Color fields default to Color.Empty, whose IsEmpty is True, so an unset colour can be told
    ''' apart from a real one such as Black.
    ''' </summary>
    Private _defaultTabpageTextEndColor As System.Drawing.Color
    Private _defaultTabpageTextStartColor As System.Drawing.Color

#End Region


#Region " public "

    ''' <summary>
    ''' Typed as the ITrendControl interface and Nothing until set.
    ''' </summary>
    Private _ViewerTemplate As DALDATOR.Core.INTERFACEs.ITrendControl

    Public Event _ViewerDisposed As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerDisposedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerDisposed
    Public Event _ViewerCreated As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerCreatedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerCreated
    Public Event _ViewerAdded As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerAddedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerAdded
    Public Event _ViewerRemoved As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerRemovedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerRemoved
    Public Event _ViewerRemoving As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerRemovingEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerRemoving
    Public Event _ViewerClosing As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerClosingEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._ViewerClosing

    ''' <summary>
    ''' Partially qualified with Classes, which resolves against the enclosing and imported
    ''' namespaces.
    ''' </summary>
    Private _ViewerCollection As Classes.PointStreamViewerCollection

    ''' <summary>
    ''' All four visibility flags start False until assigned.
    ''' </summary>
    Private _saclingXvisible As Boolean
    Private _saclingYvisible_Left As Boolean
    Private _saclingYvisible_Rght As Boolean
    Private _scalingYautoVisible As Boolean

#End Region

    ''' <summary>
    ''' Bound through Implements to the interface event of the same name, tied to the
    ''' _copyClipChannelSplittTableCount field declared above.
    ''' </summary>
    Public Event _CopyClipChannelSplittTableCountChanged As DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._CopyClipChannelSplittTableCountChangedEventHandler Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer._CopyClipChannelSplittTableCountChanged


End Class
