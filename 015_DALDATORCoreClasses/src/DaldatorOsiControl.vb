' Manages a zoomable chart control that holds a collection of plotting channels, split into
' right-side and left-side views. It ties together the channels' drawing, image export, display
' format changes and shutdown. The constructor builds the combined channel view first and then a
' series of helper objects, and Dispose closes every channel before tearing those objects down.
' Closing releases the open online and offline data before disposing channels, raises a cancelable
' Closing event, and raises Closed once no channel remains, marshalling to the UI thread when
' needed. Image export sets per-channel copy flags and mouse-point backups around the base render
' and restores them afterwards, while point arrays are blocked and unblocked in pairs around
' painting.
Option Explicit On 

Imports System.ComponentModel
Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Threading

<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
<ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")>
Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl
    Implements ICsharpOsiControl
    Implements IFotGraphControl
    ''' <summary>
    ''' Combined view over the channel collection, created by ctrAllChannels and returned by
    ''' AllOsiChannels; SetGraphics, CopyClip and the Y display format walk it.
    ''' </summary>
    Private _OsiChannelAllCollection As OsiChannelAllCollection
    ''' <summary>
    ''' Single hidden channel reused for every EmptyChannel request; its unique side is overwritten
    ''' on each access.
    ''' </summary>
    Private _EmptyChannel As OsiEmptyChannel

    ''' <summary>
    ''' Name strings for change notifications; field initializers run in declaration order, so the
    ''' zoom names below can build on _constEvent_zoom_.
    ''' </summary>
    Private ReadOnly _constEvent_SelectedChannelChanged As String = "SelectedChannel"
    Private ReadOnly _constEvent_SameScalingForAllChannelsEnabled As String = "SameScalingForAllChannelsEnabled"
    Private ReadOnly _constEvent_SelectedChannelFocusedChanged As String = "SelectedChannelFocused"
    Private ReadOnly _constEvent_PenChanged As String = "Pen"
    Private ReadOnly _constEvent_PenColorChanged As String = "PenColor"
    Private ReadOnly _constEvent_RangeYtextChanged As String = "RangeYtext"
    Private ReadOnly _constEvent_PointMarkedChanged As String = "PointMarked"
    Private ReadOnly _constEvent_SteppedChanged As String = "Stepped"
    Private ReadOnly _constEvent_xUnitChanged As String = "xUnit"
    Private ReadOnly _constEvent_yUnitChanged As String = "yUnit"
    Private ReadOnly _constEvent_zoom_ As String = "ZoomEnabled_"
    ''' <summary>
    ''' Enum ToString yields the member name, so these become "ZoomEnabled_X", "ZoomEnabled_Y" and
    ''' "ZoomEnabled_XY".
    ''' </summary>
    Private ReadOnly _constEvent_x As String = _constEvent_zoom_ & Axis.X.ToString()
    Private ReadOnly _constEvent_y As String = _constEvent_zoom_ & Axis.Y.ToString()
    Private ReadOnly _constEvent_xy As String = _constEvent_zoom_ & Axis.XY.ToString()
    Private ReadOnly _constEvent_ShowCursorsChanged As String = "ShowCursors"
    ''' <summary>
    ''' Opaque black: alpha 255, with red, green and blue all 0.
    ''' </summary>
    Private _defaultChannelForeColor As Color = Color.FromArgb(255, 0, 0, 0)
    Private _penArray As Pen() = PenArray
    Private _linEq As LinearEq = New LinearEq()
    ''' <summary>
    ''' Main channel collection that DrawChannels iterates; it is declared before the two side
    ''' collections, so it already exists when their initializers pass it in.
    ''' </summary>
    Friend WithEvents _osiChannelCollection As IOsiChannelCollection = New OsiChannelCollection(Me)
    ''' <summary>
    ''' Right-side and left-side views built over the main collection; both are disposed in Dispose.
    ''' </summary>
    Friend WithEvents _osiChannelCollection_right As IOsiChannelCollection = New OsiChannelUniqueCollection(_osiChannelCollection, UniqueState.Right)
    Friend WithEvents _osiChannelCollection_left As IOsiChannelCollection = New OsiChannelUniqueCollection(_osiChannelCollection, UniqueState.Left)

    ' Konstruktor
    Public Sub New()
        ' Runs before the other setup calls but after all field initializers, so the channel
        ' collections above already exist when the combined view is built.
        Call ctrAllChannels()

        ' RangeX-Synchronisationsstatus setzen
        Call SetRangeXsynchronized(True)

        ' RangeX-Zoomstatus setzen
        Call SetRangeXzoomEnabled(True)

        ' gemeinsame Skalierung Ordinate setzen
        Call ctrSameScalingChannel()

        ' leeren Kanal erzeugen
        Call ctrEmptyChannel()

        ' Setting-Kanal erzeugen
        Call ctrSettingChannel()

        ' leeren Datenlogger erzeugen
        Call ctrDataLogger()

        ' Objekt zur Pausierung der Online-Aktualisierung erzeugen
        Call ctrPause()

        ' leeren ProgressData-Kanal erzeugen
        Call ctrProgressData()

        ' Historiensynchronisation erzeugen
        Call ctrHistorySync()
    End Sub

    ''' <summary>
    ''' Returns without doing anything, base Dispose included, when the control is already disposed
    ''' or has no channel collection. IsDisposing is set before Close, so code running during the
    ''' close can see the teardown. Channels are closed while the collections still exist; then the
    ''' main and side collections and the helper objects are disposed, and finally the base class.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.IsDisposed Then
            Exit Sub
        End If

        If Me.OsiChannels Is Nothing Then
            Exit Sub
        End If

        IsDisposing = True

        Call disposePause()
        Call Me.Close()

        OsiChannels.Dispose()
        _osiChannelCollection_right.Dispose()
        _osiChannelCollection_left.Dispose()
        _linEq = Nothing
        Call disposeSettingChannel()
        Call disposeDataLogger()
        Call disposeProgressData()
        Call disposeSameScalingChannel()
        Call disposeHistorySync()

        MyBase.Dispose(disposing)
    End Sub


    ''<summary>
    ''Entfernt alle geöffneten Analysedaten des aktuellen Analyseframes.
    ''Gerufen von:
    ''<see cref="DaldatorOsiControl.RestoreDefaultSettings"/>
    ''</summary>
    Protected Overridable Sub ReleaseOpenData()
        ' Clears all four mode flags before deleting the data, so online, offline, demo and
        ' history modes all read as inactive afterwards; the data fields themselves are not
        ' reassigned here.
        _isOffline = False
        _isOnline = False
        _isDemo = False
        _isHistory = False

        OsiOpenData.Delete(_offlineData)
        OsiOpenData.Delete(_onlineData)
    End Sub

    ''<summary>
    ''Entfernt die geöffneten online Analysedaten und ersetzt es mit neuen online Analysedaten.
    ''</summary>
    Protected Overridable Function SetOnlineData(ByVal onlineData As OsiOnlineData) As OsiOfflineData
        ' Assigning the instance already held is a no-op, which keeps it from being deleted. In
        ' every case this returns the current offline data, not the online data passed in.
        If _onlineData Is onlineData Then
            Return OfflineData
        End If

        ' The field is switched before the old data is deleted, so during the Delete call it
        ' already refers to the new data.
        Dim oldData = _onlineData
        _onlineData = onlineData

        deleteOpenData(oldData)

        Return OfflineData
    End Function

    ''<summary>
    ''Entfernt die geöffneten offline Analysedaten und ersetzt es mit neuen offline Analysedaten.
    ''Gerufen von:
    ''<see cref="OsiOpenData.OffLineData"/>
    ''</summary>
    Protected Overridable Function SetOfflineData(ByVal offlineData As OsiOfflineData) As OsiOfflineData
        ' Same-instance check as in SetOnlineData; unlike it, this returns the argument itself.
        If _offlineData Is offlineData Then
            Return offlineData
        End If

        Dim oldData = _offlineData
        _offlineData = offlineData

        deleteOpenData(oldData)

        Return offlineData
    End Function

    ''' <summary>
    ''' A Nothing argument is ignored, and TabpageSettings is cleared before Delete. The parameter
    ''' is ByRef, but the caller's variable is not reset.
    ''' </summary>
    Protected Sub deleteOpenData(ByRef openData As OsiOpenData)
        If openData IsNot Nothing Then
            openData.TabpageSettings = Nothing
            OsiOpenData.Delete(openData)
        End If
    End Sub


    ''' <summary>
    ''' Graphicsobjekt vom Typ Bitmap erstellen
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.LoadOfflineData"/>
    ''' <see cref="DaldatorOsiControl.LoadOnlineData"/>
    ''' </summary>
    Public Overrides Sub SetGraphics(ByVal g As System.Drawing.Graphics)
        ' The base graphics are set first and then pushed to every channel in AllOsiChannels; the
        ' channel step is skipped when no channel collection exists.
        MyBase.SetGraphics(g)
        If Not Me.OsiChannels Is Nothing Then
            For Each c As IOsiChannel In Me.AllOsiChannels
                c.SetGraphics(g)
            Next
        End If
    End Sub

    Private Sub ctrAllChannels()
        _OsiChannelAllCollection = New OsiChannelAllCollection(OsiChannels)
    End Sub

    Public ReadOnly Property AllOsiChannels() As IOsiChannelCollection Implements INTERFACEs.IOsiControl.AllOsiChannels
        <DebuggerNonUserCode()>
        Get
            Return _OsiChannelAllCollection
        End Get
    End Property

    ''' <summary>
    ''' BlockArrays je nach Kopierstatus der Kanäle sperren bzw. Kopieren der Punktearrays für jene
    ''' die kopiert werden sollen
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.Paint"/>
    ''' </summary>
    ''' <remarks>Folgender Source kontenschonend da sehr oft gerufen wird</remarks>
    Public Overridable Sub BlockPointArrays() Implements ICsharpOsiControl.BlockPointArrays
        ' Sets RemoveBlocked on the channels of both sides; it must be paired with
        ' UnBlockPointArrays, which clears the same flag.
        For Each c As IOsiChannel In Me.OsiChannels(UniqueState.Both)
            c.Points.RemoveBlocked = True
        Next
    End Sub

    ''' <summary>
    ''' Punktearrays um einen Wert kopieren 
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.BackupSampleData"/>
    ''' </summary>
    ''' <remarks>Folgender Source kontenschonend da sehr oft gerufen wird</remarks>
    Public Overridable Sub ShiftPointArrays() Implements INTERFACEs.IOsiControl.ShiftPointArrays
        ' Only concrete OsiChannel instances are shifted; other IOsiChannel implementations in the
        ' collection are passed over.
        For Each c As IOsiChannel In Me.OsiChannels(UniqueState.Both)
            If TypeOf c Is OsiChannel Then
                CType(c, OsiChannel).ShiftPointArray()
            End If
        Next
    End Sub

    ''' <summary>
    ''' BlockArrays freigeben die gesperrt waren
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.Paint"/>
    ''' </summary>
    ''' <remarks>Folgender Source kontenschonend da sehr oft gerufen wird</remarks>
    Public Overridable Sub UnBlockPointArrays() Implements ICsharpOsiControl.UnBlockPointArrays
        For Each c As IOsiChannel In Me.OsiChannels(UniqueState.Both)
            c.Points.RemoveBlocked = False
        Next
    End Sub


    ''' <summary>
    ''' Aktuelle Frame-Werte auf Null setzen
    ''' </summary>
    Public Sub ClearClipBoard() Implements INTERFACEs.IOsiControl.ClearClipBoard
        ' Iterates OsiChannels, not AllOsiChannels.
        For Each Ch As IOsiChannel In OsiChannels
            Ch.ClearClipBoard()
        Next
    End Sub

#Region " Close "

    ''' <summary>
    ''' Offene Kanäle entfernen
    ''' Löschen der Offline/Online Analysedaten vom Tabpage
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.Dispose(System.Boolean)"/>
    ''' </summary>
    Public Overridable Function Close() As Boolean Implements INTERFACEs.IOsiControl.Close
        ' If releaseChannels throws, released stays False and no Refresh happens here.
        ' releaseChannels still repaints in its own Finally on the same-thread path.
        Dim released As Boolean
        Try
            released = releaseChannels()
        Finally
            If released Then Refresh()
        End Try
        Return released
    End Function

    ''' <summary>
    ''' Nothing is skipped; the method is overridable, so derived controls can change how a single
    ''' channel is let go.
    ''' </summary>
    Protected Overridable Sub releaseOsiChannel(ByVal osiChannel As IOsiChannel)
        If osiChannel Is Nothing Then Exit Sub
        osiChannel.Dispose()
    End Sub

    Private Function releaseChannels() As Boolean
        ' An empty control counts as closed at once, with no Closing or Closed event.
        If Me.OsiChannels.Count = 0 Then Return True
        Dim ctrForm As Control
        ctrForm = Me.TopLevelControl
        ' From another thread, Close is invoked on the control's thread and any exception goes to
        ' HandleException; the result is then read from the channel count.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New WaitCallback(AddressOf Me.Close))
            Catch ex As Exception
                Call HandleException(Me, ex)
            End Try
            'because the event in InvokeRequired will be deleted on Closed 
            Return Me.OsiChannelCount = 0
        Else
            Try
                ' IsClosing reads True for the whole close, including during Closing handlers and
                ' channel disposal.
                _isClosing = True

                Dim e As New OsiControlCancelEventArgs(Me)
                Call OnClosing(e)
                ' When a handler cancels, the method returns whether the channel count is already
                ' zero; the Finally still runs and raises Closed only if none remain.
                If e.Cancel Then
                    Return OsiChannelCount = 0
                Else
                    Me.Paused = False

                    ' hier werden zuerst die Analysedaten und Analyseframes Null gesetzt,
                    ' da im folgenden, wenn die Analyskanäle gelöscht werden, erst der Events
                    ' abgerufen wird, der die Sichtbarkeit der Datenrasteranzeige regelt.
                    Call ReleaseOpenData()

                    ' Disposing a channel can shrink the collection. When that happens, the For
                    ' Each is left and restarted from a fresh count, and the Do repeats until one
                    ' full pass leaves the count unchanged. Example: with 3 channels that each
                    ' remove themselves on dispose, the passes see 3, 2, 1, then 0 with no body
                    ' run.
                    Dim c As Integer
                    Do
                        c = OsiChannels.Count
                        For Each channel As OsiChannel In OsiChannels
                            Call releaseOsiChannel(channel)
                            If OsiChannels.Count <> c Then Exit For
                        Next channel
                    Loop While OsiChannels.Count <> c
                    ' Empties whatever the passes left, such as channels whose dispose did not
                    ' remove them.
                    Call OsiChannels.ClearItems()
                    Return OsiChannelCount = 0
                End If
            Finally
                ' Runs on both the cancel and release paths: it resets IsClosing, repaints, and
                ' raises Closed only when no channel remains.
                _isClosing = False
                Me.Refresh()
                If Me.OsiChannelCount = 0 Then
                    OnClosed(System.EventArgs.Empty)
                End If
            End Try
        End If
    End Function

    Public Event _Closing As IOsiControl._ClosingEventHandler Implements IOsiControl._Closing
    Public Event _Closed As IOsiControl._ClosedEventHandler Implements IOsiControl._Closed

    ''' <summary>
    ''' Event "Closing" hebt nach Aufruf vom Ereignis "Closing" aus,
    ''' wenn mindestens ein Kanal geschlossen wird
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.releaseChannels"/>
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overridable Function OnClosing(ByVal e As OsiControlCancelEventArgs) As Boolean
        ' Returns e.Cancel, but releaseChannels reads the flag from e directly.
        RaiseEvent _Closing(Me, e)
        Return e.Cancel
    End Function

    ''' <summary>
    ''' Event "Closed" hebt nach Aufruf vom Ereignis "Closed" aus,
    ''' wenn alle Kanäle geschlossen sind
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.releaseChannels"/>
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overridable Sub OnClosed(ByVal e As System.EventArgs)
        RaiseEvent _Closed(Me, e)
    End Sub

    Private _isClosing As Boolean
    Public ReadOnly Property IsClosing() As Boolean Implements IOsiControl.IsClosing
        Get
            Return _isClosing
        End Get
    End Property

#End Region

    'CSharpInterface
    Public Overridable Function BackupCopyClipMousePointSampleData() As Boolean Implements ICsharpOsiControl.BackupCopyClipMousePointSampleData
        ' Also returns False when the control is not open. A True result means this call created
        ' the backups for every channel on both sides, and the caller must reset them.
        If Not IsOpen Then Return False

        ' Returns False without making any backup when a channel already holds one.
        For Each ctrl As OsiChannel In OsiChannels(UniqueState.Both)
            If ctrl.BackupCopyClipMousePointSampleAvailable Then Return False
        Next
        For Each ctrl As OsiChannel In OsiChannels(UniqueState.Both)
            If Not ctrl.BackupCopyClipMousePointSampleAvailable Then
                ctrl.BackupCopyClipMousePointSampleData()
            Else
                Return False
            End If
        Next
        Return True
    End Function

    'CSharpInterface
    Public Overridable Sub ResetCopyClipMousePointSample() Implements ICsharpOsiControl.ResetCopyClipMousePointSample
        For Each Ch As OsiChannel In OsiChannels(UniqueState.Both)
            Ch.ResetCopyClipMousePointSample()
        Next
    End Sub
    'CSharpInterface
    Public Overridable ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean Implements ICsharpOsiControl.BackupCopyClipMousePointSampleAvailable
        Get
            ' Reports the first channel's flag only; with no channels the getter ends without a
            ' Return, and VB yields False.
            For Each Ch As OsiChannel In OsiChannels(UniqueState.Both)
                Return Ch.BackupCopyClipMousePointSampleAvailable
            Next
        End Get
    End Property
    Public Overrides Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, ByVal backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap
        ' b is True only when this call made the backups, so backups that existed before the copy
        ' are left in place afterwards.
        Dim b As Boolean = BackupCopyClipMousePointSampleData()
        Try
            Dim i As Integer
            ' Each channel's _copyingClip flag is saved in enumeration order, forced True for the
            ' base render, then restored by position. This relies on AllOsiChannels yielding the
            ' same channels in the same order both times. Example: saved flags False, True become
            ' True, True during the render and False, True again afterwards.
            Dim copyingClips As New List(Of Boolean)
            For Each channel As OsiChannel In Me.AllOsiChannels
                copyingClips.Add(channel._copyingClip)
                channel._copyingClip = True
            Next channel
            Dim bmp As Bitmap
            Try
                bmp = MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)
            Finally
                ' The restore runs in Finally, so the flags return even when the base CopyClip
                ' throws.
                i = 0
                For Each channel As OsiChannel In Me.AllOsiChannels
                    channel._copyingClip = copyingClips.Item(i)
                    i += 1
                Next
            End Try
            Return bmp
        Finally
            If b Then ResetCopyClipMousePointSample()
        End Try
    End Function

    Public Overridable Overloads Function CopyChannelsTotalViewClip(ByVal imageWidth As UShort, _
                                                       ByVal imageHeight As UShort, Optional ByVal userImage As Drawing.Bitmap = Nothing) As Bitmap Implements ICsharpOsiControl.CopyChannelsTotalViewClip
        ' Draws both sides.
        Return Me.CopyChannelsTotalViewClip(UniqueState.Both, imageWidth, imageHeight, userImage)
    End Function

    Public Overridable Overloads Function CopyChannelsTotalViewClip(ByVal unique As UniqueState, _
                                                       ByVal imageWidth As UShort, _
                                                       ByVal imageHeight As UShort, _
                                                       Optional ByVal userImage As Drawing.Bitmap = Nothing) As Bitmap Implements INTERFACEs.IOsiControl.CopyChannelsTotalViewClip
        ' The sizes are unsigned, so these checks reject only zero. No image is produced for a
        ' missing or empty channel collection.
        If imageWidth <= 0 Then Return Nothing
        If imageHeight <= 0 Then Return Nothing
        If Me.OsiChannels Is Nothing Then Return Nothing
        If Me.OsiChannels.Count = 0 Then Return Nothing


        ' A missing or empty image is replaced by a transparent bitmap of the requested size.
        ' Otherwise the channels are drawn over the caller's bitmap, which is also the return
        ' value.
        If BitmapEx.IsEmptyOrNull(userImage) Then
            userImage = CreateTransparentImage(imageWidth, imageHeight)
        End If

        Using imageGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(userImage)

            ' Later drawings cover earlier ones. For Both, the side holding the selected channel
            ' is drawn first and the other side over it, and a selected channel on any side other
            ' than Right counts as left. Without a selected channel nothing is drawn, and the
            ' image comes back unchanged.
            Select Case unique
                Case UniqueState.Right, UniqueState.Left
                    Call drawChannelsTotalViewClip(Me.OsiChannels(unique), imageWidth, imageHeight, imageGraphics)
                Case UniqueState.Both
                    If Not Me.SelectedChannel Is Nothing Then
                        If Me.SelectedChannel.Unique = UniqueState.Right Then
                            Call drawChannelsTotalViewClip(Me.OsiChannels(UniqueState.Right), imageWidth, imageHeight, imageGraphics)
                            Call drawChannelsTotalViewClip(Me.OsiChannels(UniqueState.Left), imageWidth, imageHeight, imageGraphics)
                        Else
                            Call drawChannelsTotalViewClip(Me.OsiChannels(UniqueState.Left), imageWidth, imageHeight, imageGraphics)
                            Call drawChannelsTotalViewClip(Me.OsiChannels(UniqueState.Right), imageWidth, imageHeight, imageGraphics)
                        End If
                    End If
            End Select
        End Using
        Return userImage
    End Function

    ''' <summary>
    ''' Two passes over the collection: the first draws only unselected channels and the second only
    ''' selected ones, so selected channels end up on top. selectedFirst stays True, so the ElseIf
    ''' always applies in the second pass. Each visible channel renders its own bitmap of the given
    ''' size, which is drawn at the origin and disposed.
    ''' </summary>
    Private Sub drawChannelsTotalViewClip(ByVal channelCollection As OsiChannelCollection, _
                                          ByVal imageWidth As Integer, _
                                          ByVal imageHeight As Integer, _
                                          ByVal imageGraphics As Graphics)
        Dim selectedFirst As Boolean = True
        Dim selected As Boolean = False
        Do
            For Each channel As OsiChannel In channelCollection
                ' visible kanal kopieren
                If Not selected Then
                    If channel.Selected Then Continue For
                ElseIf selected = selectedFirst Then
                    If Not channel.Selected Then Continue For
                End If
                If channel.Visible Then
                    Using bmp = channel.CopyChannelTotalViewClip(CUShort(imageWidth), CUShort(imageHeight), Nothing)
                        If BitmapEx.IsNotEmptyOrNull(bmp) Then
                            ' gezeichneten Kanal mischen
                            imageGraphics.DrawImage(bmp, New Point(0, 0))
                        End If
                    End Using
                End If
            Next channel
            ' Stops after the second pass.
            If selected Then Exit Do
            selected = True
        Loop
    End Sub

    ''' <summary>
    ''' Channels are updated only when the base accepts the format. The X format goes to
    ''' OsiChannels, while the Y format below goes to AllOsiChannels.
    ''' </summary>
    Public Overrides Function SetRangeXdisplayFormat(ByVal value As String) As Boolean
        If MyBase.SetRangeXdisplayFormat(value) Then
            If Me.AllOsiChannels IsNot Nothing Then
                For Each c As IOsiChannel In Me.OsiChannels
                    c.SetRangeXdisplayFormat(value)
                Next
            End If
            Return True
        End If
        Return False
    End Function

    Public Overrides Function SetRangeYdisplayFormat(ByVal value As String) As Boolean
        If MyBase.SetRangeYdisplayFormat(value) Then
            If Me.AllOsiChannels IsNot Nothing Then
                For Each c As IOsiChannel In Me.AllOsiChannels
                    c.SetRangeYdisplayFormat(value)
                Next
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Kanäle zeichnen
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.Paint"/>
    ''' <see cref="DaldatorOsiControl.DrawTitleArea"/>
    ''' </summary>
    Public Overridable Sub DrawChannels() Implements INTERFACEs.IOsiControl.DrawChannels
        ' Only the main collection is drawn, and each channel first receives the control's current
        ' Graphics; nothing is drawn while the control is disabled or hidden.
        If Me.Enabled AndAlso Me.Visible Then
            For Each c As IOsiChannel In _osiChannelCollection
                c.SetGraphics(Me.g)
                c.DrawChannel()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Schnittttitel anzeigen
    ''' </summary>
    Public Overridable Sub DrawTitles() Implements INTERFACEs.IOsiControl.DrawTitles
        If Me.Enabled AndAlso Me.Visible Then
            DrawTitleX()
            DrawTitleY()
        End If
    End Sub

    '--------------------- EmptyChannel Control ------------------------------
#Region " EmptyChannel Control "

    ''' <summary>
    ''' Nicht sichtbarer Kanal für temporäre Kanäle
    ''' </summary>
    Private Sub ctrEmptyChannel()
        'Zur Erstellung von temporären Kanälen
        _EmptyChannel = New OsiEmptyChannel()
    End Sub

    ''' <summary>
    ''' Zugriff auf Nicht sichtbarer Kanal für temporäre Kanäle
    ''' Gerufen von:
    ''' <see cref="DaldatorOsiControl.CopyModeMeasure"/>
    ''' </summary>
    Public ReadOnly Property EmptyChannel(ByVal unique As UniqueState) As IOsiChannel Implements IOsiControl.EmptyChannel
        Get
            ' Every caller shares this one instance, so the side set by the latest access holds
            ' for all references.
            _EmptyChannel.SetUnique(unique)
            Return _EmptyChannel
        End Get
    End Property

#End Region

    Public Event _DrawChannelBegin As IOsiControl._DrawChannelBeginEventHandler Implements IOsiControl._DrawChannelBegin
    Public Event _DrawChannelEnd As IOsiControl._DrawChannelEndEventHandler Implements IOsiControl._DrawChannelEnd
    Public Event _RangeXsteppedChanged As IOsiControl._RangeXsteppedChangedEventHandler Implements IOsiControl._RangeXsteppedChanged
    Public Event _RangeXcountedChanged As IOsiControl._RangeXcountedChangedEventHandler Implements IOsiControl._RangeXcountedChanged
    Public Event _ChannelVisibleChanged As IOsiControl._ChannelVisibleChangedEventHandler Implements IOsiControl._ChannelVisibleChanged

    Protected Friend Overridable Sub OnChannelDrawChannelBegin(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sending channel must implement IZoomControl, since CType throws otherwise. The event
        ' reports the channel as source with a fixed axis: XY for draw begin and end, X for the
        ' stepped and counted range changes.
        RaiseEvent _DrawChannelBegin(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.XY))
    End Sub

    Protected Friend Overridable Sub OnChannelDrawChannelEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _DrawChannelEnd(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.XY))
    End Sub

    Protected Friend Overridable Sub OnChannelRangeXsteppedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _RangeXsteppedChanged(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.X))
    End Sub

    Protected Friend Overridable Sub OnChannelRangeXcountedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _RangeXcountedChanged(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.X))
    End Sub

    Protected Friend Overridable Sub OnChannelVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A sender that is not a channel still raises the event, with Nothing as the channel.
        If TypeOf sender Is IOsiChannel Then
            RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(CType(sender, IOsiChannel)))
        Else
            RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(Nothing))
        End If
    End Sub
End Class
