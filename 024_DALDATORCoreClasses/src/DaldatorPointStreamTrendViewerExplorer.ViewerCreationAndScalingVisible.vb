' Manages the explorer's offline trend viewers and the visibility of its scaling strips. Viewers
' are built either from an open mode or from the runtime type of a template, and ViewerCreated
' announces each one. Teardown goes through the Disposed handler, which unhooks the viewer's
' events, raises ViewerDisposed and closes the hosting tab page. The viewer collection is rebuilt
' from the tab pages on request. When auto visibility is on, the explorer watches its own
' selected-viewer changes and a viewer's channel creation, and shows only the Y-scale sides whose
' unique state has channels.
Imports DALDATOR.Core.EventArgs
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.ComponentModel
Imports System.Security.Permissions

Partial Public Class DaldatorPointStreamTrendViewerExplorer
  Inherits System.Windows.Forms.UserControl
  Implements INTERFACEs.IPointStreamViewerExplorer

#Region " CalibInfo "


#End Region

#Region " Viewers "

  ''' <summary>
  ''' Serves both the explorer's own Disposed event and each hosted viewer's Disposed event, which
  ''' is why it removes itself from the viewer's Disposed along with the other viewer handlers.
  ''' </summary>
  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    ' Only viewers need their events unhooked and ViewerDisposed raised; for the explorer itself
    ' this block is skipped.
    If TypeOf sender Is DaldatorPointStreamTrendViewerOffline Then

      ' get viewer control
      Dim viewer As INTERFACEs.IPointStreamViewerOffline = CType(sender, INTERFACEs.IPointStreamViewerOffline)

      ' detach events
      RemoveHandler CType(viewer, System.Windows.Forms.Control).Disposed, AddressOf Me_Disposed
      RemoveHandler viewer._LoadBegin, AddressOf OnViewerLoadBegin
      RemoveHandler viewer._LoadEnd, AddressOf OnViewerLoadEnd
      RemoveHandler viewer._SaveBegin, AddressOf OnViewerSaveBegin
      RemoveHandler viewer._SaveEnd, AddressOf OnViewerSaveEnd
      RemoveHandler viewer._StreamHeaderLoaded, AddressOf OnViewerStreamHeaderLoaded
      RemoveHandler viewer._Disposing, AddressOf OnViewerDisposing
      RemoveHandler CType(viewer, INTERFACEs.IOsiControl)._Opened, AddressOf OnViewerOpened
      RemoveHandler viewer._LogoDisposing, AddressOf OnViewer__LogoDisposing
      RemoveHandler viewer._ViewerRequired, AddressOf _Viewer__ViewerRequired
      RemoveHandler CType(viewer, INTERFACEs.IPause)._PauseChanged, AddressOf OnViewerPauseChanged
      RemoveHandler CType(viewer, INTERFACEs.IOsiControl)._ChannelsCreated, AddressOf OnViewerChannelsCreated
      RemoveHandler CType(viewer, INTERFACEs.IOsiControl)._Closed, AddressOf OnViewerClosed

      ' raise event
      OnViewerDisposed(New PointStreamViewerOfflineEventArgs(viewer))

      ' dispose viewer
      dispose__viewerDemo(sender)

    End If

    ' seek for tabpage
    For Each _TabPage As DaldatorTabPage In _TabPagesControl
      ' Closing the matching page ends the method, so the refresh and image disposal below run
      ' only when no tab page hosts the sender, as when the explorer itself is disposed.
      If _TabPage.Control Is sender Then
        ' close page
        _TabPage.Close()
        ' exit method
        Exit Sub
      End If
    Next

    ' have to current state to update selected viewer
    If Me._TabPagesControl.Count = 0 Then
      ' With no pages left, the selected-viewer state has to be refreshed here because no page
      ' close will do it.
      Me.SetStateSelectedViewer()
    End If

    ' dispose images
    If sender Is Me Then
      ' Logo template, images and focus resources belong to the explorer, so they are released
      ' only on its own disposal.
      Me.disposeLogoTemplate()
      Me.disposeImages()
      Me.disposeFocus()
    End If

  End Sub

  ''' <summary>
  ''' Returns True when there is nothing to release (no control, already disposed, explorer closed
  ''' or closing) or when Dispose really disposed the control. Returns False when the control
  ''' survives Dispose, and the tab page then keeps it.
  ''' </summary>
  Private Function releaseViewerControl(ByVal viewerControl As DaldatorPointStreamTrendViewerOffline) As Boolean

    ' test control
    If viewerControl Is Nothing Then Return True

    ' viewer already disposed
    If viewerControl.IsDisposed Then Return True

    ' seek for tabpage
    Dim _tabPage As DaldatorTabPage = Nothing
    ' The lookup runs before the closed and closing checks, so it is done even when the method
    ' then returns early.
    For Each tab As DaldatorTabPage In Me._TabPagesControl
      If tab.Control Is viewerControl Then
        _tabPage = tab
        Exit For
      End If
    Next

    ' state closed?
    If Me.IsClosed Then Return True

    ' state closing?
    If Me.IsClosing Then Return True

    ' dispose viewer control
    viewerControl.Dispose()

    ' viewer disposed?
    Dim flagResult As Boolean = Not viewerControl.IsDisposed

    ' loose control in tabpage
    If Not flagResult Then
      ' Clears the page's reference so the tab no longer holds a disposed control.
      _tabPage.Control = Nothing
    End If

    ' has viewer been successfully disposed?
    Return Not flagResult

  End Function

#End Region

#Region " Default tab page properties "

  Public Property DefaultTabpageTextEndColor As Color Implements INTERFACEs.IPointStreamViewerExplorer.DefaultTabpageTextEndColor
    <DebuggerNonUserCode()>
    Get
      Return _defaultTabpageTextEndColor
    End Get
    Set(ByVal value As Color)
      SetDefaultTabpageTextEndColor(value)
    End Set
  End Property

  ''' <summary>
  ''' Returns True only when the new color differs from the stored one; the property setter ignores
  ''' this result.
  ''' </summary>
  Public Function SetDefaultTabpageTextEndColor(ByVal value As Color) As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.SetDefaultTabpageTextEndColor
    Dim flagResult As Boolean = (_defaultTabpageTextEndColor <> value)
    _defaultTabpageTextEndColor = value
    Return flagResult
  End Function

  Public Property DefaultTabpageTextStartColor As Color Implements INTERFACEs.IPointStreamViewerExplorer.DefaultTabpageTextStartColor
    <DebuggerNonUserCode()>
    Get
      Return _defaultTabpageTextStartColor
    End Get
    Set(ByVal value As Color)
      SetDefaultTabpageTextStartColor(value)
    End Set
  End Property

  ''' <summary>
  ''' Same change-reporting rule as the end color: True only when the value changed.
  ''' </summary>
  Public Function SetDefaultTabpageTextStartColor(ByVal value As Color) As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.SetDefaultTabpageTextStartColor
    Dim flagResult As Boolean = (_defaultTabpageTextStartColor <> value)
    _defaultTabpageTextStartColor = value
    Return flagResult
  End Function

#End Region

#Region " Viewer template "

  ''' <summary>
  ''' The template is only used for its runtime type; createViewercore builds new instances of that
  ''' type and never hands out the template itself.
  ''' </summary>
  Public Sub SetViewerTemplate(ByVal value As INTERFACEs.ITrendControl) Implements INTERFACEs.IPointStreamViewerExplorer.SetViewerTemplate
    Me._ViewerTemplate = value
  End Sub

  Public ReadOnly Property ViewerTemplate() As INTERFACEs.ITrendControl Implements INTERFACEs.IPointStreamViewerExplorer.ViewerTemplate
    <DebuggerNonUserCode()>
    Get
      Return _ViewerTemplate
    End Get
  End Property

#End Region

#Region "Create viewer "

  ''' <summary>
  ''' Default mode gives a Comment viewer, unless a template type takes over.
  ''' </summary>
  Public Overridable Function CreateViewer() As INTERFACEs.ITrendControl Implements INTERFACEs.IPointStreamViewerExplorer.CreateViewer

    ' create default offline viewer
    Return Me.createViewercore(Enums.OsiOpenMode.Default)

  End Function

  ''' <summary>
  ''' Picks the viewer type, constructs it, and raises ViewerCreated only when an instance was
  ''' obtained.
  ''' </summary>
  Private Function createViewercore(ByVal mode As Enums.OsiOpenMode) As INTERFACEs.ITrendControl

    Dim result As INTERFACEs.ITrendControl = Nothing

    Try

      ' Without a template the mode alone decides the concrete viewer class.
      If Me.ViewerTemplate Is Nothing Then

        Select Case mode
          Case Enums.OsiOpenMode.Demo : result = New DaldatorPointStreamTrendViewerDemo()
          Case Enums.OsiOpenMode.Online : result = New DaldatorPointStreamTrendViewerOnline()
          ' Default and Offline both produce the same Comment viewer.
          Case Enums.OsiOpenMode.Default, Enums.OsiOpenMode.Offline : result = New DaldatorPointStreamTrendViewerComment()
          Case Enums.OsiOpenMode.History
            ' History viewers depend on an existing online viewer, so this path refuses them.
            Throw New InvalidOperationException("History can be created only from existing online viewer. See IOsiControl.CreateHistoryViewer() function.")
          Case Else
            Throw New NotImplementedException()
        End Select

      Else

        ' With a template the mode is ignored; Activator needs a public parameterless constructor,
        ' and the new viewer starts from that constructor's state, not from the template's
        ' settings.
        result = CType(Activator.CreateInstance(ViewerTemplate.GetType()), INTERFACEs.ITrendControl)

      End If

    Finally

      ' The Finally also runs when a Throw above fires; result is still Nothing then, so no
      ' creation event is raised for a failed attempt.
      If result IsNot Nothing Then

        ' raise event
        Me.OnViewerCreated(New EventArgs.PointStreamViewerOfflineEventArgs(CType(result, INTERFACEs.IPointStreamViewerOffline)))

      End If

    End Try

    Return result

  End Function

#End Region

#Region " Events "

  Protected Overridable Sub OnViewerDisposed(ByVal e As PointStreamViewerOfflineEventArgs)
    RaiseEvent _ViewerDisposed(Me, e)
  End Sub

  Protected Overridable Sub OnViewerCreated(ByVal e As PointStreamViewerOfflineEventArgs)
    RaiseEvent _ViewerCreated(Me, e)
  End Sub

  Protected Overridable Sub OnViewerAdded(ByVal e As PointStreamViewerOfflineEventArgs)
    RaiseEvent _ViewerAdded(Me, e)
  End Sub

  Protected Overridable Sub OnViewerRemoved(ByVal e As PointStreamViewerOfflineEventArgs)
    RaiseEvent _ViewerRemoved(Me, e)
  End Sub

  ''' <summary>
  ''' Handlers run first, then their combined Cancel is returned; True means some handler vetoed the
  ''' removal.
  ''' </summary>
  Protected Overridable Function OnViewerRemoving(ByVal e As PointStreamViewerOfflineCancelEventArgs) As Boolean
    RaiseEvent _ViewerRemoving(Me, e)
    Return e.Cancel
  End Function

  ''' <summary>
  ''' Wraps the OSI control's cancel args as viewer cancel args for subscribers, then copies the
  ''' veto back so the original caller sees it too.
  ''' </summary>
  Protected Overridable Function OnViewerClosing(ByVal sender As Object, ByVal e As OsiControlCancelEventArgs) As Boolean

    ' convert args
    Dim viewerCancelArgs As New PointStreamViewerOfflineCancelEventArgs(CType(e.OsiControl, INTERFACEs.IPointStreamViewerOffline))

    ' raise event
    RaiseEvent _ViewerClosing(Me, viewerCancelArgs)

    ' redirect
    e.Cancel = viewerCancelArgs.Cancel

    ' return value
    Return viewerCancelArgs.Cancel

  End Function

#End Region

#Region " INTERFACEs.IPointStreamViewerExplorer "

  ''' <summary>
  ''' Every repaint of a scaling strip re-evaluates which controls are enabled, so that state
  ''' follows visibility and layout changes.
  ''' </summary>
  Private Sub _ScalingXcontrol_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _ScalingX.Paint
    SetState_controlsEnabled()
  End Sub

  Private Sub _ScalingYcontrol_Left_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _ScalingY_Left.Paint
    SetState_controlsEnabled()
  End Sub

  Private Sub _ScalingYcontrol_Unique_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _ScalingY_Rght.Paint
    SetState_controlsEnabled()
  End Sub

  ''' <summary>
  ''' Runs when a viewer asks for its file to be reloaded. Off the UI thread, Invoke blocks until
  ''' ReLoadFileAsync has run on the UI thread. WaitCallback only serves as a delegate matching a
  ''' one-argument Sub, and any exception from it goes to HandleException.
  ''' </summary>
  Private Sub _Viewer__ViewerRequired(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerOfflineFileEventArgs)
    ' queue message and set state for the thread
    If Me.InvokeRequired Then
      Try
        ' invoke
        Me.Invoke(New WaitCallback(AddressOf Me.ReLoadFileAsync), e.FullFilename)
      Catch ex As Exception
        ' handle exceptioin
        Basics.HandleException(Me, ex)
      End Try
    Else
      Me.ReLoadFileAsync(e.FullFilename)
    End If
  End Sub

  Private Sub ctrViewerCollection()
    Me._ViewerCollection = New PointStreamViewerCollection
  End Sub

  Private Sub disposeViewerCollection()
    Me._ViewerCollection = Nothing
  End Sub

  ''' <summary>
  ''' Rebuilds the collection from scratch on each call and keeps only tab controls that implement
  ''' the offline viewer interface, in tab order; it does nothing when the collection has not been
  ''' built or was dropped.
  ''' </summary>
  Private Sub setStateViewers()

    If Me._ViewerCollection Is Nothing Then Return

    Me._ViewerCollection.Clear()

    For Each tab As DaldatorTabPage In Me._TabPagesControl
      If TypeOf tab.Control Is INTERFACEs.IPointStreamViewerOffline Then
        Me._ViewerCollection.Add(CType(tab.Control, INTERFACEs.IPointStreamViewerOffline))
      End If
    Next

  End Sub

  ''' <summary>
  ''' Reflects the tabs as of the last setStateViewers call and is Nothing outside the
  ''' construct/dispose window.
  ''' </summary>
  Public ReadOnly Property Viewers() As PointStreamViewerCollection Implements INTERFACEs.IPointStreamViewerExplorer.Viewers
    Get
      Return Me._ViewerCollection
    End Get
  End Property

#End Region

#Region " IScalingVisible "

  ''' <summary>
  ''' When set to a viewer, that viewer's ChannelsCreated event recalculates side visibility.
  ''' </summary>
  Private WithEvents _ScalingVisible_viewer As INTERFACEs.IPointStreamViewerOffline
  ''' <summary>
  ''' Pointing this at Me lets the class handle its own selection events through the interface's
  ''' event declarations.
  ''' </summary>
  Private WithEvents _ScalingVisible_explorer As INTERFACEs.IPointStreamViewerExplorer

  ''' <summary>
  ''' All three scales start visible and auto visibility starts on.
  ''' </summary>
  Private Sub ctrScalingVisible()
    Me._saclingXvisible = True
    Me._saclingYvisible_Left = True
    Me._saclingYvisible_Rght = True
    Me._scalingYautoVisible = True
    Me._ScalingVisible_explorer = Me
  End Sub

  Private Sub disposeScalingVisible()
    Me._ScalingVisible_viewer = Nothing
    Me._ScalingVisible_explorer = Nothing
  End Sub

  ''' <summary>
  ''' Uses the incoming viewer, so the Y scales already match it before the switch completes.
  ''' </summary>
  Private Sub _ScalingVisible_explorer__SelectedViewerChanging(ByVal sender As Object, ByVal e As EventArgs.PointStreamSelectedViewerChangingEventArgs) Handles _ScalingVisible_explorer._SelectedViewerChanging
    setStateScalingYvisible_L_R(e.NextViewerControl)
  End Sub

  Private Sub _ScalingVisible_explorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ScalingVisible_explorer._SelectedViewerChanged
  End Sub

  ''' <summary>
  ''' Recalculates for the selected viewer, which need not be the viewer that raised the event.
  ''' </summary>
  Private Sub _ScalingVisible_viewer__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ScalingVisible_viewer._ChannelsCreated
    Me.setStateScalingYvisible_L_R(Me.SelectedViewer)
  End Sub

  ''' <summary>
  ''' With auto visibility off the caller's explicit settings are left untouched.
  ''' </summary>
  Private Sub setStateScalingYvisible_L_R(ByVal viewer As INTERFACEs.IPointStreamViewerOffline)

    If Me.ScalingYautoVisible = False Then
      Exit Sub
    End If

    Dim flagVisibleLft As Boolean = True
    Dim flagVisibleRgt As Boolean = True

    ' A missing viewer, or one with no B channels, shows both sides. Otherwise each side follows
    ' its own channels: B=2, A=0, C=3 hides the left scale and shows the right one.
    If viewer Is Nothing = False AndAlso viewer.OsiChannelCount(Enums.UniqueState.UniqueStateB) > 0 Then
      flagVisibleLft = (viewer.OsiChannelCount(Enums.UniqueState.UniqueStateA) > 0)
      flagVisibleRgt = (viewer.OsiChannelCount(Enums.UniqueState.UniqueStateC) > 0)
    End If

    Me.SetScalingYvisible(Enums.UniqueState.UniqueStateA, flagVisibleLft)
    Me.SetScalingYvisible(Enums.UniqueState.UniqueStateC, flagVisibleRgt)

  End Sub

  ''' <summary>
  ''' Turning auto back on changes nothing by itself; the sides are recomputed at the next selection
  ''' change or channel creation.
  ''' </summary>
  Public Sub SetScalingYautoVisible(ByVal value As Boolean) Implements INTERFACEs.IPointStreamViewerExplorer.SetScalingYautoVisible
    ' test value
    If Me._scalingYautoVisible = value Then Exit Sub
    ' set value
    Me._scalingYautoVisible = value
  End Sub

  ''' <summary>
  ''' The strip's Visible is only written when the stored flag changes.
  ''' </summary>
  Public Overridable Sub SetScalingXvisible(ByVal value As Boolean) Implements INTERFACEs.IPointStreamViewerExplorer.SetScalingXvisible

    If Me._saclingXvisible = value Then Exit Sub
    Me._ScalingX.Visible = value
    Me._saclingXvisible = value

  End Sub

  Public Overridable Overloads Sub SetScalingYvisible(ByVal unique As DALDATOR.Core.Enums.UniqueState, ByVal value As Boolean) Implements INTERFACEs.IPointStreamViewerExplorer.SetScalingYvisible

    ' For B the current value is Left OrElse Right. So B exits early only when both sides
    ' already match the requested value.
    If Me.ScalingYvisible(unique) = value AndAlso (unique <> Enums.UniqueState.UniqueStateB OrElse Me._saclingYvisible_Left = Me._saclingYvisible_Rght) Then Exit Sub

    ' Example: with Left=True and Right=False, a request for B=True passes the test above (B reads
    ' True but the sides differ) and sets both sides True.
    Select Case unique

      Case Enums.UniqueState.UniqueStateA
        Me._PictureBox_Left.Visible = value
        Me._saclingYvisible_Left = value

      Case Enums.UniqueState.UniqueStateC
        Me._PictureBox_Rght.Visible = value
        Me._saclingYvisible_Rght = value

      Case Enums.UniqueState.UniqueStateB
        Me._PictureBox_Left.Visible = value
        Me._saclingYvisible_Left = value
        Me._PictureBox_Rght.Visible = value
        Me._saclingYvisible_Rght = value

    End Select

  End Sub

  Public Overridable ReadOnly Property ScalingXvisible() As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.ScalingXvisible
    <DebuggerNonUserCode()>
    Get
      Return Me._saclingXvisible
    End Get
  End Property

  ''' <summary>
  ''' Any unique value other than A, B or C falls out of the Select and returns False.
  ''' </summary>
  Public Overridable ReadOnly Property ScalingYvisible(ByVal unique As DALDATOR.Core.Enums.UniqueState) As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.ScalingYvisible
    <DebuggerNonUserCode()>
    Get
      Select Case unique
        Case Enums.UniqueState.UniqueStateA : Return Me._saclingYvisible_Left
        Case Enums.UniqueState.UniqueStateC : Return Me._saclingYvisible_Rght
        Case Enums.UniqueState.UniqueStateB : Return Me._saclingYvisible_Left OrElse Me._saclingYvisible_Rght
      End Select
    End Get
  End Property

  Public ReadOnly Property ScalingYautoVisible() As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.ScalingYautoVisible
    <DebuggerNonUserCode()>
    Get
      Return Me._scalingYautoVisible
    End Get
  End Property

#End Region

End Class
