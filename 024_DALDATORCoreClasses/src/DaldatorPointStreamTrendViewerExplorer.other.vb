' Hosts a set of offline point-stream viewers, one per tab page, and keeps the shared scaling,
' scroll bar, channel selector and history controls bound to whichever viewer is selected.
' Selection can start from either side. SelectViewer changes the selected viewer and moves the tab
' strip to match, and a tab change calls SelectViewer back through SetStateSelectedViewer. A
' timer, switched on by viewer load, save, open and pause events, rewrites each tab's text and
' image with progress and stops once no viewer is loading or saving. Comment text travels between
' the selected viewer and the draw list's SerializationInfo through the _LoadFromCommentStream and
' _SaveToCommentStream events.
Imports System.Runtime.Serialization
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits UserControl
    Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer

    Public ReadOnly Property ScrollBarHistory() As DaldatorOsiScrollBarHistory
        Get
            Return _ScrollBarHistory
        End Get
    End Property


#Region "RangeXshiftShadow"

    ''' <summary>
    ''' Works out the enabled state of the range-shift panel and its start and now buttons from the
    ''' history scroll bar. Both buttons are forced off whenever history is off or there is no
    ''' history scroll bar. Each Enabled property is assigned only when its value actually changes.
    ''' </summary>
    Private Sub setStateRangeXshiftShadow_Controls()
        Dim rangeXshiftEnabled As Boolean
        Dim btnStart_enabled As Boolean
        Dim btnNow_enabled As Boolean

        If _ScrollBarHistory IsNot Nothing AndAlso _ScrollBarHistory.HistoryEnabled Then
            rangeXshiftEnabled = True
        Else
            rangeXshiftEnabled = False
        End If

        If rangeXshiftEnabled Then
            If _ScrollBarHistory.ShowStartEnabled Then
                btnStart_enabled = True
            Else
                btnStart_enabled = False
            End If
            If _ScrollBarHistory.ShowNowEnabled Then
                btnNow_enabled = True
            Else
                btnNow_enabled = False
            End If
        Else
            btnStart_enabled = False
            btnNow_enabled = False
        End If

        '---
        If rangeXshiftEnabled <> _Panel_RangeXshiftShadow.Enabled Then
            _Panel_RangeXshiftShadow.Enabled = rangeXshiftEnabled
        End If
        If btnStart_enabled <> _Button_RangeXshiftShadow_start.Enabled Then
            _Button_RangeXshiftShadow_start.Enabled = btnStart_enabled
        End If
        If btnNow_enabled <> _Button_RangeXshiftShadow_now.Enabled Then
            _Button_RangeXshiftShadow_now.Enabled = btnNow_enabled
        End If
    End Sub

    Private Sub setStateRangeXshiftShadow_Enabled()
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the file with no tab page settings by delegating to the two-argument overload.
    ''' </summary>
    Public Overridable Function ReLoadFileAsync(ByVal fullFilename As String) As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.ReLoadFileAsync
        Return ReLoadFileAsync(fullFilename, Nothing)
    End Function

    ''' <summary>
    ''' Reuses the viewer that already shows this file: it is selected and told to load the file
    ''' again. Only when no viewer matches is a new one created through LoadFileArrayAsync, and the
    ''' first entry of the returned array is used. Either way, the returned viewer is the one now
    ''' holding the file.
    ''' </summary>
    Public Overridable Function ReLoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As OsiTabpageSettings) As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.ReLoadFileAsync

        Dim viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline = findOfflineViewer(fullFilename)
        If viewer Is Nothing Then
            viewer = LoadFileArrayAsync(New String() {fullFilename}, tabpageSettings)(0)
        Else
            SelectViewer(viewer)
            viewer.LoadFileAsync(fullFilename, tabpageSettings)
        End If

        Return viewer
    End Function

    Private Function findOfflineViewer(ByVal viewerFullFilename As String) As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline
        ' Compares file names after ToLower, so "C:\A.dat" and "c:\a.dat" count as the same file.
        ' Viewers without a file name are skipped. Nothing comes back when no viewer matches.
        For Each viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline In Viewers
            If Not String.IsNullOrEmpty(viewer.FullFilename) AndAlso viewer.FullFilename.ToLower = viewerFullFilename.ToLower Then
                Return viewer
            End If
        Next
        Return Nothing
    End Function

    Private Function getViewerTabPage(ByVal viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline) As DaldatorTabPage
        If viewer Is Nothing Then Return Nothing
        ' Each viewer is expected to be a Control whose Tag holds its tab page. DirectCast throws
        ' if either cast does not fit.
        Return DirectCast(DirectCast(viewer, Control).Tag, DaldatorTabPage)
    End Function

    Public Overrides Sub Refresh()

        ' Throttles repaints for a viewer that has a positive RefreshInterval. While the interval
        ' is unchanged and the next allowed time has not been reached, the whole refresh is
        ' skipped. For example, with 500 ms a call at t=0 sets the next allowed time to t=500, and
        ' a call at t=200 returns at once.
        If SelectedViewer IsNot Nothing AndAlso SelectedViewer.RefreshInterval > 0 Then
            If _refreshInterval = SelectedViewer.RefreshInterval AndAlso DateTime.Now < _refreshDate Then
                Exit Sub
            End If
            _refreshInterval = SelectedViewer.RefreshInterval ' update the refresh interval in ms
            _refreshDate = DateTime.Now.AddMilliseconds(_refreshInterval)
            Refresh()
        End If

        MyBase.Refresh()
    End Sub
    Public Sub SelectViewer(ByVal value As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline) Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.SelectViewer
        ' Reselecting the current viewer does nothing and raises no events.
        If _selectedViewer Is value Then Exit Sub 'Viewer ist bereits selektiert.


        Try
            ' SelectingViewer reports True while this flag is set. The Finally block clears it on
            ' every exit path, including a cancelled change.
            _SelectingViewerFlag = True

            'Selektierten Viewer will ändern.
            If OnSelectedViewerChanging(New DALDATOR.Core.EventArgs.PointStreamSelectedViewerChangingEventArgs(SelectedViewer, value)) Then
                'Viewer wird nicht geändert.
                Exit Sub
            End If
            'Selektierter Viewer wird geändert.

            '---
            'new selected viewer
            _selectedViewer = value
            ' The same viewer is stored both as the selection and as the viewer control.
            _ViewerControl = value

            '---
            'Andere viewers "verstecken"
            For Each tabpage As DaldatorTabPage In _TabPagesControl
                ' Only the new viewer's control stays visible. The others are hidden, but their
                ' tab pages are not removed.
                If tabpage.Control IsNot Nothing Then tabpage.Control.Visible = (tabpage.Control Is value)
            Next

            ' SetState runs before the tab strip is synchronised, so the scaling and scroll bar
            ' controls are already bound to the new viewer.
            SetState()

            '---
            'Tabpage ebenfalls setzen.
            Dim viewerTabPage As DaldatorTabPage = getViewerTabPage(SelectedViewer)
            ' The tab change handlers are detached while SelectedTabPage is set. Otherwise
            ' _TabPagesControl__SelectedTabPageChanged would call SelectViewer again while this
            ' selection is still in progress.
            If viewerTabPage IsNot Nothing AndAlso _TabPagesControl.SelectedTabPage IsNot viewerTabPage Then
                'unregister events
                RemoveHandler _TabPagesControl._SelectedTabPageChanged, AddressOf _TabPagesControl__SelectedTabPageChanged
                RemoveHandler _TabPagesControl._SelectingTabPage, AddressOf _TabPagesControl__SelectingTabPage

                _TabPagesControl.SelectedTabPage = viewerTabPage

                'register events
                AddHandler _TabPagesControl._SelectedTabPageChanged, AddressOf _TabPagesControl__SelectedTabPageChanged
                AddHandler _TabPagesControl._SelectingTabPage, AddressOf _TabPagesControl__SelectingTabPage
            End If

        Finally
            _SelectingViewerFlag = False
        End Try

        ' Raised after the Finally block and only when the change was not cancelled. A cancel
        ' leaves through Exit Sub inside the Try block, so this line is never reached.
        OnSelectedViewerChanged(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs(value))

    End Sub
    Protected Overridable Sub OnSelectedViewerChanged(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs)
        RaiseEvent _SelectedViewerChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Returns the Cancel flag that any handler of _SelectedViewerChanging may have set. True stops
    ''' SelectViewer before anything changes.
    ''' </summary>
    Protected Overridable Function OnSelectedViewerChanging(ByVal e As DALDATOR.Core.EventArgs.PointStreamSelectedViewerChangingEventArgs) As Boolean
        RaiseEvent _SelectedViewerChanging(Me, e)
        Return e.Cancel
    End Function

    Public ReadOnly Property SelectedViewer() As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.SelectedViewer
        Get
            Return _selectedViewer
        End Get
    End Property
    Public ReadOnly Property SelectingViewer() As Boolean Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.SelectingViewer
        Get
            Return _SelectingViewerFlag
        End Get
    End Property

    ''' <summary>
    ''' Order matters: visibility first, then enabled state, then binding the controls to the
    ''' selected viewer.
    ''' </summary>
    Private Sub SetState()
        SetState_controlsVisible()
        SetState_controlsEnabled()
        SetState_SelectedViewer()
    End Sub
    Private Sub SetState_controlsVisible()

        ' Every side control is shown only while a viewer is selected, so an empty explorer shows
        ' no scales, scroll bars or channel selectors.
        Dim visible As Boolean = SelectedViewer IsNot Nothing

        'Left
        _ScalingX.Visible = visible
        _ScalingY_Left.Visible = visible
        _ScrollBarX.Visible = visible
        _ScrollBarY.Visible = visible
        _TotalClip_Left.Visible = visible
        _TotalClip_Unique.Visible = visible
        _TabPagesControl.Visible = visible
        Me.OsiChannelSelector_Left.Visible = visible

        'Right
        _ScalingY_Rght.Visible = visible
        Me.OsiChannelSelector_Right.Visible = visible

        setStateRangeXshiftShadow_Visible()

        _PictureBox_right_top_cc.Visible = visible
        _PictureBox_left_top_cc.Visible = visible
    End Sub
    ''' <summary>
    ''' Has no effect without a selected viewer. The controls then keep their last enabled state,
    ''' because SetState_controlsVisible has already hidden them.
    ''' </summary>
    Private Sub SetState_controlsEnabled()
        Dim viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline = SelectedViewer
        If viewer Is Nothing Then Exit Sub

        ' A scroll bar is usable only while its axis is zoomed, because an unzoomed range leaves
        ' nothing to scroll.
        _ScrollBarX.Enabled = viewer.RangeXzoomed
        _ScrollBarY.Enabled = viewer.RangeYzoomed

        Dim b As Boolean

        'Right
        b = (viewer.OsiChannelCount(UniqueState.Unique) > 0)
        _ScalingY_Rght.Enabled = b
        Me.OsiChannelSelector_Right.Enabled = b

        'Left
        b = (viewer.OsiChannelCount(UniqueState.Normal) > 0)
        _ScalingY_Left.Enabled = b
        Me.OsiChannelSelector_Left.Enabled = b

        viewer = Nothing
    End Sub
    Private Sub SetState_SelectedViewer()
        Dim viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline

        ' During closing, every control is bound to Nothing instead of the still-selected viewer,
        ' which detaches the controls from it.
        If IsClosing Then
            viewer = Nothing
        Else
            viewer = SelectedViewer
        End If

        'Left
        Me._ScalingX.SetOsiControl(viewer, UniqueState.All)
        _ScalingX.Refresh()
        _ScrollBarX.SetZoomControl(viewer)
        _ScrollBarX.Refresh()
        _ScrollBarY.SetZoomControl(viewer)
        _ScrollBarY.Refresh()
        ' The small scroll step is a tenth of the scroll range. For example, Minimum 0 and Maximum
        ' 1000 give 100. CInt rounds halves to even, so a range of 25 gives 2.5, which becomes 2.
        _ScrollBarX.SmallChange = CInt(Math.Abs(_ScrollBarX.Maximum - _ScrollBarX.Minimum) / 10)
        _ScrollBarY.SmallChange = CInt(Math.Abs(_ScrollBarY.Maximum - _ScrollBarY.Minimum) / 10)

        Me.OsiChannelSelector_Left.SetOsiControl(viewer, UniqueState.Normal)

        'Right
        Me.OsiChannelSelector_Right.SetOsiControl(viewer, UniqueState.Unique)
        _ScalingY_Rght.SetOsiControl(viewer, UniqueState.Unique)
        _ScalingY_Rght.Refresh()

        'Left
        _ScalingY_Left.SetOsiControl(viewer, UniqueState.Normal)
        _ScalingY_Left.Refresh()

        _ScrollBarHistory.SetOsiControl(viewer)
        viewer = Nothing
    End Sub

    ''' <summary>
    ''' Loads the three tab state images from the resources. disposeImages releases the same three
    ''' fields.
    ''' </summary>
    Private Sub ctrImages()
        _setState_pauseImage = My.Resources.Pause_gif_16
        _setState_saveImage = My.Resources.Save_16
        _setState_loadImage = My.Resources.Load_16
    End Sub
    Private Sub disposeImages()
        BitmapEx.Delete(_setState_pauseImage)
        BitmapEx.Delete(_setState_saveImage)
        BitmapEx.Delete(_setState_loadImage)
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer___ViewerLoadBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) Handles Me._ViewerLoadBegin
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerLoadEnd(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Handles Me._ViewerLoadEnd
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerOpened(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Handles Me._ViewerOpened
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerPauseChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Handles Me._ViewerPauseChanged
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerSaveBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) Handles Me._ViewerSaveBegin
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerSaveEnd(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveEndEventArgs) Handles Me._ViewerSaveEnd
        EnableTimer()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__ViewerStreamHeaderLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerHeaderLoadedEventArgs) Handles Me._ViewerStreamHeaderLoaded
        EnableTimer()
    End Sub


    ''' <summary>
    ''' Viewer events can arrive on worker threads, so the call is marshalled to the UI thread
    ''' before the timer is touched. A failed Invoke is passed to Basics.HandleException and not
    ''' rethrown.
    ''' </summary>
    Private Sub EnableTimer()
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Threading.ThreadStart(AddressOf EnableTimer))
            Catch ex As Exception
                Basics.HandleException(Me, ex)
            End Try
        Else
            _Timer_Text.Enabled = True
        End If
    End Sub

    Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer_Text.Tick
        ' The timer keeps ticking only while SetState_Tabpage reports that some viewer is still
        ' loading or saving. A viewer that is only paused does not keep it running.
        _Timer_Text.Enabled = SetState_Tabpage()
    End Sub

    ''' <summary>
    ''' Updates every viewer's tab page display and returns True if at least one viewer is loading
    ''' or saving. A viewer without OpenData gets Nothing as its tab page settings.
    ''' </summary>
    Private Function SetState_Tabpage() As Boolean
        If Viewers Is Nothing Then Return False

        Dim isWorking As Boolean = False
        For Each viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline In Viewers
            If viewer Is Nothing Then Continue For

            Dim od As OsiOpenData = viewer.OpenData
            Dim ts As OsiTabpageSettings = Nothing

            If od Is Nothing Then
                viewer.SetStateTabpage(Nothing, False)
            Else
                ts = od.TabpageSettings
                If ts IsNot Nothing Then
                    ' Loading is counted only when the viewer is open and its settings support a
                    ' backup. Saving or pause count on their own. A viewer in none of these states
                    ' falls into the restore branch.
                    If (viewer.IsOpen AndAlso ts.BackupSupported AndAlso viewer.IsLoading) OrElse viewer.IsSaving OrElse viewer.Paused Then
                        ' The backup is taken only once, before the first overwrite. This keeps
                        ' the tab's original text and image and not an earlier progress text.
                        If Not ts.BackupAvailable AndAlso ts.BackupSupported Then
                            ts.Backup()
                        End If

                        If viewer.IsLoading OrElse viewer.IsSaving Then
                            ' Without progress data the percentage shows 0. For example, a load at
                            ' 40% of "C:\data\run.dat" shows "40%", then _msgLoading, then
                            ' "run.dat".
                            Dim percentage As Integer = If(viewer.ProgressData Is Nothing, 0, viewer.ProgressData.Percentage)
                            If viewer.IsSaving Then
                                ts.Text = String.Format("{0}% {1} {2}", percentage, _msgSaved, IO.Path.GetFileName(viewer.SavingFullFilename))
                                ts.Image = _setState_saveImage
                            ElseIf viewer.IsLoading Then
                                ts.Text = String.Format("{0}% {1} {2}", percentage, _msgLoading, IO.Path.GetFileName(viewer.FullFilename))
                                ts.Image = _setState_loadImage
                            End If
                            isWorking = True
                        ElseIf viewer.Paused Then
                            ' A paused viewer that is not loading or saving gets only the pause
                            ' image. Its text is left as it is and it does not count as working.
                            ts.Image = _setState_pauseImage
                        End If
                    Else
                        ' Once the viewer is idle again, the saved text and image are put back and
                        ' the backup is consumed.
                        If ts.BackupAvailable Then
                            ts.Restore()
                        End If
                    End If

                End If
                ' Every viewer that has OpenData gets its settings applied on each tick, whether
                ' or not they were changed.
                viewer.SetStateTabpage(ts, False)

            End If

            viewer = Nothing
        Next

        Return isWorking
    End Function

    ''' <summary>
    ''' These WithEvents fields follow the selected viewer's draw area and draw list. Assigning a
    ''' new value moves their Handles subscriptions to the new objects.
    ''' </summary>
    Private WithEvents _DrawAreaFile As DALDATOR.Core.INTERFACEs.IDrawAreaFile
    Private WithEvents _DrawList As DALDATOR.Core.INTERFACEs.IDrawList

    Private Sub Me__LoadSettingFromStream(ByVal sender As Object, ByVal info As SerializationInfo) Handles Me._LoadFromCommentStream
        Try
            ' A missing or unreadable "Explorer_CopyPrintClip_CommentText" entry clears the
            ' comment instead of failing the load. The key must match the one written by
            ' Me__SaveSettingToStream.
            SelectedViewer.SetCommentText(info.GetString("Explorer_CopyPrintClip_CommentText"))
        Catch ex As Exception
            SelectedViewer.SetCommentText(Nothing)
        End Try
    End Sub
    Private Sub Me__SaveSettingToStream(ByVal sender As Object, ByVal info As SerializationInfo) Handles Me._SaveToCommentStream
        info.AddValue("Explorer_CopyPrintClip_CommentText", SelectedViewer.CommentText)
    End Sub

    Private Sub DaldatorPointStreamTrendViewerExplorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Handles Me._SelectedViewerChanged
        _ScalingVisible_viewer = Me.SelectedViewer

        ' Clearing both fields first detaches the handlers from the previous viewer. They are
        ' bound again only when the new viewer implements IPointStreamViewerComment.
        _DrawAreaFile = Nothing
        _DrawList = Nothing
        If TypeOf SelectedViewer Is DALDATOR.Core.INTERFACEs.IPointStreamViewerComment Then
            _DrawAreaFile = SelectedViewer.DrawArea
            _DrawList = SelectedViewer.DrawArea.DrawList

        End If

    End Sub

    Private Sub _DrawAreaFile__DrawObjectLoadedFromStream(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.DrawObjectLoadEventArgs) Handles _DrawAreaFile._DrawObjectLoadedFromStream
        ' The draw list is read again from the selected viewer because loading may have replaced
        ' it. Its Info is then passed on through _LoadFromCommentStream, which
        ' Me__LoadSettingFromStream handles.
        _DrawList = SelectedViewer.DrawArea.DrawList

        If _DrawList Is Nothing OrElse _DrawList.Info Is Nothing Then Exit Sub

        OnLoadFromCommentStream(_DrawList.Info)

    End Sub
    Private Sub _DrawAreaFile__DrawObjectSavedToStream(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.DrawObjectSaveEventArgs) Handles _DrawAreaFile._DrawObjectSavedToStream
    End Sub
    Private Sub _DrawList__SaveToStream(ByVal sender As Object, ByVal info As SerializationInfo) Handles _DrawList._SaveToStream
        ' Without a draw list or its Info there is nowhere to write, so the comment is not saved.
        If _DrawList Is Nothing OrElse _DrawList.Info Is Nothing Then Exit Sub
        OnSaveToCommentStream(_DrawList.Info)

    End Sub

    Protected Overridable Sub OnLoadFromCommentStream(ByVal info As SerializationInfo)
        RaiseEvent _LoadFromCommentStream(Me, info)
    End Sub
    Protected Overridable Sub OnSaveToCommentStream(ByVal info As SerializationInfo)
        RaiseEvent _SaveToCommentStream(Me, info)
    End Sub


    ''' <summary>
    ''' Hides every viewer control while the tab changes. SelectViewer later makes only the chosen
    ''' viewer visible again.
    ''' </summary>
    Private Sub _TabPagesControl__SelectingTabPage(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TabPagesControl._SelectingTabPage

        For Each tabpage As DaldatorTabPage In _TabPagesControl
            If tabpage.Control IsNot Nothing Then tabpage.Control.Visible = False
        Next

    End Sub
    Private Sub _TabPagesControl__SelectedTabPageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TabPagesControl._SelectedTabPageChanged

        SetStateSelectedViewer()

        'Memory monitoring
        If MemoryEx.mApplication(ByteUnit.MB, 2, MidpointRounding.ToEven) > 250.0F Then
            MemoryEx.FlushMemory()
        End If

    End Sub
    ''' <summary>
    ''' An empty tab strip passes Nothing to SelectViewer. This clears the selection and, through
    ''' SetState, hides the side controls.
    ''' </summary>
    Private Sub SetStateSelectedViewer()
        Dim viewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline = Nothing

        If _TabPagesControl.SelectedTabPage IsNot Nothing Then
            viewer = DirectCast(_TabPagesControl.SelectedTabPage.Control, DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline)
        End If
        SelectViewer(viewer)
    End Sub
    Private Sub _TabPagesControl__TabPageAdded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.DaldatorTabPageEventArgs) Handles _TabPagesControl._TabPageAdded
        setStateViewers()
        SetState()
    End Sub
    Private Sub _TabPagesControl__TabPageRemoved(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.DaldatorTabPageEventArgs) Handles _TabPagesControl._TabPageRemoved
        ' The viewer list is updated before the removed viewer's control is released and before
        ' the state is recomputed. Listeners then learn of the removal through OnViewerRemoved.
        setStateViewers()
        releaseViewerControl(DirectCast(e.Control, DaldatorPointStreamTrendViewerOffline))
        SetState()
        OnViewerRemoved(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs(DirectCast(e.Control, DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline)))
    End Sub

    Private Sub _TabPagesControl__TabPageRemoving(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.DaldatorTabPageRemovingEventArgs) Handles _TabPagesControl._TabPageRemoving
        Dim viewer As DaldatorPointStreamTrendViewerOffline = DirectCast(e.TabPage.Control, DaldatorPointStreamTrendViewerOffline)
        If viewer Is Nothing Then Exit Sub

        ' Removal is cancelled when a _ViewerRemoving listener cancels, or when releasing the
        ' viewer control fails. Because of OrElse, the release is attempted only if no listener
        ' cancelled.
        e.Cancel = OnViewerRemoving(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs(DirectCast(e.Control, DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline))) OrElse Not releaseViewerControl(viewer)
    End Sub

End Class
