' Hosts offline point-stream viewers as tab pages inside one explorer control, with shared X and Y
' scaling controls, total-clip panels and channel selectors around them. The constructor
' configures those surrounding controls once, and every AddViewer overload ends in the one that
' takes a viewer and tab settings. That overload subscribes the explorer to the viewer's events,
' wraps it in a tab page and raises the viewer-added notification. OpenViewer adds a tab first and
' then opens the data in it. Disposing the tab pages control triggers the explorer's own cleanup.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits System.Windows.Forms.UserControl
    Implements IPointStreamViewerExplorer

#Region "Public Properties"

    Public WithEvents OsiChannelSelector_Left As DaldatorOsiChannelSelector
    Public WithEvents OsiChannelSelector_Right As DaldatorOsiChannelSelector

    ''' <summary>
    ''' Runs at a 50 ms interval once started; WithEvents lets Handles clauses elsewhere in the
    ''' class react to its ticks.
    ''' </summary>
    Private WithEvents _Timer_Text As New System.Windows.Forms.Timer() With {.Interval = 50}
    ''' <summary>
    ''' Declared WithEvents so the currently selected viewer's events can be handled through Handles
    ''' clauses without manual AddHandler calls.
    ''' </summary>
    Private WithEvents _selectedViewer As IPointStreamViewerOffline
    Private WithEvents _ViewerControl As Control

#End Region

    Private _testCopyClipText As String = "xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyyzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"
    Private _table_hight_cc As Integer = 10
    Private _focusingAllowed As Boolean = True

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Alpha 30 out of 255 gives the three scaling controls a faint translucent black
        ' background over the explorer's own color.
        DirectCast(Me.RangeXcontrol, Control).BackColor = System.Drawing.Color.FromArgb(CType(30, Byte), System.Drawing.Color.Black)
        DirectCast(Me.RangeYcontrolLeft, Control).BackColor = System.Drawing.Color.FromArgb(CType(30, Byte), System.Drawing.Color.Black)
        DirectCast(Me.RangeYcontrolRight, Control).BackColor = System.Drawing.Color.FromArgb(CType(30, Byte), System.Drawing.Color.Black)
        ' The X scaling hides both edge rectangles and disables mouse range dragging but keeps
        ' mouse zoom.
        DirectCast(Me.RangeXcontrol, DaldatorOsiScalingX).BottomRectVisible = False
        DirectCast(Me.RangeXcontrol, DaldatorOsiScalingX).TopRectVisible = False
        DirectCast(Me.RangeXcontrol, DaldatorOsiScalingX).RangeMouseAccessable = False
        DirectCast(Me.RangeXcontrol, DaldatorOsiScalingX).RangeZoomMouseAccessable = True

        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.None

        SetState()
        ctrLogoTemplate()
        ctrDoubleFormat()


        ' Each total-clip control gets the other as its partner, one in the Left state and one in
        ' the Unique state, so both must exist before either call.
        Me._TotalClip_Left.SetExplorer(Me, DALDATOR.Core.Enums.UniqueState.Left, _TotalClip_Unique)
        Me._TotalClip_Unique.SetExplorer(Me, DALDATOR.Core.Enums.UniqueState.Unique, _TotalClip_Left)

        ctrViewerCollection()

        ctrScalingVisible()
        ctrImages()
        ctrFocus()
        ctrCopyClipChannelSplittTableCount()
        ' Links the X scaling to the history scroll bar, so scrolling and the visible X range stay
        ' tied together.
        DirectCast(Me.RangeXcontrol, DaldatorOsiScalingX).SetScrollBarHistory(Me.ScrollBarHistory)

        ' The tooltip is created before PerformLanguageChanged runs, so the language pass already
        ' has a tooltip object to work with.
        _ToolTip = New ToolTip()
        PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' The IsDisposed check skips cleanup when the explorer is already disposed; otherwise it
    ''' closes first and then releases the viewer collection, the tooltip and the scaling-visibility
    ''' resources.
    ''' </summary>
    Private Sub _TabPagesControl_Disposed(sender As Object, e As System.EventArgs) Handles _TabPagesControl.Disposed
        If Me.IsDisposed Then Exit Sub

        Me.Close()

        disposeViewerCollection()
        If _ToolTip IsNot Nothing Then
            _ToolTip.Dispose()
            _ToolTip = Nothing
        End If
        disposeScalingVisible()

    End Sub

    Public ReadOnly Property TrendsTotalViewImage() As System.Drawing.Bitmap Implements IPointStreamViewerExplorer.TrendsTotalViewImage
        Get
            Return _TrendsTotalViewImage
        End Get
    End Property
    ''' <summary>
    ''' Returns the X scaling through the interface type, which is why the constructor casts it back
    ''' to Control and DaldatorOsiScalingX.
    ''' </summary>
    Public ReadOnly Property RangeXcontrol() As ICarSystemControl Implements IPointStreamViewerExplorer.RangeXcontrol
        Get
            Return _ScalingX
        End Get
    End Property
    Public ReadOnly Property RangeYcontrolLeft() As ICarSystemControl Implements IPointStreamViewerExplorer.RangeYcontrolLeft
        Get
            Return _ScalingY_Left
        End Get
    End Property
    Public ReadOnly Property RangeYcontrolRight() As ICarSystemControl Implements IPointStreamViewerExplorer.RangeYcontrolRight
        Get
            Return _ScalingY_Rght
        End Get
    End Property

    ''' <summary>
    ''' The reader goes into a collection reached through the viewer class name, so it is shared by
    ''' every viewer of that type rather than held by this explorer.
    ''' </summary>
    Public Sub AddReader(value As IPointStreamReader) Implements INTERFACEs.IPointStreamViewerExplorer.AddReader
        DaldatorPointStreamTrendViewerOffline.ReaderCollection.Add(value)
    End Sub

    ''' <summary>
    ''' The tab page is created from the data's own settings before the viewer opens the data, so
    ''' load events already reach the explorer's handlers.
    ''' </summary>
    Public Overridable Function OpenViewer(ByVal offlineData As OsiOfflineData) As IPointStreamViewerOffline Implements INTERFACEs.IPointStreamViewerExplorer.OpenViewer

        If offlineData Is Nothing Then Throw New ExNullParamException("offlineData")

        Dim viewer As IPointStreamViewerOffline = AddViewer(offlineData.TabpageSettings)
        viewer.Open(offlineData)

        Return viewer
    End Function

    ''' <summary>
    ''' Builds temporary settings with a visible close button and the default start and end colors;
    ''' Using disposes them once AddViewer has returned.
    ''' </summary>
    Public Overridable Function AddViewer(ByVal tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline Implements INTERFACEs.IPointStreamViewerExplorer.AddViewer
        Using tabPageSettings As OsiTabpageSettings = New OsiTabpageSettings(tabPageText, toolTipText, True, DefaultTabpageTextStartColor, DefaultTabpageTextEndColor, Nothing)
            Return AddViewer(tabPageSettings)
        End Using
    End Function

    Public Overridable Function AddViewer(ByVal viewer As IPointStreamViewerOffline, tabPageText As String, ByVal toolTipText As String) As IPointStreamViewerOffline Implements INTERFACEs.IPointStreamViewerExplorer.AddViewer
        Using tabPageSettings As OsiTabpageSettings = New OsiTabpageSettings(tabPageText, toolTipText, True, DefaultTabpageTextStartColor, DefaultTabpageTextEndColor, Nothing)
            Return AddViewer(viewer, tabPageSettings)
        End Using
    End Function

    ''' <summary>
    ''' If CreateViewer returns an object that does not implement IPointStreamViewerOffline, the
    ''' DirectCast throws InvalidCastException.
    ''' </summary>
    Public Overridable Function AddViewer(ByVal tabPageSettings As OsiTabpageSettings) As IPointStreamViewerOffline Implements INTERFACEs.IPointStreamViewerExplorer.AddViewer
        Return AddViewer(DirectCast(CreateViewer(), IPointStreamViewerOffline), tabPageSettings)
    End Function

    ''' <summary>
    ''' All the other AddViewer overloads end here; the viewer is given the explorer's font,
    ''' language, zoom, logo and number format before it is placed in a tab.
    ''' </summary>
    Public Overridable Function AddViewer(ByVal viewer As IPointStreamViewerOffline, ByVal tabPageSettings As OsiTabpageSettings) As IPointStreamViewerOffline Implements INTERFACEs.IPointStreamViewerExplorer.AddViewer
        If viewer Is Nothing Then Throw New ExNullParamException("Viewer")

        With viewer

            DirectCast(viewer, Control).Font = Me.Font
            .SetLanguage(Language)
            .SetZoomEnabled(True)

            .SetShowTotalClipByMouseDownRight(False)

            If TypeOf viewer Is Control Then DirectCast(viewer, Control).BackColor = Me._TabPagesControl.BackColor
            If TypeOf viewer Is Control Then DirectCast(viewer, Control).Font = Me.Font

            ' The viewer's current logo is deleted before the shared logo template is assigned to
            ' it.
            BitmapEx.Delete(viewer.Logo)
            viewer.SetLogo(LogoTemplate)
            viewer.SetDoubleFormat(DoubleFormat)

            ' A viewer's Disposed event goes to Me_Disposed, so disposing a viewer directly still
            ' reaches the explorer.
            If TypeOf viewer Is Control Then AddHandler DirectCast(viewer, Control).Disposed, AddressOf Me_Disposed


            ' Each viewer lifecycle event is routed to a matching explorer handler; this is the
            ' only place these subscriptions are made.
            AddHandler viewer._LoadBegin, AddressOf Me.OnViewerLoadBegin
            AddHandler viewer._LoadEnd, AddressOf Me.OnViewerLoadEnd
            AddHandler viewer._SaveBegin, AddressOf Me.OnViewerSaveBegin
            AddHandler viewer._SaveEnd, AddressOf Me.OnViewerSaveEnd
            AddHandler viewer._StreamHeaderLoaded, AddressOf Me.OnViewerStreamHeaderLoaded
            AddHandler viewer._Disposing, AddressOf Me.OnViewerDisposing
            AddHandler viewer._Opened, AddressOf Me.OnViewerOpened
            AddHandler viewer._LogoDisposing, AddressOf Me.OnViewer__LogoDisposing
            AddHandler viewer._ViewerRequired, AddressOf Me._Viewer__ViewerRequired
            AddHandler viewer._PauseChanged, AddressOf Me.OnViewerPauseChanged
            AddHandler viewer._ChannelsCreated, AddressOf Me.OnViewerChannelsCreated
            AddHandler viewer._Closed, AddressOf Me.OnViewerClosed
            AddHandler viewer._Closing, AddressOf Me.OnViewerClosing

            ' When tabPageSettings is Nothing the tab gets empty text and tooltip, a visible close
            ' button and empty colors.
            Dim tabPageText As String = String.Empty
            Dim toolTipText As String = String.Empty
            Dim closeBtnVisible As Boolean = True
            Dim textEndColor As System.Drawing.Color = System.Drawing.Color.Empty
            Dim textStartColor As System.Drawing.Color = System.Drawing.Color.Empty
            If Not tabPageSettings Is Nothing Then
                tabPageText = tabPageSettings.Text
                toolTipText = tabPageSettings.ToolTipText
                closeBtnVisible = tabPageSettings.CloseBtnVisible
                textEndColor = tabPageSettings.TextEndColor
                textStartColor = tabPageSettings.TextStartColor
            End If


            Dim tabPage As New DaldatorTabPage(DirectCast(viewer, Control), tabPageText, toolTipText, closeBtnVisible, textEndColor)
            ' The start color is only set when it is not empty, so the tab page keeps its own
            ' default otherwise.
            If Not textStartColor = System.Drawing.Color.Empty Then
                tabPage.TextStartColor = textStartColor
            End If
            tabPage.SetLanguage(Me.Language)

            ' Counting starts at 1 and runs before the new tab is added, so with two viewers
            ' of the same full type already open the new one is named with suffix 3, for
            ' example DaldatorPointStreamTrendViewerOffline3.
            Dim viewerCount As Integer = 1
            ' Me.Viewers is enumerated as Control, so any entry that is not a Control would throw
            ' InvalidCastException here.
            For Each viewerOffline As Control In Me.Viewers
                If viewerOffline.GetType.FullName = viewer.GetType.FullName Then
                    viewerCount += 1
                End If
            Next

            ' The new tab is added and selected before the viewer is named, but the count above
            ' was taken before the add, so the viewer does not count itself.
            _TabPagesControl.Add(tabPage)
            _TabPagesControl.SelectedTabPage = tabPage

            If TypeOf viewer Is Control Then
                With DirectCast(viewer, Control)
                    .Name = viewer.GetType.Name & viewerCount
                    ' Tag keeps the owning tab page, so code holding only the control can find its
                    ' tab.
                    .Tag = tabPage
                    If TypeOf viewer Is DaldatorPointStreamTrendViewerOffline Then
                        With DirectCast(viewer, DaldatorPointStreamTrendViewerOffline)
                            .TabPage = tabPage
                        End With
                    End If
                End With
            End If

            ' The settings are passed as given, so this call can receive Nothing when the caller
            ' passed no settings.
            DirectCast(viewer, ICarSystemControl).SetStateTabpage(tabPageSettings, False)

            ' The added notification is raised last, after the viewer is wired, named and placed
            ' in its selected tab.
            OnViewerAdded(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs(viewer))

            Return viewer

        End With

    End Function

    Public Overridable Sub CloseViewer(ByVal viewer As IPointStreamViewerOffline) Implements INTERFACEs.IPointStreamViewerExplorer.CloseViewer

        ' A Nothing viewer is ignored, and so is one already disposed, so a second close request
        ' does nothing.
        If viewer Is Nothing Then Exit Sub

        ' wenn TabPage selbst Closed -> IsDisposed -> Close nicht mehr aufrufen
        ' Close() -> Tabpage schliessen -> tabpage close actio -> Me.CloseWindow() -> Me.Close()
        If viewer.IsDisposed Then Exit Sub

        ' Closing is done by disposing the viewer, which fires the Disposed and closing handlers
        ' wired in AddViewer.
        DirectCast(viewer, IDisposable).Dispose()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer_BackColorChanged(sender As Object, e As System.EventArgs) Handles Me.BackColorChanged
        ' Each target is checked for Nothing because BackColorChanged can fire before these
        ' controls have been assigned.
        If Me._TabPagesControl IsNot Nothing Then Me._TabPagesControl.BackColor = Me.BackColor

        If Me._ScalingX IsNot Nothing Then Me._ScalingX.BackColor = Me.BackColor
        If Me._ScalingY_Left IsNot Nothing Then Me._ScalingY_Left.BackColor = Me.BackColor

        If Me._TotalClip_Left IsNot Nothing Then Me._TotalClip_Left.BackColor = Me.BackColor
    End Sub

End Class
