' Keeps the explorer focused when its selected viewer changes or is clicked, and passes the
' explorer's font and language on to its child controls and viewers. It also opens or reloads a
' history viewer for the selected stream viewer, and starts a viewer for each file it is asked to
' load. Viewer events are raised again with the explorer as sender. The focus handlers depend on
' ctrFocus setting _explorer_focus to this control; without it, _SelectedViewerChanged is never
' handled here. A language change always follows the same path: SetLanguage or
' PerformLanguageChanged calls OnLanguageChanged, which raises _LanguageChanged, and the handler
' here rebuilds every text.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Externals
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.PointStreamControl.Enums

Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits UserControl
    Implements IPointStreamViewerExplorer

#Region " declarations focus "

    ''' <summary>
    ''' Holds the viewer that was last reported as selected. Because it is WithEvents, assigning a
    ''' new viewer moves the Click and Disposed handlers from the old viewer to the new one.
    ''' </summary>
    Private WithEvents _viewer_focus As Control

    ''' <summary>
    ''' Pointing _explorer_focus at this control hooks the handler below to the explorer's own
    ''' _SelectedViewerChanged event.
    ''' </summary>
    Private Sub ctrFocus()
        _explorer_focus = Me
    End Sub

    ''' <summary>
    ''' Setting both WithEvents fields to Nothing detaches their handlers, so no viewer or explorer
    ''' event reaches this control afterwards.
    ''' </summary>
    Private Sub disposeFocus()
        _explorer_focus = Nothing
        _viewer_focus = Nothing
    End Sub

#End Region

#Region " control states / focus "

    ''' <summary>
    ''' Tracks the new viewer so that later clicks on it also move focus back to the explorer.
    ''' </summary>
    Private Sub _explorer_focus__SelectedViewerChanged(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs) Handles _explorer_focus._SelectedViewerChanged
        _viewer_focus = e.Viewer
        focusExplorer()
    End Sub

    Private Sub _viewer_focus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer_focus.Click
        focusExplorer()
    End Sub

    ''' <summary>
    ''' Drops the reference to a disposed viewer, which also removes the handlers attached to it.
    ''' </summary>
    Private Sub _viewer_focus_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer_focus.Disposed
        _viewer_focus = Nothing
    End Sub

    ''' <summary>
    ''' The one gate used by both the selection change and the viewer click; when focusing is not
    ''' allowed, neither of them moves focus.
    ''' </summary>
    Private Sub focusExplorer()
        If Not FocusingAllowed Then Exit Sub
        Me.Focus()
    End Sub

    Public Property FocusingAllowed() As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.FocusingAllowed
        Get
            Return _focusingAllowed
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the current value again returns at once. Only a change to True focuses
            ' immediately; a change to False just stops future focusing.
            If _focusingAllowed = Value Then Exit Property
            _focusingAllowed = Value
            If Value Then Me.Focus()
        End Set
    End Property

#End Region

#Region " events explorer fonts "

    ''' <summary>
    ''' Copies the explorer's font onto each child part that exists, then onto every viewer. Only
    ''' the selected viewer is repainted at once.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerExplorer_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        If _TabPagesControl IsNot Nothing Then _TabPagesControl.Font = Me.Font
        If _ScalingX IsNot Nothing Then _ScalingX.Font = Me.Font
        If _ScalingY_Left IsNot Nothing Then _ScalingY_Left.Font = Me.Font
        If _ScrollBarX IsNot Nothing Then _ScrollBarX.Font = Me.Font
        If _ScrollBarY IsNot Nothing Then _ScrollBarY.Font = Me.Font
        If _ScalingY_Rght IsNot Nothing Then _ScalingY_Rght.Font = Me.Font
        If _TotalClip_Left IsNot Nothing Then _TotalClip_Left.Font = Me.Font
        If Viewers IsNot Nothing Then
            For Each viewer As Control In Viewers
                viewer.Font = Me.Font
                If viewer Is SelectedViewer Then viewer.Refresh()
            Next
        End If
    End Sub

#End Region

#Region " methods explorer history "

    ''' <summary>
    ''' Passes no target viewer, so an existing history viewer is looked up or a new one is created.
    ''' </summary>
    Public Overridable Function LoadHistory() As IPointStreamViewerOffline Implements IPointStreamViewerExplorer.LoadHistory
        Return reLoadHistorycore(Nothing, False)
    End Function

    ''' <summary>
    ''' Differs from LoadHistory only in passing True as the reLoad flag.
    ''' </summary>
    Public Overridable Function ReLoadHistory() As IPointStreamViewerOffline Implements IPointStreamViewerExplorer.ReLoadHistory
        Return reLoadHistorycore(Nothing, True)
    End Function

    ''' <summary>
    ''' Works from the selected viewer. A file viewer reloads its own file and the function returns
    ''' Nothing. For a stream mode, the history viewer is found in one of three ways: the selected
    ''' viewer itself (StreamOfflineHistoryOnline), the given target, or the first viewer whose
    ''' HistoryData.SourceOnlineControl is the selected viewer. If none is found, a new history
    ''' viewer is added and filled. Undefined throws; any other OpenMode returns Nothing.
    ''' </summary>
    Private Function reLoadHistorycore(ByVal targetViewer As IPointStreamViewerOffline, ByVal reLoad As Boolean) As IPointStreamViewerOffline
        Dim onlineViewer As IPointStreamViewerOffline = SelectedViewer
        ' Nothing to take history from, so the call fails rather than returning Nothing.
        If onlineViewer Is Nothing Then Throw New ExViewerSelectedNotFoundException
        Dim historyViewer As IPointStreamViewerOffline = Nothing
        Select Case onlineViewer.OpenMode
            Case OsiOpenMode.FileOffline
                ' historyViewer stays Nothing here, so both LoadHistory and ReLoadHistory return
                ' Nothing for file viewers.
                onlineViewer.LoadFileAsync(onlineViewer.FullFilename)
            Case OsiOpenMode.StreamOfflineHistoryOnline,
                    OsiOpenMode.StreamOfflineHistoryOffline,
                    OsiOpenMode.StreamOnlineHistoryOnline,
                    OsiOpenMode.StreamOnlineHistoryOffline
                 ' The outer Case already limits OpenMode to these four stream modes; this inner
                 ' Select only decides where the history viewer comes from.
                 Select Case onlineViewer.OpenMode
                     Case OsiOpenMode.StreamOfflineHistoryOnline
                         historyViewer = onlineViewer
                     Case OsiOpenMode.StreamOfflineHistoryOffline,
                             OsiOpenMode.StreamOnlineHistoryOnline,
                             OsiOpenMode.StreamOnlineHistoryOffline
                         If targetViewer IsNot Nothing Then
                             historyViewer = targetViewer
                         Else
                             ' The first match ends the search, so if several viewers hold history
                             ' from the same source, the earliest in Viewers is reused.
                             For Each onlineViewerTemp As IPointStreamViewerOffline In Me.Viewers
                                 If onlineViewerTemp.HistoryData IsNot Nothing Then
                                     If onlineViewerTemp.HistoryData.SourceOnlineControl Is onlineViewer Then
                                         historyViewer = onlineViewerTemp
                                         Exit For
                                     End If
                                 End If
                             Next
                         End If
                 End Select
                 If historyViewer Is Nothing Then
                    ' Runs before any viewer is added, so the support check comes before any
                    ' change to the explorer's viewer set.
                    onlineViewer.CheckHistorySupport()
                     historyViewer = Me.AddViewer(onlineViewer.CreateHistoryViewer, "", "")
                     ' Raised before CopyHistory, so subscribers receive the new viewer before the
                     ' history data has been copied into it.
                     OnViewerCreated(New PointStreamViewerOfflineEventArgs(historyViewer))
                     ' The viewer that CopyHistory returns replaces the added one as the result of
                     ' this function.
                     historyViewer = onlineViewer.CopyHistory(historyViewer)
                 Else
                     ' An existing history viewer is brought to the front and refreshed rather
                     ' than being created a second time.
                     Me.SelectViewer(historyViewer)
                     historyViewer.RefreshHistory()
                 End If
                If historyViewer IsNot Nothing Then historyViewer.Refresh()
            Case OsiOpenMode.Undefined : Throw New NotImplementedException
        End Select
        Return historyViewer
    End Function

#End Region

#Region " Control Localization "

    ''' <summary>
    ''' Each text starts as an English default, and that default is also passed as the fallback to
    ''' Language.Get, so any key without a translation keeps its English text. When Language is
    ''' Nothing, all texts stay English. The § sign marks a line break and is replaced in both the
    ''' default and the translated tooltip, so the default scrollbar tip shows as two lines.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerExplorer__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        _msgLoading = "Loading"
        _msgSaved = "Saved"
        _msgStartDate = "Start"
        _msgStopDate = "Stop"
        _msgSamples = "Samples"
        _msgChannel = "Channel"
        _msgChannels = "Channels"
        _msgSymbol = "Symbol"
        _msgNoComment = "No comment"
        _msgAddComment = "Add comment"
        _msgContinue = "Continue"
        _msgCancel = "Cancel"
        _msgDontShowAgain = "Don't show again"

        Dim msgRangeXshiftShadow_start As String = "Start"
        Dim msgRangeXshiftShadow_now As String = "Now"
        Dim msgRangeXshiftShadow_start_OnMouseOverText_Down As String = "Go to the start point"
        Dim msgRangeXshiftShadow_now_OnMouseOverText_Down As String = "Go to now"
        Dim msgScrollBarHistory_OnMouseOverText_Down As String = "Scroll to the left to view older values§Scroll to the far right to see the current values".Replace("§", ControlChars.NewLine)

        If Language IsNot Nothing Then
            _msgLoading = Language.Get(Translate.Loading, _msgLoading)
            _msgSaved = Language.Get(Translate.Saved, _msgSaved)
            _msgStartDate = Language.Get(Translate.DateStart, _msgStartDate)
            _msgStopDate = Language.Get(Translate.DateStop, _msgStopDate)
            _msgSamples = Language.Get(Translate.Samples, _msgSamples)
            _msgChannel = Language.Get(Translate.Channel, _msgChannel)
            _msgChannels = Language.Get(Translate.Channels, _msgChannels)
            _msgSymbol = Language.Get(Translate.Symbol, _msgSymbol)
            _msgNoComment = Language.Get(Translate.NoCommentApplicable, _msgNoComment)
            _msgAddComment = Language.Get(Translate.AddComment, _msgAddComment)
            _msgContinue = Language.Get(Translate.Continue, _msgContinue)
            _msgCancel = Language.Get(Translate.Cancel, _msgCancel)
            _msgDontShowAgain = Language.Get(Translate.DontShowAgain, _msgDontShowAgain)

            msgRangeXshiftShadow_start = Language.Get(Translate.DaldatorPointStreamTrendViewerExplorer_RangeXshiftShadow_start, msgRangeXshiftShadow_start)
            msgRangeXshiftShadow_now = Language.Get(Translate.DaldatorPointStreamTrendViewerExplorer_RangeXshiftShadow_now, msgRangeXshiftShadow_now)
            msgRangeXshiftShadow_start_OnMouseOverText_Down = Language.Get(Translate.DaldatorPointStreamTrendViewerExplorer_RangeXshiftShadow_start_OnMouseOverText_Down, msgRangeXshiftShadow_start_OnMouseOverText_Down)
            msgRangeXshiftShadow_now_OnMouseOverText_Down = Language.Get(Translate.DaldatorPointStreamTrendViewerExplorer_RangeXshiftShadow_now_OnMouseOverText_Down, msgRangeXshiftShadow_now_OnMouseOverText_Down)
            msgScrollBarHistory_OnMouseOverText_Down = Language.Get(Translate.DaldatorPointStreamTrendViewerExplorer_ScrollBarHistory_OnMouseOverText_Down, msgScrollBarHistory_OnMouseOverText_Down).Replace("§", ControlChars.NewLine)
        End If

        ' Shortcut hints are appended after translation, so they appear in every language. Every
        ' run rebuilds both fields from scratch first, so the suffix never builds up over repeated
        ' changes.
        _msgContinue += ControlChars.NewLine & "(Ctrl+Enter)"
        _msgCancel += ControlChars.NewLine & "(Esc)"

        ' Each scale receives the language from the event args and is repainted at once so that
        ' its labels change.
        _ScalingX.SetLanguage(e.Language)
        _ScalingY_Left.SetLanguage(e.Language)
        _ScalingY_Rght.SetLanguage(e.Language)
        _ScalingX.Refresh()
        _ScalingY_Left.Refresh()
        _ScalingY_Rght.Refresh()

        _TabPagesControl.SetLanguage(e.Language)
        ' Viewers is read as IPointStreamViewerOffline here, so each viewer gets the language
        ' through its own SetLanguage.
        For Each Viewer As IPointStreamViewerOffline In Me.Viewers
            Viewer.SetLanguage(e.Language)
        Next
        OsiChannelSelector_Left.Refresh()
        OsiChannelSelector_Right.Refresh()

        _Button_RangeXshiftShadow_now.Text = msgRangeXshiftShadow_now
        _Button_RangeXshiftShadow_start.Text = msgRangeXshiftShadow_start
        _ScrollBarHistory.SetLanguage(e.Language)

        ' Hides any tooltip that is showing, so old text does not stay on screen while the tips
        ' are replaced.
        _ToolTip.Hide(Me)
        _ToolTip.SetToolTip(_Button_RangeXshiftShadow_start, msgRangeXshiftShadow_start_OnMouseOverText_Down)
        _ToolTip.SetToolTip(_Button_RangeXshiftShadow_now, msgRangeXshiftShadow_now_OnMouseOverText_Down)
        _ToolTip.SetToolTip(_ScrollBarHistory, msgScrollBarHistory_OnMouseOverText_Down)
    End Sub

    ''' <summary>
    ''' Raises the event even when the language object has not changed, which forces every text to
    ''' be rebuilt from the current Language.
    ''' </summary>
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
        OnLanguageChanged(New LanguageChangedEventArgs(Language))
    End Sub

    Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
        ' Setting the same instance again raises nothing; any different value, Nothing included,
        ' is stored and announced.
        If _language Is value Then Exit Sub
        _language = value
        OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub

    Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
#End Region

#Region " events in extern class viewer file "

    Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
        Get
            Return _language
        End Get
    End Property

#End Region

#Region " methods explorer file "

    ''' <summary>
    ''' Same as the overload below, with no tab page settings.
    ''' </summary>
    Public Overridable Function LoadFileArrayAsync(ByVal fileArray() As String) As IPointStreamViewerOffline() Implements IPointStreamViewerExplorer.LoadFileArrayAsync
        Return LoadFileArrayAsync(fileArray, Nothing)
    End Function

    ''' <summary>
    ''' Each file gets its own viewer, titled with the file name and with the full path and file
    ''' size on its second line. Loading is only started, so the viewers returned, in the same order
    ''' as fileArray, may still be loading. A Nothing or empty array throws before any viewer is
    ''' added.
    ''' </summary>
    Public Overridable Function LoadFileArrayAsync(ByVal fileArray() As String, ByVal tabpageSettings As OsiTabpageSettings) As IPointStreamViewerOffline() Implements IPointStreamViewerExplorer.LoadFileArrayAsync
        If fileArray Is Nothing OrElse fileArray.Length = 0 Then Throw New ExNullParamException("fileArray")
        Dim viewerList As New List(Of IPointStreamViewerOffline)
        Dim newViewer As IPointStreamViewerOffline
        For Each filename As String In fileArray
            newViewer = AddViewer(System.IO.Path.GetFileName(filename), filename & ControlChars.NewLine & Basics.GetFileSize(filename))
            newViewer.LoadFileAsync(filename, tabpageSettings)
            viewerList.Add(newViewer)
        Next
        Return viewerList.ToArray
    End Function

#End Region

#Region " events explorer file "

    ''' <summary>
    ''' Passes the same args object on, so a Cancel set by a subscriber can be seen by whoever
    ''' raised the viewer event.
    ''' </summary>
    Protected Overridable Sub OnViewerLoadBegin(ByVal sender As Object, ByVal e As PointStreamViewerOfflineCancelEventArgs)
        RaiseEvent _ViewerLoadBegin(Me, e)
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerLoadEnd(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs)
        ' The incoming args are discarded; new ones are built from the sender, which is assumed to
        ' be the viewer.
        RaiseEvent _ViewerLoadEnd(Me, New PointStreamViewerOfflineEventArgs(sender))
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerSaveBegin(ByVal sender As Object, ByVal e As PointStreamViewerOfflineSaveBeginEventArgs)
        RaiseEvent _ViewerSaveBegin(Me, e)
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerSaveEnd(ByVal sender As Object, ByVal e As PointStreamViewerOfflineSaveEndEventArgs)
        RaiseEvent _ViewerSaveEnd(Me, e)
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerStreamHeaderLoaded(ByVal sender As Object, ByVal e As PointStreamViewerHeaderLoadedEventArgs)
        RaiseEvent _ViewerStreamHeaderLoaded(Me, e)
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerDisposing(ByVal sender As Object, ByVal e As PointStreamViewerOfflineCancelEventArgs)
        RaiseEvent _ViewerDisposing(Me, e)
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerOpened(ByVal sender As Object, ByVal e As System.EventArgs)
        ' As with load end, the viewer that raised the event becomes the Viewer of new args.
        RaiseEvent _ViewerOpened(Me, New PointStreamViewerOfflineEventArgs(sender))
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _ViewerClosed(Me, New PointStreamViewerOfflineEventArgs(sender))
    End Sub


#End Region

#Region " events explorer file "

    Protected Overridable Sub OnViewerChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _ViewerChannelsCreated(Me, New PointStreamViewerOfflineEventArgs(sender))
    End Sub


#End Region

#Region " template logos "

    ''' <summary>
    ''' Wraps the resource in a new Bitmap and hands it to SetLogoTemplate; the template is released
    ''' in disposeLogoTemplate.
    ''' </summary>
    Private Sub ctrLogoTemplate()
        SetLogoTemplate(New Bitmap(My.Resources.logobelrilor))
    End Sub

    Private Sub disposeLogoTemplate()
        BitmapEx.Delete(_LogoTemplate)
    End Sub

    ''' <summary>
    ''' Cancels a viewer's logo disposal when that logo is the explorer's template, so closing one
    ''' viewer cannot delete the template bitmap.
    ''' </summary>
    Private Sub OnViewer__LogoDisposing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        e.Cancel = CType(sender, IPointStreamViewerOffline).Logo Is LogoTemplate
    End Sub

    ''' <summary>
    ''' Only replaces the reference; the previous bitmap is neither copied nor deleted here.
    ''' </summary>
    Public Sub SetLogoTemplate(ByVal value As Bitmap) Implements INTERFACEs.IPointStreamViewerExplorer.SetLogoTemplate
        _LogoTemplate = value
    End Sub

    Public ReadOnly Property LogoTemplate() As Bitmap Implements INTERFACEs.IPointStreamViewerExplorer.LogoTemplate
        Get
            Return _LogoTemplate
        End Get
    End Property

#End Region

#Region " empty event paint explorer "

    Private Sub DaldatorPointStreamTrendViewerExplorer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

#End Region

#Region " clip timer events "

#Region " events viewer control "

    ''' <summary>
    ''' Enabled and visible states are worked out again on every repaint of the viewer control.
    ''' </summary>
    Private Sub _ViewerControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _ViewerControl.Paint
        SetState_controlsEnabled()
        SetState_controlsVisible()
    End Sub

#End Region

    Protected Overridable Sub OnViewerPauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _ViewerPauseChanged(Me, New PointStreamViewerOfflineEventArgs(sender))
    End Sub


#End Region

#Region " events history panel "

    ''' <summary>
    ''' Focus goes to the scrollbar after the jump, so keyboard scrolling continues from the newest
    ''' values.
    ''' </summary>
    Private Sub _Button_RangeXshiftShadow_now_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Button_RangeXshiftShadow_now.Click
        _ScrollBarHistory.ShowNow()
        _ScrollBarHistory.Focus()
    End Sub

    ''' <summary>
    ''' Same as the now button, but jumps to the oldest values.
    ''' </summary>
    Private Sub _Button_RangeXshiftShadow_start_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Button_RangeXshiftShadow_start.Click
        _ScrollBarHistory.ShowStart()
        _ScrollBarHistory.Focus()
    End Sub

    Private Sub _RangeXshiftShadow_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ScrollBarHistory.EnabledChanged
    End Sub

    ''' <summary>
    ''' The panel is hidden when there is no history scrollbar or when that scrollbar does not show
    ''' history.
    ''' </summary>
    Private Sub setStateRangeXshiftShadow_Visible()
        _Panel_RangeXshiftShadow.Visible = _ScrollBarHistory IsNot Nothing AndAlso _ScrollBarHistory.HistoryVisible
    End Sub

    ''' <summary>
    ''' One handler for tab switches, both jump buttons, viewer repaints and scrollbar moves, so the
    ''' panel controls are updated after each of these.
    ''' </summary>
    Private Sub _RangeXshiftShadow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TabPagesControl._SelectedTabPageChanged,
                                                                                                             _Button_RangeXshiftShadow_now.Click,
                                                                                                             _Button_RangeXshiftShadow_start.Click,
                                                                                                             _ViewerControl.Paint,
                                                                                                             _ScrollBarHistory.ValueChanged
        setStateRangeXshiftShadow_Controls()
    End Sub

#End Region

End Class
