' Sets up and tears down a multi-channel zoom control and keeps the X ranges of its channels
' aligned. The constructor calls a fixed series of per-feature initializers, and Dispose undoes
' them with matching dispose calls. When synchronization is on, each sample triggers
' SyncRangeXchannels. That method copies the range, zoom, start date and shift from a reference
' "fore" channel to every channel, using a "back" channel to work out the shift. Padding, graphics
' and resize changes are passed on to the channels, and the swap methods for online and offline
' data delete whichever object they replace.
#Region "Imports"

Imports System.CodeDom
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.Marshal

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.EventHandlers
Imports DALDATOR.Framework.Core.Helpers
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Extended
Imports DALDATOR.Framework.Instance
Imports DALDATOR.FrameWork.Enums

#End Region 'Imports


Namespace DALDATOR.Framework.Core.Classes

  Partial Public Class ImpacosiControl : Inherits DALDATOR.Core.Classes.DaldatorZoomControl
    Implements DALDATOR.Core.INTERFACEs.ICsharpOsiControl, DALDATOR.Core.INTERFACEs.IFotGraphControl, DALDATOR.Core.INTERFACEs.IOsiControl

#Region "Fields"

    ''' <summary>
    ''' Event name keys for property-change notifications. The three zoom keys below are built by
    ''' appending the enum member name, for example "ZoomEnabled_" &amp; Axis.X.ToString() gives
    ''' "ZoomEnabled_X" and Axis.XY gives "ZoomEnabled_XY".
    ''' </summary>
    Private _constEvent_SelectedChannelChanged As String = "SelectedChannel"
    Private _constEvent_SameScalingForAllChannelsEnabled As String = "SameScalingForAllChannelsEnabled"
    Private _constEvent_SelectedChannelFocusedChanged As String = "SelectedChannelFocused"
    Private _constEvent_PenChanged As String = "Pen"
    Private _constEvent_PenColorChanged As String = "PenColor"
    Private _constEvent_RangeYtextChanged As String = "RangeYtext"
    Private _constEvent_PointMarkedChanged As String = "PointMarked"
    Private _constEvent_SteppedChanged As String = "Stepped"
    Private _constEvent_xUnitChanged As String = "xUnit"
    Private _constEvent_yUnitChanged As String = "yUnit"
    Private _constEvent_zoom_ As String = "ZoomEnabled_"
    Private _constEvent_x As String = _constEvent_zoom_ & Axis.X.ToString()
    Private _constEvent_y As String = _constEvent_zoom_ & Axis.Y.ToString()
    Private _constEvent_xy As String = _constEvent_zoom_ & Axis.XY.ToString()
    Private _constEvent_ShowCursorsChanged As String = "ShowCursors"

    Private _linEq As LinearEq = New LinearEq()
    Private _defaultChannelForeColor As Color = Color.FromArgb(255, 0, 0, 0)
    ''' <summary>
    ''' Fixed palette of 23 fully opaque pens, in the order they are listed.
    ''' </summary>
    Private _penArray As Pen() = New Pen() { _
      New Pen(Color.FromArgb(255, 0, 0, 255)), _
      New Pen(Color.FromArgb(255, 255, 0, 0)), _
      New Pen(Color.FromArgb(255, 0, 128, 0)), _
      New Pen(Color.FromArgb(255, 128, 128, 0)), _
      New Pen(Color.FromArgb(255, 85, 107, 47)), _
      New Pen(Color.FromArgb(255, 255, 165, 0)), _
      New Pen(Color.FromArgb(255, 154, 205, 50)), _
      New Pen(Color.FromArgb(255, 0, 0, 139)), _
      New Pen(Color.FromArgb(255, 184, 134, 11)), _
      New Pen(Color.FromArgb(255, 169, 169, 169)), _
      New Pen(Color.FromArgb(255, 139, 0, 139)), _
      New Pen(Color.FromArgb(255, 85, 107, 47)), _
      New Pen(Color.FromArgb(255, 233, 150, 122)), _
      New Pen(Color.FromArgb(255, 143, 188, 139)), _
      New Pen(Color.FromArgb(255, 47, 79, 79)), _
      New Pen(Color.FromArgb(255, 0, 206, 209)), _
      New Pen(Color.FromArgb(255, 255, 20, 147)), _
      New Pen(Color.FromArgb(255, 0, 191, 255)), _
      New Pen(Color.FromArgb(255, 178, 34, 34)), _
      New Pen(Color.FromArgb(255, 34, 139, 34)), _
      New Pen(Color.FromArgb(255, 255, 0, 255)), _
      New Pen(Color.FromArgb(255, 220, 220, 220)), _
      New Pen(Color.FromArgb(255, 30, 144, 255))}

    ''' <summary>
    ''' Main channel collection, owned by this control because it receives Me. It is a field
    ''' initializer, so it exists before the constructor body runs the initializers.
    ''' </summary>
    Friend WithEvents _osiChannelCollection As IOsiChannelCollection = New OsiChannelCollection(Me)
    ''' <summary>
    ''' Right and left views built over the main collection and split by UniqueState. They are
    ''' disposed separately in Dispose.
    ''' </summary>
    Friend WithEvents _osiChannelCollection_right As IOsiChannelCollection = New OsiChannelUniqueCollection(_osiChannelCollection, UniqueState.Right)
    Friend WithEvents _osiChannelCollection_left As IOsiChannelCollection = New OsiChannelUniqueCollection(_osiChannelCollection, UniqueState.Left)

#End Region

#Region "Constructor & Dispose"

    ''' <summary>
    ''' Field initializers have already created the channel collections when this runs. Range X
    ''' synchronization and X zoom are both switched on by default, right after the all-channels
    ''' setup.
    ''' </summary>
    Public Sub New()
      ctrAllChannels()
      SetRangeXsynchronized(True)
      SetRangeXzoomEnabled(True)
      ctrSameScalingChannel()
      ctrEmptyChannel()
      ctrSettingChannel()
      ctrDataLogger()
      ctrPause()
      ctrProgressData()
      ctrHistorySync()
    End Sub

    ''' <summary>
    ''' Teardown runs only while the control is not yet disposed and still has a channel collection,
    ''' so a second call does nothing. IsDisposing is set first so code reached during teardown can
    ''' tell. The pause feature is disposed before Close, the collections before the feature
    ''' helpers, and the base class last.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If Not IsDisposed AndAlso OsiChannels IsNot Nothing Then
        IsDisposing = True
        disposePause()
        Close()
        DirectCast(OsiChannels, IDisposable).Dispose()
        DirectCast(_osiChannelCollection_right, IDisposable).Dispose()
        DirectCast(_osiChannelCollection_left, IDisposable).Dispose()
        _linEq = Nothing
        disposeSettingChannel()
        disposeDataLogger()
        disposeProgressData()
        disposeSameScalingChannel()
        disposeHistorySync()
        MyBase.Dispose(disposing)
      End If
    End Sub

#End Region

#Region "Update"
#Region "ChannelHandler"

#Region "Removing"

    ''' <summary>
    ''' Detaches every handler this control attaches to a channel. DirectCast requires the channel
    ''' to also be an ICarSystemControl, an IZoomControl and a Windows Forms Control, and throws
    ''' InvalidCastException otherwise. A freshly created delegate still removes the earlier one
    ''' because delegate equality compares target and method.
    ''' </summary>
    Public Sub RemoveChannelHandlers(ByVal channel As DALDATOR.Core.INTERFACEs.IOsiChannel) Implements IOsiControl.RemoveChannelHandlers
      RemoveHandler DirectCast(channel, DALDATOR.Core.INTERFACEs.ICarSystemControl)._EWindowsMessageCreated, New DALDATOR.Core.INTERFACEs.ICarSystemControl._EWindowsMessageCreatedEventHandler(AddressOf Me__EWindowsMessageCreated)
      RemoveHandler DirectCast(channel, System.Windows.Forms.Control).MouseDoubleClick, AddressOf OsiChannel__MouseDoubleClick


      RemoveHandler channel._DrawChannelBegin, New DALDATOR.Core.INTERFACEs.IOsiChannel._DrawChannelBeginEventHandler(AddressOf OnChannelDrawChannelBegin)
      RemoveHandler channel._DrawChannelEnd, New DALDATOR.Core.INTERFACEs.IOsiChannel._DrawChannelEndEventHandler(AddressOf OnChannelDrawChannelEnd)
      RemoveHandler channel._RangeXcountedChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._RangeXcountedChangedEventHandler(AddressOf OnChannelRangeXcountedChanged)
      RemoveHandler channel._RangeXsteppedChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._RangeXsteppedChangedEventHandler(AddressOf OnChannelRangeXsteppedChanged)
      RemoveHandler DirectCast(channel, DALDATOR.Core.INTERFACEs.IZoomControl)._RangeTotalChanged, New DALDATOR.Core.INTERFACEs.IZoomControl._RangeTotalChangedEventHandler(AddressOf OnChannelRangeTotalChanged)
      RemoveHandler DirectCast(channel, DALDATOR.Core.INTERFACEs.IZoomControl)._RangeYoverridedChanged, New DALDATOR.Core.INTERFACEs.IZoomControl._RangeYoverridedChangedEventHandler(AddressOf OnChannelRangeYoverridedChanged)


      RemoveHandler channel._UniqueChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._UniqueChangedEventHandler(AddressOf OnChannelUniqueChanged)

      RemoveHandler DirectCast(channel, DALDATOR.Core.INTERFACEs.ICarSystemControl)._RangeTextChanged, New DALDATOR.Core.INTERFACEs.ICarSystemControl._RangeTextChangedEventHandler(AddressOf OnChannelRangeTextChanged)
      RemoveHandler DirectCast(channel, System.Windows.Forms.Control).VisibleChanged, AddressOf OnChannelVisibleChanged
      RemoveHandler channel._PenChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._PenChangedEventHandler(AddressOf OnChannelPenChanged)
      RemoveHandler channel._PenColorChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._PenColorChangedEventHandler(AddressOf OnChannelPenColorChanged)
      RemoveHandler channel._PointMarkedChanged, New DALDATOR.Core.INTERFACEs.IOsiChannel._PointMarkedChangedEventHandler(AddressOf OnChannelPointMarkedChanged)
      RemoveHandler DirectCast(channel, DALDATOR.Core.INTERFACEs.ICarSystemControl)._RangeUnitChanged, New DALDATOR.Core.INTERFACEs.ICarSystemControl._RangeUnitChangedEventHandler(AddressOf OnChannelRangeUnitChanged)
    End Sub

#Region "Handlers"
    ''' <summary>
    ''' Re-raises a channel's double-click as this control's own. The cast throws if the event args
    ''' are not MouseEventArgs.
    ''' </summary>
    Protected Overridable Sub OsiChannel__MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
      OnMouseDoubleClick(DirectCast(e, System.Windows.Forms.MouseEventArgs))
    End Sub

    ''' <summary>
    ''' Called per sample; X ranges are realigned only while synchronization is enabled.
    ''' </summary>
    Protected Overridable Sub OnSampled_RangeXsynchronized(ByVal e As DALDATOR.Core.EventArgs.OsiChannelSampleEventArgs)
      If Me.RangeXsynchronized Then
        Me.SyncRangeXchannels()
      End If
    End Sub

#End Region

#End Region

#End Region
#Region "RangeXSync"

    ''' <summary>
    ''' Returns True at the first channel whose RangeX differs from the previous channel's. The
    ''' MinValue range is a sentinel meaning "none seen yet". Example: ranges (0,100), (0,100),
    ''' (0,200) return True at the third; zero or one channel returns False.
    ''' </summary>
    Private Function syncRangeXRequired()
      Dim rRangeXnone As New RangeF(Integer.MinValue, Integer.MinValue)
      Dim rRangeX As RangeF = rRangeXnone
      For Each channel As IOsiChannel In Me.OsiChannels
        If rRangeX <> rRangeXnone AndAlso channel.RangeX <> rRangeX Then Return True
        rRangeX = channel.RangeX
      Next
      Return False
    End Function

    Protected Overridable Sub SyncRangeXchannels() Implements IOsiControl.SyncRangeXchannels
      ' Nothing to do when all channels already share one RangeX.
      If syncRangeXRequired() = False Then Exit Sub 'If only one or no channel was availible --> exit 
      If OpenMode = OsiOpenMode.osiOANTrend AndAlso RangeXzoomed = True Then Exit Sub 'Do nothing in Zoom&History

      ' The fore channel supplies every value to copy. The back channel is used only for its xCur
      ' when computing the shift.
      Dim xCurFore As IOsiChannel = FindRangeXforeChannel()
      Dim xCurBack As IOsiChannel = FindRangeXbackChannel()
      If xCurFore Is Nothing OrElse xCurBack Is Nothing Then Exit Sub 'No channel offline availible

      Dim xSyncData As New OsiRangeXsyncData(xCurFore)
      Dim xSyncSet As New OsiRangeXsyncData(xCurBack)

      For Each channel As IOsiChannel In Me.OsiChannels
        Dim channelSyncData As New OsiRangeXsyncData(channel)
        ' The channel's current zoom must lie between 0 and its range width. If any channel fails
        ' this, the whole loop stops, and channels earlier in the loop keep the values already
        ' set.
        Dim possibleRangeXzoom = New RangeF(0, channelSyncData.RangeX.Diff)
        If possibleRangeXzoom.Contains(channelSyncData.RangeXzoom) = False Then Exit Sub

        Dim setData As New OsiRangeXsyncData()
        setData.RangeX = xSyncData.RangeX
        setData.RangeXzoom = xSyncData.RangeXzoom
        setData.RangeXstartDate = xSyncData.RangeXstartDate
        ' History-board channels take the reference shift as is. Other channels get it offset by
        ' the cursor gap between fore and back.
        If channel.MaintainHistoryBoard Then 'If a channel is a History board, synchronize RangeXshift independent
          setData.RangeXshift = xSyncData.RangeXshift
        Else 'If the channel is not a History board, calculate RangeXshift dependent
          ' Example: reference shift 50, fore xCur 30, back xCur 10 gives 50 - 20 + 2 = 32. With
          ' shift 5 and the same cursors the result is -13, so it falls back to 5.
          Dim shift As Double = xSyncData.RangeXshift - (xCurFore.xCur - xCurBack.xCur) + 2
          If shift < 0 Then shift = xSyncData.RangeXshift
          setData.RangeXshift = shift
        End If
        ' A channel whose range or zoom runs backwards (negative Diff) gets the copied range
        ' flipped to match, so its orientation is kept.
        If channelSyncData.RangeX.Diff < 0 AndAlso setData.RangeX.Diff > 0 Then setData.RangeX.Reverse()
        If channelSyncData.RangeXzoom.Diff < 0 AndAlso setData.RangeXzoom.Diff > 0 Then setData.RangeXzoom.Reverse()

        Dim possibleRangeXzoomMax = New RangeF(0, setData.RangeX.Diff)
        ' The reference zoom must still fit the copied range after any flip, or the loop stops.
        If possibleRangeXzoomMax.Contains(setData.RangeXzoom) = False Then Exit Sub

        ' Only values that differ are applied, in the order start date, range, zoom, shift, which
        ' avoids redundant setter calls on the channel.
        If channelSyncData.RangeXstartDate <> setData.RangeXstartDate Then
          channel.SetRangeXstartDate(setData.RangeXstartDate)
        End If
        If channelSyncData.RangeX <> setData.RangeX Then
          channel.SetRangeX(setData.RangeX)
        End If
        If channelSyncData.RangeXzoom <> setData.RangeXzoom Then
          channel.SetRangeXzoom(setData.RangeXzoom)
        End If
        If channelSyncData.RangeXshift <> setData.RangeXshift Then
          channel.SetRangeXshift(setData.RangeXshift)
        End If
      Next
    End Sub

    ''' <summary>
    ''' Only stores the flag; nothing is raised and no resync happens until the next sample.
    ''' </summary>
    Overridable Sub SetRangeXsynchronized(ByVal value As Boolean) Implements IOsiControl.SetRangeXsynchronized
      If _RangeXsynchronized <> value Then
        _RangeXsynchronized = value
      End If
    End Sub

    Public Overridable ReadOnly Property RangeXsynchronized() As Boolean Implements IOsiControl.RangeXsynchronized
      Get
        Return _RangeXsynchronized
      End Get
    End Property

#End Region

#Region "Size & ClipRectangle"

#Region "Handler"
    ''' <summary>
    ''' A size change recomputes the pixel ranges of both axes.
    ''' </summary>
    Private Sub DaldatorOsiControl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
      sync__osiControl_RangePixel()
    End Sub


#End Region

#Region "Setting"

    ''' <summary>
    ''' The base padding is set first, then the same padding is pushed to each channel in
    ''' OsiChannels.
    ''' </summary>
    Public Overrides Sub SetCarSysPadding(ByVal value As System.Windows.Forms.Padding)
      MyBase.SetCarSysPadding(value)

      If Me.OsiChannels IsNot Nothing Then
        For Each channel As IOsiChannel In Me.OsiChannels
          channel.SetCarSysPadding(value)
        Next
      End If
    End Sub

    ''' <summary>
    ''' Passes straight to the base so the interface member maps onto the inherited behaviour.
    ''' </summary>
    Public Overrides Function SetZoomEnabled(ByVal value As Boolean) As Boolean Implements IOsiControl.SetZoomEnabled
      Return MyBase.SetZoomEnabled(value)
    End Function

#End Region

#End Region

#Region "Zoom Range Sync"

    ''' <summary>
    ''' Both axes are computed in separate statements before being combined, so Y is always updated
    ''' even when X changed. At most one XY event is raised.
    ''' </summary>
    Private Sub sync__osiControl_RangePixel()
      Dim hzoomChanged = Me.sync__osiControl_RangePixel(Axis.X)
      Dim yzoomChanged = Me.sync__osiControl_RangePixel(Axis.Y)
      If hzoomChanged OrElse yzoomChanged Then
        OnZoomRangeChanged(New AxisEventArgs(Me, Axis.XY))
      End If
    End Sub

#End Region

#Region "Graphics"

    ''' <summary>
    ''' The guard tests OsiChannels, but the graphics are handed to every channel in AllOsiChannels.
    ''' </summary>
    Public Overrides Sub SetGraphics(ByVal g As System.Drawing.Graphics)
      MyBase.SetGraphics(g)

      If Me.OsiChannels IsNot Nothing Then
        For Each channel As IOsiChannel In Me.AllOsiChannels
          channel.SetGraphics(g)
        Next
      End If
    End Sub

#End Region

#End Region

#Region "OpenData"

    ''' <summary>
    ''' Clears all four mode flags and deletes both the offline and the online data object.
    ''' </summary>
    Protected Overridable Sub ReleaseOpenData()
      _isOffline = False
      _isOnline = False
      _isDemo = False
      _isHistory = False
      OsiOpenData.Delete(_offlineData)
      OsiOpenData.Delete(_onlineData)
    End Sub

    ''' <summary>
    ''' Passing the instance already stored changes nothing. Otherwise the new object is stored
    ''' before the old one is deleted, so the field never refers to a deleted object. The return
    ''' value is the offline data, not the online data.
    ''' </summary>
    Protected Overridable Function SetOnlineData(ByVal onlineData As OsiOnlineData) As OsiOfflineData
      If _onlineData Is onlineData Then
        Return OfflineData
      End If
      Dim oldOnlineData As OsiOnlineData = _onlineData
      _onlineData = onlineData
      deleteOpenData(oldOnlineData)
      Return OfflineData
    End Function

    ''' <summary>
    ''' Same swap as for online data, except that the argument itself is returned.
    ''' </summary>
    Protected Overridable Function SetOfflineData(ByVal offlineData As OsiOfflineData) As OsiOfflineData
      If _offlineData Is offlineData Then
        Return offlineData
      End If
      Dim oldOfflineData As OsiOfflineData = _offlineData
      _offlineData = offlineData
      deleteOpenData(oldOfflineData)
      Return offlineData
    End Function

    ''' <summary>
    ''' Accepts Nothing without action. TabpageSettings is cleared before Delete is called.
    ''' </summary>
    Protected Sub deleteOpenData(ByRef openData As OsiOpenData)
      If openData IsNot Nothing Then
        openData.TabpageSettings = Nothing
        OsiOpenData.Delete(openData)
      End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The debugger steps over these overrides. They only return the base values so the interface
    ''' members can be implemented.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Overrides ReadOnly Property Zoomed() As Boolean Implements IOsiControl.Zoomed
      Get
        Return MyBase.Zoomed
      End Get
    End Property

    <DebuggerNonUserCode()> _
    Overrides ReadOnly Property ZoomEnabled() As Boolean Implements IOsiControl.ZoomEnabled
      Get
        Return MyBase.ZoomEnabled
      End Get
    End Property

#End Region

  End Class
End Namespace
