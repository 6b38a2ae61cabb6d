' Exposes the control's open state, derived from which data object is set, whether any channels
' exist and whether closing is under way, and fans settings such as the counted X range, the
' history grid count and the font out to the channels. Clip copying backs up the mouse point
' sample of the selected channels and flags every channel as copying while the base class renders,
' then undoes both in Finally blocks. Channel event handlers are attached and detached as child
' controls are added and removed. Mouse window messages from any channel are relayed to the
' control and to every other channel.
Option Strict On
Option Explicit On
Option Infer Off
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Exceptions
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Windows.Forms.Design
Imports DALDATOR.Framework.Core.Converters

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, IFotGraphControl, ICsharpOsiControl

#Region " Declarations - Events "

#End Region

#Region " Declarations - Properties "
    Private _isOpenning As Boolean


    Public ReadOnly Property IsOpenning As Boolean Implements IOsiControl.IsOpenning
        Get
            Return _isOpenning
        End Get
    End Property

    ''' <summary>
    ''' While closing this reports False even if channels are still present; otherwise the control
    ''' counts as open as soon as it holds at least one channel.
    ''' </summary>
    Public Overridable ReadOnly Property IsOpen As Boolean Implements IOsiControl.IsOpen
        Get
            If IsClosing Then
                IsOpen = False
            Else
                IsOpen = OsiChannelCount > 0
            End If
        End Get
    End Property

    Private _offlineData As OsiOfflineData
    Public ReadOnly Property OfflineData As OsiOfflineData Implements IOsiControl.OfflineData
        Get
            Return _offlineData
        End Get
    End Property

    Private _onlineData As OsiOnlineData
    Public ReadOnly Property OnlineData As OsiOnlineData Implements IOsiControl.OnlineData
        Get
            Return _onlineData
        End Get
    End Property

    ''' <summary>
    ''' Online data takes priority over offline data, and offline data with HistoryData set counts
    ''' as History. This implementation never returns Demo, although OpenData maps Demo for
    ''' overrides that do.
    ''' </summary>
    Public Overridable ReadOnly Property OpenMode As OsiOpenMode Implements IOsiControl.OpenMode
        Get
            If OnlineData IsNot Nothing Then
                Return OsiOpenMode.Online
            ElseIf OfflineData IsNot Nothing Then
                If HistoryData IsNot Nothing Then
                    Return OsiOpenMode.History
                Else
                    Return OsiOpenMode.Offline
                End If
            Else
                Return OsiOpenMode.Closed
            End If
        End Get
    End Property

    ''' <summary>
    ''' Picks the data object matching the overridable OpenMode, so an override that reports Demo
    ''' gets OnlineData. Closed yields Nothing, and any enum value not listed throws.
    ''' </summary>
    Public Overridable ReadOnly Property OpenData As OsiOpenData Implements IOsiControl.OpenData
        Get
            Select Case OpenMode
                Case OsiOpenMode.Online, OsiOpenMode.Demo : Return OnlineData
                Case OsiOpenMode.History : Return HistoryData
                Case OsiOpenMode.Offline : Return OfflineData
                Case OsiOpenMode.Closed : Return Nothing
                Case Else : Throw New NotImplementedException
            End Select
        End Get
    End Property

    Public Overridable ReadOnly Property IsOffline As Boolean Implements IOsiControl.IsOffline
        Get
            ' During closing IsOpen is already False, so the raw flag is returned; otherwise the
            ' mode would read False throughout teardown. When not closing, the flag only counts
            ' while the control is open.
            If IsClosing Then
                Return _isOffline
            End If
            Return _isOffline AndAlso IsOpen
        End Get
    End Property

    Public Overridable ReadOnly Property IsOnline As Boolean Implements IOsiControl.IsOnline
        Get
            ' Same closing rule as IsOffline: raw flag while closing, flag AND IsOpen otherwise.
            If IsClosing Then
                Return _isOnline
            End If
            Return _isOnline AndAlso IsOpen
        End Get
    End Property

    Public Overridable ReadOnly Property IsDemo As Boolean Implements IOsiControl.IsDemo
        Get
            ' Same closing rule as IsOffline, applied to the demo flag.
            If IsClosing Then
                Return _isDemo
            End If
            Return _isDemo AndAlso IsOpen
        End Get
    End Property

    Public Overridable ReadOnly Property IsHistory As Boolean Implements IOsiControl.IsHistory
        Get
            ' Same closing rule as IsOffline, applied to the history flag.
            If IsClosing Then
                Return _isHistory
            End If
            Return _isHistory AndAlso IsOpen
        End Get
    End Property


#End Region

#Region " Shared Functions "
#End Region

#Region " Constructors "
#End Region

#Region " Destructors "
#End Region

#Region " Methods - Overridable Public "
    ''' <summary>
    ''' Does nothing unless forcing is pending or the value differs from RangeXcounted, which reads
    ''' the first channel. The force flag is read once, so every channel sees the same decision. On
    ''' a forced pass each channel is wrapped in ForceNextSetXXX and DeForceNextSetXXX, and the
    ''' Finally un-forces it even if its setter throws. The settings channel gets the value without
    ''' forcing.
    ''' </summary>
    Overridable Sub SetRangeXcounted(ByVal value As Boolean) Implements IOsiControl.SetRangeXcounted
        Dim forceNext As Boolean = _forceNextSetXXX
        If forceNext OrElse RangeXcounted <> value Then
            Me.ShowTotalClip()
            For Each channel As IOsiChannel In OsiChannels
                If forceNext Then
                    Try
                        CType(channel, ICarSystemControl).ForceNextSetXXX()
                        channel.SetRangeXcounted(value)
                    Finally
                        CType(channel, ICarSystemControl).DeForceNextSetXXX()
                    End Try
                Else
                    channel.SetRangeXcounted(value)
                End If
            Next
            If _settingsChannel IsNot Nothing Then
                _settingsChannel.SetRangeXcounted(value)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The loop returns on its first iteration, so only the first channel is consulted. With no
    ''' channels the settings channel decides, and with neither the result is False.
    ''' </summary>
    Overridable ReadOnly Property RangeXcounted As Boolean Implements IOsiControl.RangeXcounted
        Get
            ' we take the value of the first channel
            For Each channel As IOsiChannel In OsiChannels
                Return channel.RangeXcounted
            Next
            If _settingsChannel IsNot Nothing Then
                Return _settingsChannel.RangeXcounted
            End If
            Return False
        End Get
    End Property
#End Region

#Region " Methods - Public "

    ''' <summary>
    ''' Gets the neighborPoint array of all channels.
    ''' </summary>
    ''' <returns></returns>
    Function GetMouseNeighborPointIndexArray() As Integer() Implements IOsiControl.GetMouseNeighborPointIndexArray
        ' One entry per channel in collection order. With zero channels this declares res(-1), an
        ' empty array.
        Dim res(OsiChannels.Count - 1) As Integer
        For i As Integer = 0 To OsiChannels.Count - 1
            res(i) = CInt(CType(OsiChannel(i), OsiChannel).GetMouseNeighborPointIndex())
        Next
        Return res
    End Function

    ''' <summary>
    ''' It takes the first channel
    ''' </summary>
    ''' <returns></returns>
    Overridable Function GetRangeXminNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXminNeighborPointIndex
        ' -1 signals that there is no channel to ask. The max variant below likewise asks the last
        ' channel.
        If OsiChannels.Count = 0 Then Return -1
        Return CInt(CType(OsiChannel(0), OsiChannel).GetRangeXminNeighborPointIndex())
    End Function

    ''' <summary>
    ''' It takes the last channel
    ''' </summary>
    ''' <returns></returns>
    Overridable Function GetRangeXmaxNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXmaxNeighborPointIndex
        If OsiChannels.Count = 0 Then Return -1
        Return CInt(CType(OsiChannel(OsiChannels.Count - 1), OsiChannel).GetRangeXmaxNeighborPointIndex())
    End Function

    ''' <summary>
    '''  Copy the point under the cursor for all the channels.
    ''' </summary>
    Overridable Function BackupCopyClipMousePointSampleData() As Boolean Implements IOsiControl.BackupCopyClipMousePointSampleData
        ' Returns False at the first selected channel that already holds a backup. No channel
        ' is backed up in that case.
        If Not IsOpen Then Return False
        For Each channel As OsiChannel In OsiChannels(UniqueState.Selected)
            If channel.BackupCopyClipMousePointSampleAvailable Then
                Return False
            End If
        Next
        ' This second pass only runs once the first pass has found no existing backup, so a backup
        ' is never overwritten and either all selected channels are backed up or none are.
        For Each channel As OsiChannel In OsiChannels(UniqueState.Selected)
            channel.BackupCopyClipMousePointSampleData()
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reset the backed up CopyClip informations
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub ResetCopyClipMousePointSample() Implements IOsiControl.ResetCopyClipMousePointSample
        ' Only selected channels are reset, which is the same set
        ' BackupCopyClipMousePointSampleData backs up.
        For Each channel As OsiChannel In OsiChannels(UniqueState.Selected)
            channel.ResetCopyClipMousePointSample()
        Next
    End Sub

    Overridable ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean Implements IOsiControl.BackupCopyClipMousePointSampleAvailable
        Get
            ' Reports the first selected channel only, and False when no channel is selected.
            For Each channel As OsiChannel In OsiChannels(UniqueState.Selected)
                Return channel.BackupCopyClipMousePointSampleAvailable
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' CopyClip data
    ''' </summary>
    ''' <param name="imageWidth"></param>
    ''' <param name="imageHeight"></param>
    ''' <param name="backGroundColor"></param>
    ''' <param name="userImage"></param>
    ''' <returns></returns>
    Public Overrides Function CopyClip(imageWidth As UShort, imageHeight As UShort, backGroundColor As System.Drawing.Color, ByRef userImage As System.Drawing.Bitmap) As System.Drawing.Bitmap

        ' The flag is True only if this call made the backup. If a backup already existed, the
        ' outer Finally leaves it alone instead of resetting it. The reset also runs when the copy
        ' throws.
        Dim successfull As Boolean = Me.BackupCopyClipMousePointSampleData ' needed for InteractionByMouse FotOsiChannel
        Try
            'Backup the original status
            Dim restore As New List(Of Boolean)
            ' Saves each channel's _copyingClip in AllOsiChannels order before setting it. For
            ' example, channels A=False and B=True give restore = [False, True]. Both are True
            ' during the base copy and return to False and True afterwards.
            For Each channel As OsiChannel In Me.AllOsiChannels
                restore.Add(channel._copyingClip)
                channel._copyingClip = True
            Next
            Try
                ' The base class renders while every channel has _copyingClip set.
                Return MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)
            Finally
                'Restore the original status
                Dim i As Integer = 0
                ' The flags are restored by position, so this relies on AllOsiChannels enumerating
                ' in the same order and count as when they were saved.
                For Each channel As OsiChannel In Me.AllOsiChannels
                    channel._copyingClip = restore(i)
                    i += 1
                Next
            End Try
        Finally
            If successfull Then
                Me.ResetCopyClipMousePointSample()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Copy total view from all channel without zoom or scaling
    ''' </summary>
    ''' <param name="imageWidth">Width of the picture</param>
    ''' <param name="imageHeight">Height of the picture</param>
    ''' <param name="userImage">Use an allready loaded image inside, which is created as a transparent image with imageWidth and imageHeight</param>
    ''' <returns>Creates a transparent image with imageWidth and imageHeight</returns>
    ''' <remarks></remarks>
    Overridable Function CopyChannelsTotalViewClip(imageWidth As UShort, imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap Implements IOsiControl.CopyChannelsTotalViewClip
        ' The parameterless variant draws with UniqueState.Selected ordering.
        Return Me.CopyChannelsTotalViewClip(UniqueState.Selected, imageWidth, imageHeight, userImage)
    End Function

    ''' <summary>
    ''' Copy total view from the channels of the given unique state without zoom or scaling
    ''' </summary>
    ''' <param name="unique">Channels to draw</param>
    ''' <param name="imageWidth">Width of the picture</param>
    ''' <param name="imageHeight">Height of the picture</param>
    ''' <param name="userImage">Use an allready loaded image inside, which is created as a transparent image with imageWidth and imageHeight</param>
    ''' <returns>Creates a transparent image with imageWidth and imageHeight</returns>
    Overridable Function CopyChannelsTotalViewClip(unique As UniqueState, imageWidth As UShort, imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap Implements IOsiControl.CopyChannelsTotalViewClip
        ' The sizes are UShort, so these tests only catch zero. Zero size, a missing collection or
        ' no channels give Nothing, not an image.
        If imageWidth <= 0 Then Return Nothing
        If imageHeight <= 0 Then Return Nothing
        If OsiChannels Is Nothing Then Return Nothing
        If OsiChannels.Count = 0 Then Return Nothing
        ' A supplied non-empty image is drawn over and returned as is; otherwise a new transparent
        ' image of the requested size is used.
        If BitmapEx.IsEmptyOrNull(userImage) Then
            userImage = CreateTransparentImage(imageWidth, imageHeight)
        End If
        Using imageGraphics As Graphics = Graphics.FromImage(userImage)
            ' Unique or NotUnique draws only that group. Selected draws the selected channel's
            ' group first and the other group after it, so the other group ends up on top. With no
            ' selected channel, or any other enum value, nothing is drawn and the blank image is
            ' still returned.
            Select Case unique
                Case UniqueState.Unique, UniqueState.NotUnique
                    drawChannelsTotalViewClip(CType(OsiChannels(unique), OsiChannelCollection), imageWidth, imageHeight, imageGraphics)
                Case UniqueState.Selected
                    If SelectedChannel IsNot Nothing Then
                        If SelectedChannel.Unique = UniqueState.Unique Then
                            drawChannelsTotalViewClip(CType(OsiChannels(UniqueState.Unique), OsiChannelCollection), imageWidth, imageHeight, imageGraphics)
                            drawChannelsTotalViewClip(CType(OsiChannels(UniqueState.NotUnique), OsiChannelCollection), imageWidth, imageHeight, imageGraphics)
                        Else
                            drawChannelsTotalViewClip(CType(OsiChannels(UniqueState.NotUnique), OsiChannelCollection), imageWidth, imageHeight, imageGraphics)
                            drawChannelsTotalViewClip(CType(OsiChannels(UniqueState.Unique), OsiChannelCollection), imageWidth, imageHeight, imageGraphics)
                        End If
                    End If
            End Select
        End Using
        Return userImage
    End Function

    Private Sub drawChannelsTotalViewClip(channelCollection As OsiChannelCollection, imageWidth As Integer, imageHeight As Integer, imageGraphics As Graphics)
        ' Pass j=0 draws unselected channels and pass j=1 selected ones, so within a collection
        ' the selected channels are painted last and appear on top. Invisible channels are
        ' skipped. Each channel image is drawn unscaled at the origin and disposed right after.
        For j As Integer = 0 To 1
            Dim selected As Boolean = j = 1
            For Each channel As OsiChannel In channelCollection
                If selected = False AndAlso channel.Selected Then Continue For
                If selected = True AndAlso channel.Selected = False Then Continue For
                If channel.Visible Then
                    Using cachedImage As Bitmap = channel.CopyChannelTotalViewClip(CUShort(imageWidth), CUShort(imageHeight), Nothing)
                        If BitmapEx.IsNotEmptyOrNull(cachedImage) Then
                            imageGraphics.DrawImage(cachedImage, New Point(0, 0))
                        End If
                    End Using
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Forwarded to every channel without a change check, and the settings channel is not included.
    ''' </summary>
    Overridable Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer) Implements IOsiControl.SetRangeXgridHistoryBoardCount
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeXgridHistoryBoardCount(value)
        Next
    End Sub

    ''' <summary>
    ''' The base font is set first, then each channel gets it through ICarSystem. The null check
    ''' covers calls made before the channel collection exists.
    ''' </summary>
    Public Overrides Sub SetFont(ByVal value As Font)
        MyBase.SetFont(value)
        If OsiChannels IsNot Nothing Then
            For Each channel As IOsiChannel In OsiChannels
                CType(channel, ICarSystem).SetFont(value)
            Next
        End If
    End Sub
#End Region

#Region " Properties - Overrides "
    ''' <summary>
    ''' These overrides only forward to the base class. DebuggerNonUserCode makes the debugger step
    ''' over them.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXtext As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXtext
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXtextAlign As ContentAlignment
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXtextAlign
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXticksOption As ScalingTickOption
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXticksOption
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXgridCount As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXgridCount
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXreversed As Boolean
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXreversed
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXunit As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXunit
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomMinDif As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXzoomMinDif
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXgridUserStep As Double
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' Obsolete with error set to True makes any compile-time access through this type an error,
    ''' and the other attributes hide it from the designer, the property grid and IntelliSense. The
    ''' getter still forwards to the base class.
    ''' </summary>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeXstartDate As Date
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXstartDate
        End Get
    End Property

    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeX As RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeX
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoom As RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXzoom
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYtext As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYtext
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYtextAlign As ContentAlignment
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYtextAlign
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYticksOption As ScalingTickOption
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYticksOption
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYgridCount As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYgridCount
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYreversed As Boolean
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYreversed
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYunit As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYunit
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYzoomMinDif As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYzoomMinDif
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYgridUserStep As Double
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYgridUserStep
        End Get
    End Property

    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeYstartDate As Date
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYstartDate
        End Get
    End Property

    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeY As RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeY
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYzoom As RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYzoom
        End Get
    End Property
#End Region

    ''' <summary>
    ''' setState_channels_RangeZoom_XY runs for every added control, channel or not. Only channels
    ''' get handlers, fill docking and a bounds update.
    ''' </summary>
    Private Sub DaldatorOsiControl_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        Me.setState_channels_RangeZoom_XY(e)
        Dim channel As IOsiChannel = TryCast(e.Control, IOsiChannel)
        If channel IsNot Nothing Then
            AddChannelHandlers(channel)
            addChannelHandlers_sampled_shift(channel)
            e.Control.Dock = DockStyle.Fill
            Me.SetStateSameScalingChannelBounds()
        End If
    End Sub

    ''' <summary>
    ''' Undoes ControlAdded for channels: both handler sets are detached and docking is cleared.
    ''' </summary>
    Private Sub DaldatorOsiControl_ControlRemoved(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        Dim channel As IOsiChannel = TryCast(e.Control, IOsiChannel)
        If channel IsNot Nothing Then
            RemoveChannelHandlers(channel)
            removeChannelHandlers_sampled_shift(channel)
            e.Control.Dock = DockStyle.None
        End If
    End Sub

    ''' <summary>
    ''' The message number is formatted as at least four hex digits so it can match the strings. For
    ''' example, Msg 0x201 gives "201", which is padded to "0201". The range 0200 to 0206 covers the
    ''' standard Windows mouse messages from move to right button double-click.
    ''' </summary>
    Private Sub Me__EWindowsMessageCreated(sender As Object, e As WindowsMessageCreatedEventArgs) Handles Me._EWindowsMessageCreated
        Dim windowsMessage As Message = e.Message
        Dim msgHex As String = Hex(windowsMessage.Msg)
        While msgHex.Length < 4
            msgHex = "0" & msgHex
        End While
        Select Case msgHex
            Case "0200", "0201", "0202", "0203", "0204", "0205", "0206"
                ' The message goes to the control and to every channel except whichever one sent
                ' it, so the origin does not process its own message twice.
                If sender IsNot Me Then
                    ' Message is a structure, so each target starts from a fresh copy of e.Message
                    ' and changes one target makes through its argument do not reach the next.
                    windowsMessage = e.Message
                    WndProcEx(windowsMessage)
                End If
                For Each channel As OsiChannel In OsiChannels
                    If channel IsNot sender Then
                        windowsMessage = e.Message
                        channel.WndProcEx(windowsMessage)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Covers every channel; the overloads taking a UniqueState limit this to that group. The
    ''' Sampled and ShiftChanged handlers are not touched here.
    ''' </summary>
    Public Sub RemoveChannelsHandlers() Implements IOsiControl.RemoveChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels
            RemoveChannelHandlers(channel)
        Next
    End Sub

    Public Sub AddChannelsHandlers() Implements IOsiControl.AddChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels
            AddChannelHandlers(channel)
        Next
    End Sub

    Public Sub RemoveChannelsHandlers(ByVal unique As UniqueState) Implements IOsiControl.RemoveChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels(unique)
            RemoveChannelHandlers(channel)
        Next
    End Sub

    Public Sub AddChannelsHandlers(ByVal unique As UniqueState) Implements IOsiControl.AddChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels(unique)
            AddChannelHandlers(channel)
        Next
    End Sub

    ''' <summary>
    ''' Removing first makes this idempotent. In Visual Basic RemoveHandler on a delegate that is
    ''' not attached does nothing, so calling it twice never doubles event delivery.
    ''' </summary>
    Public Sub AddChannelHandlers(ByVal channel As IOsiChannel) Implements IOsiControl.AddChannelHandlers
        RemoveChannelHandlers(channel)
        AddHandler CType(channel, ICarSystemControl)._EWindowsMessageCreated, AddressOf Me__EWindowsMessageCreated
        AddHandler CType(channel, Control).MouseDoubleClick, AddressOf OsiChannel__MouseDoubleClick
        AddHandler channel._DrawChannelBegin, AddressOf OnChannelDrawChannelBegin
        AddHandler channel._DrawChannelEnd, AddressOf OnChannelDrawChannelEnd
        AddHandler channel._RangeXcountedChanged, AddressOf OnChannelRangeXcountedChanged
        AddHandler channel._RangeXsteppedChanged, AddressOf OnChannelRangeXsteppedChanged
        AddHandler CType(channel, IZoomControl)._RangeTotalChanged, AddressOf OnChannelRangeTotalChanged
        AddHandler CType(channel, IZoomControl)._RangeYoverridedChanged, AddressOf OnChannelRangeYoverridedChanged
        AddHandler channel._UniqueChanged, AddressOf OnChannelUniqueChanged
        AddHandler CType(channel, ICarSystemControl)._RangeTextChanged, AddressOf OnChannelRangeTextChanged
        AddHandler CType(channel, Control).VisibleChanged, AddressOf OnChannelVisibleChanged
        AddHandler channel._PenChanged, AddressOf OnChannelPenChanged
        AddHandler channel._PenColorChanged, AddressOf OnChannelPenColorChanged
        AddHandler channel._PointMarkedChanged, AddressOf OnChannelPointMarkedChanged
        AddHandler CType(channel, ICarSystemControl)._RangeUnitChanged, AddressOf OnChannelRangeUnitChanged
    End Sub

    ''' <summary>
    ''' Uses the same remove-then-add pattern and ignores Nothing. In this file these two handlers
    ''' are managed only on ControlAdded and ControlRemoved, apart from the bulk Add and Remove
    ''' methods.
    ''' </summary>
    Private Sub addChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel IsNot Nothing Then
            removeChannelHandlers_sampled_shift(channel)
            AddHandler channel._Sampled, AddressOf OnChannelSampled
            AddHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
        End If
    End Sub

    Private Sub removeChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel IsNot Nothing Then
            RemoveHandler channel._Sampled, AddressOf OnChannelSampled
            RemoveHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
        End If
    End Sub
End Class
End Namespace
