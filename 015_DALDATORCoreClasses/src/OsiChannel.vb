' Keeps a growing list of (x, y) samples, scrolls its x window as samples arrive, and draws the
' visible part with its pen and flags. SetSample appends a point and calls HandleSampled, which
' compares xCur with the shifted RangeX and then resets the shift, advances it by a computed
' amount, or restarts the window with the last two points. SetRangeXshift stores the shift in the
' OsiChannelClass car system and lets _ShiftChanged handlers cancel it; if it is not cancelled,
' ShiftPointArray trims the leading points. X holds either counted sample numbers or milliseconds
' since RangeXstartDate, and the range getters and setters add or remove the current shift so
' callers work in shifted coordinates. ClearPointArray and ShiftPointArray both lock on the
' instance, and mouse lookups run a binary search over point X values that prefers neighbors
' inside a flag range.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Drawing
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.Collections
Imports DALDATOR.Core.Helper
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


<Serializable(), DebuggerDisplay("{ToString}"), ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiChannel16x16.png")>
Partial Public Class OsiChannel
    Inherits DaldatorZoomControl
    Implements IOsiChannel, IChannelCarSystem
    ''' <summary>
    ''' Last sample added, or the last element given to SetPointArray; xCur, yCur and pCur read it,
    ''' and ClearPointArray resets it to the default value.
    ''' </summary>
    Private _curSample As OsiPointF
    Private _PointCollection As OsiChannelPointCollection
    ''' <summary>
    ''' Averager behind SampleRate; Dispose releases it and sets it to Nothing, after which
    ''' setStateSampleRate does nothing and SampleRate reports 0.
    ''' </summary>
    Private _rate As New Rate(AvgMode.Mean, 210)
    ''' <summary>
    ''' Index found by the last GetMouseNeighborPointF call; GetMouseNeighborPointSample reads it
    ''' right after making that call, so the two must run in that order.
    ''' </summary>
    Private _iSample As Integer
    ''' <summary>
    ''' RangeXshift as it was at mouse down; ZoomNetStartPoint measures how far the shift has moved
    ''' since then.
    ''' </summary>
    Private _xMouseShift As Double
    ''' <summary>
    ''' True only while SetRangeX or SetRangeXtimeSpan runs; SetRangeXzoom checks it so a zoom range
    ''' set during that call gets the current shift.
    ''' </summary>
    Private _xCcRequired As Boolean
    ''' <summary>
    ''' Y counterpart of _xCcRequired, set only inside SetRangeY and SetRangeYtimeSpan.
    ''' </summary>
    Private _yCcRequired As Boolean

#Region " Construction "

    Public Sub New()
        MyBase.New()

        Name = Me.GetType().Name
        Text = ""
        Pen = New Pen(Color.Black)
        ' Default Y range is -10..10; SetRangeY removes any Y shift before the base stores it.
        SetRangeY(New RangeF(-10, 10))
        SetRangeX(New RangeF(0, 100))

        SetRangeXstartDate(Nothing)
        RangeXstepped = False
        RangeXgridHistoryBoardCount = 1

        Visible = True
        _Selected = False

        SizeMode = PictureBoxSizeMode.Normal
        SizeMode = PictureBoxSizeMode.StretchImage

        ' These override the values set above: the history board count becomes 2 instead of 1, and
        ' the time window starts now instead of at Nothing.
        SetRangeXgridHistoryBoardCount(2)
        SetRangeXstartDate(DateTime.Now)
        SetRangeXtimeSpan(5000)

        ' Created after the range setters, so those run while _PointCollection is still Nothing;
        ' PointCount reports 0 in that state.
        _PointCollection = New OsiChannelPointCollection()

        Text = Me.GetType().Name

        ' Flags is created last; members that iterate Flags need it to be non-null.
        ctrFlags()
    End Sub

#End Region

#Region " deklarations "


    ''' <summary>
    ''' The braces are passed as arguments {5} and {6} because literal braces in a String.Format
    ''' pattern would be read as placeholders; a channel named OsiChannel with x 0..5000 and y
    ''' -10..10 gives "OsiChannel {x=0..5000, y=-10..10}".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = "{0} {5}x={1}..{2}, y={3}..{4}{6}"
        Return String.Format(str, Name, RangeXzoom.Min, RangeXzoom.Max, RangeYzoom.Min, RangeYzoom.Max, "{", "}")
    End Function


    Protected Overrides Sub Dispose(disposing As Boolean)

        ' A second Dispose returns here. IsDisposing is set before ClearPointArray so that method
        ' leaves _PointCollection as Nothing instead of creating a new collection.
        If IsDisposed Then Exit Sub
        IsDisposing = True
        _Selected = False
        ClearPointArray()
        MemoryEx.FlushMemory()
        ' The light pen is created and disposed by the channel. The main pen is not disposed
        ' here; SetPen may have been given a pen the caller still uses.
        If _LightPen IsNot Nothing Then _LightPen.Dispose()
        _LightPen = Nothing
        ' After this, SampleRate and setStateSampleRate see Nothing and fall back to 0 or do
        ' nothing.
        If _rate IsNot Nothing Then _rate.Dispose()
        _rate = Nothing
        ' Flags are disposed before the base dispose runs.
        disposeFlags()

        MyBase.Dispose(disposing)

    End Sub


#End Region


#Region " old data "

    Public Overridable Sub SetPointArray(value As OsiPointF()) Implements INTERFACEs.IOsiChannel.SetPointArray
        ' Replaces all points; a Nothing array just empties the channel. The Sampled event
        ' carries the last added point, or xCur and yCur as they are after the clear.
        ClearPointArray()
        If value IsNot Nothing Then
            _PointCollection.AddRange(value)
            ' _curSample takes the last element so xCur continues from it; with an empty array it
            ' keeps the default set by ClearPointArray.
            If value.Length > 0 Then _curSample = value(value.Length - 1)
        End If

        OnSampled(New OsiChannelSampleEventArgs(Me, New OsiPointF(xCur, yCur)))
    End Sub


    ''' <summary>
    ''' Restarts the window at the newest sample but keeps the last two points, so the segment into
    ''' the newest point stays visible. Both points are read before ClearClipBoard because it
    ''' empties the collection. Example: p1.X 4990 and p2.X 5010 with a zoom width of 5000 are both
    ''' re-added, the gap is 20, and the shift, which ClearClipBoard set to xCur, is lowered by 20.
    ''' With fewer than two points only ClearClipBoard runs.
    ''' </summary>
    Public Sub ClearClipBoardAndShowLast2PointsAtStart()

        Dim p1 As OsiPointF
        Dim p2 As OsiPointF
        Dim _canShowTheLast2Points As Boolean = PointCount > 1

        If _canShowTheLast2Points Then
            p1 = _PointCollection(PointCount - 2, RangeXcounted, RangeXshift)
            p2 = _PointCollection(PointCount - 1, RangeXcounted, RangeXshift)
        End If


        ClearClipBoard()

        If Not _canShowTheLast2Points Then Exit Sub

        ' Two identical points, or a gap wider than the zoom window, cannot both be shown, so only
        ' the newest point is kept.
        If p1 = p2 Then
            GoTo remvaAll
        End If

        _PointCollection.Add(p1)
        _PointCollection.Add(p2)
        ' The Double from Math.Abs is rounded to a whole number when it is stored in the Integer.
        Dim rangedif As Integer = Math.Abs(p2.X - p1.X)

        If rangedif > RangeXzoom.Diff Then
            GoTo remvaAll
        End If

        SetRangeXshift(RangeXshift - rangedif)

        Exit Sub
' Clears everything, including the two points just re-added, and then restores only the newest
' point.
remvaAll:
        ClearPointArray()
        _PointCollection.Add(p2)

    End Sub

    ''' <summary>
    ''' Does nothing when there are no points. Both branches move the shift to xCur through
    ''' SetRangeXshift, which a _ShiftChanged handler may cancel and which otherwise trims points,
    ''' and then empty the collection so the window restarts at the current sample.
    ''' </summary>
    Public Overridable Sub ClearClipBoard() Implements INTERFACEs.IOsiChannel.ClearClipBoard 'reset to track original
        If PointCount = 0 Then Exit Sub
        If RangeXstartDate = Nothing Then
            SetRangeXshift(xCur)
            ClearPointArray()
        Else
            SetRangeXshift(xCur)
            ClearPointArray()
        End If

    End Sub

    Public Sub ClearPointArray()
        ' Under the lock that ShiftPointArray and TrendChannel.RefreshImage hold, so a viewer
        ' closed on the UI thread does not clear the points while a sampling thread trims them.
        SyncLock Me
            If _PointCollection IsNot Nothing Then
                ' RemoveBlocked is lifted before Clear and Dispose; the old collection is
                ' discarded, not reused.
                _PointCollection.RemoveBlocked = False
                _PointCollection.Clear()
                _PointCollection.Dispose()
                _PointCollection = Nothing
            End If
            _curSample = Nothing
            ' During Dispose no replacement is created, so Points stays Nothing; PointCount,
            ' Point, PointArray and GetNeighborPointIndex check for that.
            If IsDisposing Then Exit Sub
            _PointCollection = New OsiChannelPointCollection
        End SyncLock

    End Sub

#End Region

#Region " Channel data anpassung "

    ''' <summary>
    ''' Both axis label colors follow Pen, which returns the light pen while DrawChannel(markPoints,
    ''' useLightPen) runs with useLightPen set.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXforeColor() As System.Drawing.Color Implements IChannelCarSystem.RangeXforeColor
        Get
            Return Pen.Color
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYforeColor() As System.Drawing.Color Implements IChannelCarSystem.RangeYforeColor
        Get
            Return Pen.Color
        End Get
    End Property

    Public Overrides Function ShowTotalClip() As Boolean Implements IChannelCarSystem.ShowTotalClip
        Return MyBase.ShowTotalClip()
    End Function

#End Region

#Region " rubber band overrides "

    ''' <summary>
    ''' The shift at press time lets ZoomNetStartPoint keep the rubber band anchored to the data
    ''' while new samples scroll the window.
    ''' </summary>
    Private Sub OsiChannel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _xMouseShift = RangeXshift
    End Sub
    ''' <summary>
    ''' While the rubber band runs, the X of the base start point is moved by (current shift − shift
    ''' at mouse down); for a press at shift 1000 with the shift now at 1250, the anchor X grows by
    ''' 250.
    ''' </summary>
    Public Overrides ReadOnly Property ZoomNetStartPoint() As Core.Structures.OsiPointF
        Get
            If ZoomNetRunning Then
                Return MyBase.ZoomNetStartPoint + New OsiPointF(RangeXshift - _xMouseShift, 0)
            End If
            Return MyBase.ZoomNetStartPoint
        End Get
    End Property
    Public Overrides ReadOnly Property ZoomNetCurPoint() As Core.Structures.OsiPointF
        Get
            If ZoomNetRunning Then
                Return GetMousePoint(True, False)
            End If
            Return MyBase.ZoomNetCurPoint
        End Get
    End Property

    ''' <summary>
    ''' In counted mode no minimum zoom width is enforced.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXzoomMinDif As Integer
        Get
            If RangeXcounted Then Return 0

            Return MyBase.RangeXzoomMinDif
        End Get
    End Property

#End Region

#Region " backup CopyClipMousePointSample "
    ''' <summary>
    ''' Never assigned, so it keeps its default value; ResetCopyClipMousePointSample copies it to
    ''' clear the backup.
    ''' </summary>
    Private _backupEmptyClipMousePointSample As OsiSampleData
    Private _backupCopyClipMousePointSample As OsiSampleData
    Private _backupCopyClipMousePointSampleAvailable As Boolean
    ''' <summary>
    ''' Captures the mouse neighbor sample now, so a later clip copy draws the marker for this
    ''' sample. The function returns Nothing, which is False for a Boolean.
    ''' </summary>
    Public Overridable Function BackupCopyClipMousePointSampleData() As Boolean Implements INTERFACEs.IOsiChannel.BackupCopyClipMousePointSampleData
        _backupCopyClipMousePointSample = GetMouseNeighborPointSample()
        _backupCopyClipMousePointSampleAvailable = True
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears the backup, so the next CopyClip captures a new one.
    ''' </summary>
    Public Overridable Sub ResetCopyClipMousePointSample() Implements INTERFACEs.IOsiChannel.ResetCopyClipMousePointSample
        _backupCopyClipMousePointSample = _backupEmptyClipMousePointSample
        _backupCopyClipMousePointSampleAvailable = False
    End Sub
    Public Overridable ReadOnly Property BackupCopyClipMousePointSample As OsiSampleData Implements INTERFACEs.IOsiChannel.BackupCopyClipMousePointSample
        Get
            Return _backupCopyClipMousePointSample
        End Get
    End Property
    Public Overridable ReadOnly Property BackupCopyClipMousePointSampleAvailable As Boolean Implements INTERFACEs.IOsiChannel.BackupCopyClipMousePointSampleAvailable
        Get
            Return _backupCopyClipMousePointSampleAvailable
        End Get
    End Property

#End Region

#Region " copy clipping and zooming notification disabling "

    ''' <summary>
    ''' True only while CopyChannelTotalViewClip draws; DrawChannel passes its negation as the last
    ''' DrawPoints argument.
    ''' </summary>
    Dim _copyingChannelTotalViewClip As Boolean
    ''' <summary>
    ''' If no backup exists yet, the mouse neighbor sample is captured first, so a
    ''' DrawMouseNeighborPoint call with copyingClip True during the copy uses that captured sample
    ''' instead of the live mouse position.
    ''' </summary>
    Public Overrides Function CopyClip(imageWidth As UShort, imageHeight As UShort, backGroundColor As Color,
                                       ByRef userImage As Bitmap) As Bitmap Implements IChannelCarSystem.CopyClip


        If Not BackupCopyClipMousePointSampleAvailable Then
            BackupCopyClipMousePointSampleData()
        End If

        Return MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)

    End Function

    ''' <summary>
    ''' Renders the whole, unzoomed channel into a bitmap of the requested size; a width or height
    ''' of 0 returns Nothing. Autosize, bounds, zoom and padding are saved, replaced for the render
    ''' and restored in the inner Finally, so the on-screen view is unchanged even if drawing fails.
    ''' </summary>
    Public Overridable Function CopyChannelTotalViewClip(imageWidth As UShort, imageHeight As UShort,
                                                         Optional userImage As Bitmap = Nothing) As Bitmap Implements INTERFACEs.IOsiChannel.CopyChannelTotalViewClip
        If imageWidth < 1 Then Return Nothing
        If imageHeight < 1 Then Return Nothing

        ' The previous value is restored in the outer Finally, so a call made while a copy is
        ' already running leaves the flag as it found it.
        Dim previousCopyingClip As Boolean = _copyingClip
        Try
            'es muss via CopyingClip = True auf init gehen.
            _copyingClip = True
            _copyingChannelTotalViewClip = True


            Dim _autoszie = AutoSize
            Dim _carSysBounds = CarSysBounds
            Dim _rangeXzoom = RangeXzoom
            Dim _rangeYzoom = RangeYzoom
            Dim _rangeXzoomed = RangeXzoomed
            Dim _rangeYzoomed = RangeYzoomed
            Dim _carSysPadding = CarSysPadding


            SetAutoSize(False)

            ' The bounds cover the image: a 200x100 request gives Rectangle(0, 0, 199, 99).
            SetCarSysBounds(New Rectangle(0, 0, imageWidth - 1, imageHeight - 1))

            ' The zoom is reset to the full range only when it is zoomed, and the Finally restores
            ' it only in that same case.
            If _rangeXzoomed Then
                SetRangeXzoom(RangeX)
            End If
            If _rangeYzoomed Then
                SetRangeYzoom(RangeY)
            End If

            ' Zero padding lets the plot fill the whole image.
            SetCarSysPadding(New Padding(0))

            Try

                ' When the caller passes no image or an empty one, a new transparent image of the
                ' requested size is created; the result is handed back through the return value.
                If BitmapEx.IsEmptyOrNull(userImage) Then
                    userImage = CreateTransparentImage(imageWidth, imageHeight)
                End If

                ' SetGraphics points the drawing calls at the bitmap, and the Graphics is disposed
                ' when the Using block ends.
                Using g = Graphics.FromImage(userImage)
                    SetGraphics(g)
                    DrawChannel()
                End Using

            Catch ex As Exception
                ' The failure is logged and not rethrown; the image is returned with whatever was
                ' drawn before the error.
                My.Application.Log.WriteEntry(String.Format("@{0}:   {1}", Now.ToLongTimeString,
                                                            ex.Message & vbCrLf & vbCrLf & ex.ToString))
            Finally

                SetCarSysBounds(_carSysBounds)
                SetAutoSize(_autoszie)
                If _rangeXzoomed Then
                    SetRangeXzoom(_rangeXzoom)
                End If
                If _rangeYzoomed Then
                    SetRangeYzoom(_rangeYzoom)
                End If

                SetCarSysPadding(_carSysPadding)

            End Try

            Return userImage

        Finally
            _copyingClip = previousCopyingClip
            _copyingChannelTotalViewClip = False
        End Try

    End Function

    ''' <summary>
    ''' Zoom notifications are dropped while CopyingClip is True, so the temporary zoom changes of a
    ''' clip copy do not reach listeners; the three overrides below work the same way.
    ''' </summary>
    Protected Overrides Sub OnZoomRangeChanged(e As AxisEventArgs)
        If CopyingClip Then Exit Sub
        MyBase.OnZoomRangeChanged(e)
    End Sub

    Protected Overrides Sub OnZoomIn(e As AxisEventArgs)
        If CopyingClip Then Exit Sub
        MyBase.OnZoomIn(e)
    End Sub

    Protected Overrides Sub OnZoomMoved(e As AxisEventArgs)
        If CopyingClip Then Exit Sub
        MyBase.OnZoomMoved(e)
    End Sub

    Protected Overrides Sub OnZoomOut(e As AxisEventArgs)
        If CopyingClip Then Exit Sub
        MyBase.OnZoomOut(e)
    End Sub

#End Region

#Region " Channel zeichnen funktionen "

    ''' <summary>
    ''' Setting PointMarked raises _PointMarkedChanged only when the value changes; the draw then
    ''' runs.
    ''' </summary>
    Public Overridable Sub DrawChannel(pointMarked As Boolean) Implements INTERFACEs.IOsiChannel.DrawChannel
        Me.PointMarked = pointMarked
        DrawChannel()
    End Sub

    ''' <summary>
    ''' Draws only the points between the neighbor indexes of the zoom min and max, widened by one
    ''' point on each side and clamped to the collection, so segments crossing the window edges are
    ''' drawn. Example: visible indexes 10..20 of 100 points draw 9..21, and 0..99 stays 0..99. The
    ''' method exits when there is no collection or either lookup returns -1.
    ''' </summary>
    Public Overridable Sub DrawChannel() Implements IChannelCarSystem.DrawChannel, INTERFACEs.IOsiChannel.DrawChannel

        If Points Is Nothing Then Exit Sub

        Dim iFirst As Integer = GetRangeXminNeighborPointIndex()
        Dim iLast As Integer = GetRangeXmaxNeighborPointIndex()
        If iFirst = -1 Then Exit Sub
        If iLast = -1 Then Exit Sub

        If RangeXstepped Then iLast += iLast
        iFirst -= 1
        If iFirst < 0 Then iFirst = 0
        iLast += 1
        If iLast > PointCount - 1 Then iLast = PointCount - 1

        Try
            ' Begin and End events bracket every draw that gets this far; End is raised in the
            ' Finally, so it also follows an error.
            OnDrawChannelBegin(System.EventArgs.Empty)

            ' ToArray is given the stepped and counted modes and the current shift, so the drawn
            ' coordinates match the axes.
            Dim drawingPoints = CType(Me.Points(), OsiChannelPointCollection).ToArray(iFirst, iLast,
                                                                                        RangeXstepped, RangeXcounted, RangeXshift)

            DrawPoints(drawingPoints, Pen, RangeXstepped, PointMarked, Flags, Font, Not _copyingChannelTotalViewClip)

        Catch ex As Exception
            ' The exception text is written at the top-left of the drawing surface and logged, not
            ' rethrown.
            g.DrawString(ex.Message & vbCrLf & vbCrLf & ex.ToString, Font, Pen.Brush, 0, 0)
            My.Application.Log.WriteEntry(String.Format("@{0}:   {1}", Now.ToLongTimeString,
                                                        ex.Message & vbCrLf & vbCrLf & ex.ToString))

        Finally
            ' After each draw, a managed heap above 1073741824 bytes (1 GiB) as reported by GC
            ' triggers the console message and MemoryEx.FlushMemory.
            If GC.GetTotalMemory(False) > 1073741824 Then
                Console.WriteLine("######## MemoryEx.FlushMemory() wurde ausgelöst. " _
                                  & "Weil aktuell verbrauchter Speicher {0} ist größer als der " _
                                  & "geplante Speicher {1}", MemoryEx.BytesToString(GC.GetTotalMemory(False)),
                                  MemoryEx.BytesToString(1073741824))
                MemoryEx.FlushMemory()
            End If
            OnDrawChannelEnd(System.EventArgs.Empty)
        End Try

    End Sub

#End Region

#Region " channel events on changes "


    ''' <summary>
    ''' Returns Cancel as the handlers left it; SetRangeXshift and SetRangeYshift restore the
    ''' previous shift when it is True.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overridable Function OnShiftChanged(e As OsiChannelShiftChangedEventArgs) As Boolean
        RaiseEvent _ShiftChanged(Me, e)
        Return e.Cancel
    End Function
    Public Event _ShiftChanged As IOsiChannel._ShiftChangedEventHandler _
            Implements IOsiChannel._ShiftChanged

    Protected Overridable Sub OnUniqueChanged(e As OsiChannelEventArgs)
        RaiseEvent _UniqueChanged(Me, e)
    End Sub
    Public Event _UniqueChanged As IOsiChannel._UniqueChangedEventHandler _
        Implements IOsiChannel._UniqueChanged

    Protected Overridable Sub OnDrawChannelBegin(e As System.EventArgs)
        RaiseEvent _DrawChannelBegin(Me, e)
    End Sub
    Public Event _DrawChannelBegin As IOsiChannel._DrawChannelBeginEventHandler _
        Implements IOsiChannel._DrawChannelBegin


    Protected Overridable Sub OnDrawChannelEnd(e As System.EventArgs)
        RaiseEvent _DrawChannelEnd(Me, e)
    End Sub
    Public Event _DrawChannelEnd As IOsiChannel._DrawChannelEndEventHandler _
        Implements IOsiChannel._DrawChannelEnd

    Protected Overridable Sub OnRangeXcountedChanged(e As System.EventArgs)
        RaiseEvent _RangeXcountedChanged(Me, e)
    End Sub
    Public Event _RangeXcountedChanged As IOsiChannel._RangeXcountedChangedEventHandler _
        Implements IOsiChannel._RangeXcountedChanged

    Protected Overridable Sub OnRangeXsteppedChanged(e As System.EventArgs)
        RaiseEvent _RangeXsteppedChanged(Me, e)
    End Sub
    Public Event _RangeXsteppedChanged As IOsiChannel._RangeXsteppedChangedEventHandler _
        Implements IOsiChannel._RangeXsteppedChanged

#End Region

#Region " FLAGS "

    ''' <summary>
    ''' Reports only the first flag's visibility; an empty collection gives -1.
    ''' </summary>
    Public Overridable Property FlagVisible() As OsiFlagParam Implements IChannelCarSystem.FlagVisible, INTERFACEs.IOsiChannel.FlagVisible
        Get
            For Each ofd In Flags
                Return ofd.Visible
            Next
            Return -1
        End Get
        Set(value As OsiFlagParam)
            SetFlagVisible(value)
        End Set
    End Property


    ''' <summary>
    ''' Applies the value to every flag and returns True if any flag's visibility was different.
    ''' Trace: a first flag that already has the value gives False, a later flag that differs turns
    ''' it True, and once True it stays True.
    ''' </summary>
    Public Overridable Function SetFlagVisible(value As OsiFlagParam) As Boolean Implements INTERFACEs.IOsiChannel.SetFlagVisible
        Dim returnValue As Boolean = False

        For Each ofd In Flags
            returnValue = If(Not returnValue AndAlso ofd.Visible = value, False, True)
            ofd.Visible = value
        Next
        Return returnValue
    End Function


    ''' <summary>
    ''' Owned by the channel and disposed in disposeFlags.
    ''' </summary>
    Private _flags As OsiFlagCollection

    Private Sub ctrFlags()
        Flags = New OsiFlagCollection
    End Sub

    Private Sub disposeFlags()
        If _flags IsNot Nothing Then _flags.Dispose()
        _flags = Nothing
    End Sub

    Public Overridable Property Flags As OsiFlagCollection Implements IOsiChannel.Flags, IChannelCarSystem.Flags
        Get
            Return _flags
        End Get
        Set(value As OsiFlagCollection)
            SetFlags(value)
        End Set
    End Property

    ''' <summary>
    ''' Compares by reference; the old collection is not disposed here, and no event is raised.
    ''' </summary>
    Public Overridable Function SetFlags(value As OsiFlagCollection) As Boolean Implements INTERFACEs.IOsiChannel.SetFlags
        If _flags Is value Then Return False
        _flags = value
        Return True
    End Function

#End Region

#Region " Point markieren "

    Private _pointMarked As Boolean
    ''' <summary>
    ''' Raises _PointMarkedChanged only when the value actually changes.
    ''' </summary>
    Public Overridable Function SetPointMarked(value As Boolean) As Boolean Implements INTERFACEs.IOsiChannel.SetPointMarked
        If _pointMarked = value Then Return False
        _pointMarked = value
        OnPointMarkedChanged(New OsiChannelEventArgs(Me))
        Return True
    End Function
    Public Overridable Property PointMarked As Boolean Implements IChannelCarSystem.PointMarked,
                                                                  IOsiChannel.PointMarked
        Get
            Return _pointMarked
        End Get
        Set(value As Boolean)
            SetPointMarked(value)
        End Set
    End Property
    Protected Overridable Sub OnPointMarkedChanged(e As OsiChannelEventArgs)
        RaiseEvent _PointMarkedChanged(Me, e)
    End Sub
    Public Event _PointMarkedChanged As IOsiChannel._PointMarkedChangedEventHandler Implements IOsiChannel._PointMarkedChanged


#End Region

#Region "Point get "

    ''' <summary>
    ''' Returns (-1, 10000) when there is no usable neighbor; callers test X = -1. The found index
    ''' is stored in _iSample for GetMouseNeighborPointSample.
    ''' </summary>
    Public Overridable Function GetMouseNeighborPointF() As OsiPointF Implements IChannelCarSystem.GetMouseNeighborPointF, INTERFACEs.IOsiChannel.GetMouseNeighborPointF
        Dim idxMouse As Integer = GetMouseNeighborPointIndex()
        _iSample = idxMouse

        If idxMouse = -1 Then Return New OsiPointF(-1, 10000)
        If idxMouse > PointCount - 1 Then Return New OsiPointF(-1, 10000)
        Return _PointCollection(idxMouse, RangeXcounted, RangeXshift)
    End Function

    ''' <summary>
    ''' In counted mode X is the sample number. Otherwise X is milliseconds after RangeXstartDate,
    ''' so a start of 10:00:00 and an X of 1500 give a time stamp of 10:00:01.5.
    ''' </summary>
    Public Overridable Function GetMouseNeighborPointSample() As OsiSampleData _
        Implements IChannelCarSystem.GetMouseNeighborPointSample, INTERFACEs.IOsiChannel.GetMouseNeighborPointSample

        Dim pointF As OsiPointF = Me.GetMouseNeighborPointF()
        If pointF.X = -1 Then Return OsiSampleData.Empty

        If RangeXcounted Then
            Return New OsiSampleData(_iSample, pointF.X, pointF.Y)
        End If

        Dim time_stamp As DateTime = RangeXstartDate
        time_stamp = time_stamp.AddMilliseconds(pointF.X)
        Return New OsiSampleData(_iSample, pointF.X, time_stamp, pointF.Y)

    End Function

    Public Overridable Function GetMouseNeighborPointIndex() As Double Implements INTERFACEs.IOsiChannel.GetMouseNeighborPointIndex
        Return GetNeighborPointIndex(GetMousePoint(False, False).X)
    End Function

    ''' <summary>
    ''' In counted mode X equals the point index, so the zoom bound is returned directly as the
    ''' index; otherwise a search is needed. The max counterpart below works the same way.
    ''' </summary>
    Public Overridable Function GetRangeXminNeighborPointIndex() As Double _
        Implements IChannelCarSystem.GetRangeXminNeighborPointIndex, INTERFACEs.IOsiChannel.GetRangeXminNeighborPointIndex

        If RangeXcounted Then Return RangeXzoom.Min
        Return GetNeighborPointIndex(RangeXzoom.Min)

    End Function

    Public Overridable Function GetRangeXmaxNeighborPointIndex() As Double _
        Implements IChannelCarSystem.GetRangeXmaxNeighborPointIndex, INTERFACEs.IOsiChannel.GetRangeXmaxNeighborPointIndex

        If RangeXcounted Then Return RangeXzoom.Max
        Return GetNeighborPointIndex(RangeXzoom.Max)
    End Function


    ''' <summary>
    ''' Searches the whole index range. With no collection the result is -1; with an empty one the
    ''' range is 0..-1, whose negative Diff also gives -1.
    ''' </summary>
    Public Overridable Function GetNeighborPointIndex(xCarsys As Double) As Double _
        Implements IChannelCarSystem.GetNeighborPointIndex, INTERFACEs.IOsiChannel.GetNeighborPointIndex

        If _PointCollection Is Nothing Then Return -1

        Return getBestNeighborPosition(New RangeF(0, PointCount - 1), xCarsys)

    End Function

    ''' <summary>
    ''' Binary search that assumes X values ascend with the index. Example with X values 0, 10, 20,
    ''' 30, 40 and xCarsys 23: range 0..4 has midpoint 2 (X 20), so it continues with 2..4; midpoint
    ''' 3 (X 30) narrows it to 2..3; |20−23| &lt; |30−23| returns index 2.
    ''' </summary>
    Private Function getBestNeighborPosition(indexRange As RangeF, xCarsys As Double) As Double


        If xCarsys = Constants.OutOfRange Then Return -1

        If indexRange.Diff < 0 Then Return -1
        ' A single point returns index 0, and a range that reaches past the last point returns -1.
        If indexRange.Min = 0 AndAlso indexRange.Max = 0 Then
            Return indexRange.Min
        ElseIf indexRange.Max > _PointCollection.Count - 1 Then
            Return -1
        ElseIf indexRange.Diff = 0 Then
            Return indexRange.Min
        End If

        ' For two adjacent candidates, a point whose Y lies inside a flag range wins over one that
        ' does not. When both or neither are inside, the nearer X wins, and ties go to Max.
        If indexRange.Diff = 1 Then

            If indexRange.Min < 0 Then Return -1
            If indexRange.Min >= _PointCollection.Count Then Return -1
            If indexRange.Max >= _PointCollection.Count Then Return -1

            Dim p1nbrInside As Boolean
            Dim p2nbrInside As Boolean
            Dim p1X As Double
            Dim p2X As Double
            Try
                Dim n1 = _PointCollection(CInt(indexRange.Min), RangeXcounted, RangeXshift)
                Dim n2 = _PointCollection(CInt(indexRange.Max), RangeXcounted, RangeXshift)

                p1nbrInside = Flags.InsideFlagRange(n1.Y)
                p2nbrInside = Flags.InsideFlagRange(n2.Y)
                If p1nbrInside OrElse p2nbrInside Then
                    If p1nbrInside AndAlso Not p2nbrInside Then Return indexRange.Min
                    If p2nbrInside AndAlso Not p1nbrInside Then Return indexRange.Max
                    If p1nbrInside Then
                        ' beide innerhalb einer Flagrange  := die geringe
                        '  unteschied wird genommen, aber nur wenn es nicht der selbe Wert is 
                    End If
                End If

                p1X = n1.X
                p2X = n2.X

            Catch ex As Exception
                ' Any failure while reading the two points gives -1.
                Return -1
            End Try

            If Math.Abs(p1X - xCarsys) < Math.Abs(p2X - xCarsys) Then
                Return indexRange.Min
            Else
                Return indexRange.Max
            End If

        End If

        ' Exact hits on either end return early, before the midpoint is computed.
        If xCarsys = _PointCollection(CInt(indexRange.Min), RangeXcounted, RangeXshift).X Then Return indexRange.Min
        If xCarsys = _PointCollection(CInt(indexRange.Max), RangeXcounted, RangeXshift).X Then Return indexRange.Max

        ' Math.Round uses banker's rounding by default: Diff 3 gives 1.5 → 2 and Diff 5 gives 2.5
        ' → 2. Both halves keep the midpoint, so every range with Diff 2 or more shrinks until
        ' Diff reaches 1.
        Dim Dindex As Double = Math.Round(indexRange.Diff / 2, 0) + indexRange.Min
        If Dindex >= _PointCollection.Count Then Return -1
        Dim xValAtDindex As Double = _PointCollection(CInt(Dindex), RangeXcounted, RangeXshift).X

        Select Case xCarsys
            Case Is < xValAtDindex
                Return getBestNeighborPosition(New RangeF(indexRange.Min, Dindex), xCarsys)
            Case Is > xValAtDindex
                Return getBestNeighborPosition(New RangeF(Dindex, indexRange.Max), xCarsys)
            Case Else
                Return Dindex
        End Select


    End Function

#End Region

#Region " draw mouse neighbor point "


    ''' <summary>
    ''' The shorter overloads default to the pen color, a transparent background, format "0" and no
    ''' clip copy.
    ''' </summary>
    Public Overridable Sub DrawMouseNeighborPoint() _
        Implements IChannelCarSystem.DrawMouseNeighborPoint, INTERFACEs.IOsiChannel.DrawMouseNeighborPoint
        DrawMouseNeighborPoint(Pen.Color, Color.Transparent, "0", False)
    End Sub


    Public Overridable Sub DrawMouseNeighborPoint(format As String) _
        Implements IChannelCarSystem.DrawMouseNeighborPoint, INTERFACEs.IOsiChannel.DrawMouseNeighborPoint
        DrawMouseNeighborPoint(Pen.Color, Color.Transparent, format, False)
    End Sub

    Public Overridable Sub DrawMouseNeighborPoint(format As String, copyingClip As Boolean) _
                Implements IChannelCarSystem.DrawMouseNeighborPoint, INTERFACEs.IOsiChannel.DrawMouseNeighborPoint
        DrawMouseNeighborPoint(Pen.Color, Color.Transparent, format, copyingClip)
    End Sub


    Public Overridable Sub DrawMouseNeighborPoint(foreColor As Color, backGroundColor As Color,
                                                  Optional format As String = "0",
                                                  Optional copyingClip As Boolean = False) _
        Implements IChannelCarSystem.DrawMouseNeighborPoint, INTERFACEs.IOsiChannel.DrawMouseNeighborPoint
        Dim sampleData As OsiSampleData


        ' While a clip is being copied, the sample captured by the backup is drawn; otherwise the
        ' live mouse lookup is used.
        If copyingClip AndAlso BackupCopyClipMousePointSampleAvailable Then
            sampleData = _backupCopyClipMousePointSample
        Else
            sampleData = GetMouseNeighborPointSample()
        End If

        ' Nothing is drawn when there is no neighbor, or when the value matches one of the flags.
        If sampleData.sampleTime = -1 Then Exit Sub
        If Flags.Contains(sampleData.SampleValue) Then Exit Sub

        Dim _value As String
        If sampleData.RangeXcounted Then
            _value = CStr(sampleData.sampleTime)
        Else
            _value = String.Format("{0}:{1}:{2}", sampleData.SampleDate.Hour.ToString("00"),
                                   sampleData.SampleDate.Minute.ToString("00"),
                                   sampleData.SampleDate.Second.ToString("00"))
        End If

        ' The pen is disposed at the end of the Using block.
        Using light_pen = New Pen(foreColor, 1)
            Dim _text As String = Nothing

            ' An empty or Nothing format gives no label; otherwise the value is formatted and
            ' RangeYunit appended, so 3.7 with "0" and unit "V" becomes "4V".
            If String.IsNullOrEmpty(format) Then
            Else
                _text = sampleData.SampleValue.ToString(format) & Me.RangeYunit
            End If

            ' The point is drawn only when its value lies inside the Y zoom, but the vertical line
            ' is always drawn.
            If RangeYzoom.Contains(sampleData.SampleValue) _
                Then DrawPoint(sampleData.sampleTime, sampleData.SampleValue, _text,
                                 light_pen, backGroundColor)

            ' The dash style is changed after the point is drawn, so only the vertical line across
            ' the Y zoom is dotted.
            light_pen.DashStyle = DashStyle.Dot
            DrawLine(sampleData.sampleTime, RangeYzoom.Min, sampleData.sampleTime, RangeYzoom.Max, light_pen)

        End Using

    End Sub

#End Region

#Region "Penvalues"

    ''' <summary>
    ''' True only while DrawChannel(markPoints, useLightPen) runs; the Pen getter checks it.
    ''' </summary>
    Private _useLightPen As Boolean

    ''' <summary>
    ''' Draw the channel with markers
    ''' </summary>
    ''' <param name="markPoints"></param>
    ''' <param name="useLightPen"></param>
    ''' <remarks></remarks>
    Public Overridable Sub DrawChannel(markPoints As Boolean, useLightPen As Boolean) Implements INTERFACEs.IOsiChannel.DrawChannel
        ' The Finally resets the flag even if drawing throws, so later draws use the normal pen.
        Try
            _useLightPen = useLightPen
            DrawChannel()
        Finally
            _useLightPen = False
        End Try
    End Sub

    Private _Pen As Pen
    Private _LightPen As Pen
    Public Overridable Property Pen As Pen Implements INTERFACEs.IOsiChannel.Pen
        Get
            ' The translucent light pen is returned only while the flag is set and a light pen
            ' exists.
            If _useLightPen AndAlso _LightPen IsNot Nothing Then Return _LightPen


            Return _Pen

        End Get
        Set(value As Pen)
            SetPen(value)
        End Set
    End Property
    ''' <summary>
    ''' The same reference returns False with no event. Otherwise the light pen is rebuilt and
    ''' PenColor synced; that normally raises no color event because the color already matches,
    ''' unless _forceNextSetXXX is set. _PenChanged follows. A Nothing pen just clears the light
    ''' pen.
    ''' </summary>
    Public Overridable Function SetPen(value As Pen) As Boolean Implements INTERFACEs.IOsiChannel.SetPen
        If _Pen Is value Then Return False
        _Pen = value
        setStateLightPen()
        If Pen IsNot Nothing Then PenColor = Pen.Color
        OnPenChanged(New OsiChannelEventArgs(Me))
        Return True
    End Function
    ''' <summary>
    ''' The light pen uses the pen color with alpha 45 of 255. Disposing and clearing _LightPen
    ''' first also makes the Pen getter return _Pen for the color read below.
    ''' </summary>
    Private Sub setStateLightPen()
        If _LightPen IsNot Nothing Then _LightPen.Dispose()
        _LightPen = Nothing
        If _Pen Is Nothing Then Exit Sub
        _LightPen = New Pen(Color.FromArgb(45, Pen.Color))
    End Sub
    Public Overridable ReadOnly Property LightPen As Pen Implements INTERFACEs.IOsiChannel.LightPen
        Get
            Return _LightPen
        End Get
    End Property
    Protected Overridable Sub OnPenChanged(e As OsiChannelEventArgs)
        RaiseEvent _PenChanged(Me, e)
    End Sub
    Public Event _PenChanged As IOsiChannel._PenChangedEventHandler Implements IOsiChannel._PenChanged

    Protected Overridable Sub OnPenColorChanged(e As OsiChannelEventArgs)
        RaiseEvent _PenColorChanged(Me, e)
    End Sub
    Public Event _PenColorChanged As IOsiChannel._PenColorChangedEventHandler Implements IOsiChannel._PenColorChanged
    Public Property PenColor As Color Implements IOsiChannel.PenColor
        Get
            ' Color.Empty when there is no pen.
            If Pen Is Nothing Then Return Color.Empty
            Return Pen.Color
        End Get
        Set(value As Color)
            SetPenColor(value)
        End Set
    End Property
    ''' <summary>
    ''' Throws when there is no pen. The color is set on the Pen object itself, so anything else
    ''' holding that Pen sees the change. _forceNextSetXXX makes the change and the event happen
    ''' even for an unchanged color.
    ''' </summary>
    Public Function SetPenColor(value As Color) As Boolean Implements INTERFACEs.IOsiChannel.SetPenColor
        If Pen Is Nothing Then Throw New ExNullParamException("Channel.Pen")
        If _forceNextSetXXX Then
            'PEN ohne event, ansonsten ist Pen schon zugewiessen
        ElseIf Pen.Color = value Then
            Return False
        End If
        Pen.Color = value

        setStateLightPen()

        OnPenColorChanged(New OsiChannelEventArgs(Me))
        Return True
    End Function

#End Region

#Region "RangeXstepped"

    Private _RangeXstepped As Boolean
    Public Overridable Property RangeXstepped() As Boolean _
        Implements IChannelCarSystem.RangeXstepped,
                   IOsiChannel.RangeXstepped
        <DebuggerNonUserCode()> Get
            Return _RangeXstepped
        End Get
        Set(value As Boolean)
            SetRangeXstepped(value)
        End Set
    End Property
    ''' <summary>
    ''' The zoom is unfrozen before the mode changes, and the event is raised only on an actual
    ''' change.
    ''' </summary>
    Public Overridable Sub SetRangeXstepped(value As Boolean) Implements INTERFACEs.IOsiChannel.SetRangeXstepped
        If _RangeXstepped = value Then Exit Sub
        SetZoomFreezed(False)
        _RangeXstepped = value
        OnRangeXsteppedChanged(System.EventArgs.Empty)
    End Sub

#End Region

#Region "RangeXgridHistoryBoardCount "

    ''' <summary>
    ''' gets a value indicating that MaintainHistoryBoard is 
    ''' Hides 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property MaintainHistoryBoard As Boolean Implements INTERFACEs.IOsiChannel.MaintainHistoryBoard
        Get
            ' HandleSampled uses this to choose, when xCur passes the window end, between
            ' advancing the shift and restarting the window.
            Return RangeXgridHistoryBoardCount > 0
        End Get
    End Property


    Private _RangeXgridHistoryBoardCount As Integer
    Public Overridable Property RangeXgridHistoryBoardCount As Integer _
        Implements INTERFACEs.IOsiChannel.RangeXgridHistoryBoardCount
        <DebuggerNonUserCode()> Get
            Return _RangeXgridHistoryBoardCount
        End Get
        Set(value As Integer)
            SetRangeXgridHistoryBoardCount(value)
        End Set
    End Property

    ''' <summary>
    ''' Stored without validation and without an event.
    ''' </summary>
    Public Sub SetRangeXgridHistoryBoardCount(value As Integer) Implements INTERFACEs.IOsiChannel.SetRangeXgridHistoryBoardCount
        _RangeXgridHistoryBoardCount = value
    End Sub

    ''' <summary>
    ''' Last rounded rate from setStateSampleRate; SampleRate reports it.
    ''' </summary>
    Private _sampleRate As Double

#End Region

#Region "RangeXshift"

    Public Overridable ReadOnly Property RangeXshift As Double Implements INTERFACEs.IOsiChannel.RangeXshift
        Get
            ' Gives 0 when IsCritical reports True; otherwise reads the car system, which
            ' CreateCarSystem makes an OsiChannelClass.
            If IsCritical() Then Return 0
            Return CType(CarSystemImpl, OsiChannelClass).RangeXshift
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXshiftBase As Double Implements INTERFACEs.IOsiChannel.RangeXshiftBase
        Get
            If IsCritical() Then Return 0
            Return CType(CarSystemImpl, OsiChannelClass).RangeXshiftBase
        End Get
    End Property

#End Region

#Region "RangeYshift"

    ''' <summary>
    ''' Stores the new Y shift, raises _ShiftChanged and restores the previous value if a handler
    ''' cancels it. Unlike SetRangeXshift, no points are trimmed. The previous value is held as a
    ''' Single.
    ''' </summary>
    Public Overridable Sub SetRangeYshift( _
Value As Double) Implements INTERFACEs.IOsiChannel.SetRangeYshift

        CheckIfCritical()

        If Value = RangeYshift Then Exit Sub

        Dim previous = CSng(RangeYshift)
        CType(CarSystemImpl, OsiChannelClass).SetRangeYshift(Value)

        If OnShiftChanged(New OsiChannelShiftChangedEventArgs(Me, Value)) Then
            CType(CarSystemImpl, OsiChannelClass).SetRangeYshift(previous)
        End If

    End Sub

    Public ReadOnly Property RangeYshift As Double Implements INTERFACEs.IOsiChannel.RangeYshift
        Get
            If IsCritical() Then Return 0
            Return CType(CarSystemImpl, OsiChannelClass).RangeYshift
        End Get
    End Property

#End Region

#Region "Selected "

    Private _Selected As Boolean
    Public ReadOnly Property Selected As Boolean Implements INTERFACEs.IOsiChannel.Selected
        <DebuggerNonUserCode()> Get
            Return _Selected
        End Get
    End Property
    ''' <summary>
    ''' No event is raised.
    ''' </summary>
    Public Overridable Sub SetSelected(value As Boolean) Implements INTERFACEs.IOsiChannel.SetSelected
        If _Selected = value Then Exit Sub
        _Selected = value
    End Sub

#End Region

#Region "RangeXcounted"

    ''' <summary>
    ''' _forceNextSetXXX forces the change even when the mode is unchanged. The zoom is unfrozen,
    ''' the mode set and the total clip shown. Points are cleared only when resetting the shift to 0
    ''' actually changed it and was not cancelled. The event comes last.
    ''' </summary>
    Public Overridable Sub SetRangeXcounted(value As Boolean) Implements INTERFACEs.IOsiChannel.SetRangeXcounted
        If _forceNextSetXXX Then
            'true änderungen erzwingen
        ElseIf RangeXcounted = value Then
            Exit Sub
        End If
        SetZoomFreezed(False)
        CType(_carSystem, OsiChannelClass).RangeXcounted = value

        ShowTotalClip()

        If SetRangeXshift(0) Then ClearPointArray()

        OnRangeXcountedChanged(System.EventArgs.Empty)
    End Sub

    Public Overridable Property RangeXcounted As Boolean _
      Implements IChannelCarSystem.RangeXcounted,
                 IOsiChannel.RangeXcounted
        <DebuggerNonUserCode()> Get
            Return CType(_carSystem, OsiChannelClass).RangeXcounted
        End Get
        Set(value As Boolean)
            SetRangeXcounted(value)
        End Set
    End Property

#End Region

#Region "RangeXstartDate"

    ''' <summary>
    ''' Counted mode reports EmptyDate, which makes SetSample(date, y) fall back to counting and
    ''' makes ShiftSamples throw.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXstartDate As Date Implements IChannelCarSystem.RangeXstartDate
        Get
            If RangeXcounted Then Return Constants.EmptyDate
            Return MyBase.RangeXstartDate
        End Get
    End Property

    ''' <summary>
    ''' Width of the base X range; RangeX uses 0..this width in counted mode.
    ''' </summary>
    Protected Overridable ReadOnly Property rangeXwidthWhenCounted As Integer
        Get
            Return MyBase.RangeX.Diff
        End Get
    End Property

#End Region

#Region "RangeXdata"

    Public Overridable ReadOnly Property RangeXbase As RangeF Implements INTERFACEs.IOsiChannel.RangeXbase
        Get
            Return MyBase.RangeX
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXstartDatebase As Date Implements INTERFACEs.IOsiChannel.RangeXstartDatebase
        Get
            ' Reads the unshifted start date from the car system when it is an OsiChannelClass,
            ' otherwise from the base.
            If TypeOf _carSystem Is OsiChannelClass Then
                Return CType(_carSystem, OsiChannelClass).RangeXstartDateBase
            End If
            Return MyBase.RangeXstartDate
        End Get
    End Property

    ''' <summary>
    ''' Base scaling data with the counted flag, pen color and current shift set for axis drawing.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXdata As ScalingData Implements IChannelCarSystem.RangeXdata
        Get
            Dim returnValue = MyBase.RangeXdata
            returnValue.Counted = Me.RangeXcounted
            returnValue.ForeColor = Pen.Color
            returnValue.Shift = RangeXshift
            Return returnValue
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYdata As ScalingData Implements IChannelCarSystem.RangeYdata
        Get
            Dim returnValue = MyBase.RangeYdata
            returnValue.ForeColor = Pen.Color
            Return returnValue
        End Get
    End Property

#End Region

#Region "RangeXshiftShadow"

    Public Property RangeXshiftShadow As Double _
        Implements IOsiChannel.RangeXshiftShadow
        Get
            ' Gives -1 when IsCritical reports True.
            If IsCritical() Then Return -1
            Return CType(CarSystemImpl, OsiChannelClass).RangeXshiftShadow
        End Get
        Set(value As Double)
            SetRangeXshiftShadow(value)
        End Set
    End Property

    Public Sub SetRangeXshiftShadow(value As Double) Implements INTERFACEs.IOsiChannel.SetRangeXshiftShadow
        CheckIfCritical()
        CType(CarSystemImpl, OsiChannelClass).RangeXshiftShadow = value
    End Sub

    Public ReadOnly Property RangeXshiftShadowingRunning As Boolean Implements INTERFACEs.IOsiChannel.RangeXshiftShadowingRunning
        Get
            If IsCritical() Then Return False
            Return CType(CarSystemImpl, OsiChannelClass).RangeXshiftShadowingRunning
        End Get
    End Property

    Public ReadOnly Property RangeXshiftShadowingVisible As Boolean Implements INTERFACEs.IOsiChannel.RangeXshiftShadowingVisible
        Get
            If IsCritical() Then Return False
            Return CType(CarSystemImpl, OsiChannelClass).RangeXshiftShadowingVisible
        End Get
    End Property

    ''' <summary>
    ''' Span of past points ShiftPointArray keeps before the window start when PointHistoryVisible
    ''' is True; 0 when critical.
    ''' </summary>
    Public Property PointHistoryInterval As Double Implements INTERFACEs.IOsiChannel.PointHistoryInterval
        Get
            If IsCritical() Then Return 0
            Return CType(CarSystemImpl, OsiChannelClass).PointHistoryInterval
        End Get
        Set(value As Double)
            SetPointHistoryInterval(value)
        End Set
    End Property

    Public ReadOnly Property PointHistoryVisible As Boolean Implements INTERFACEs.IOsiChannel.PointHistoryVisible
        Get
            If IsCritical() Then Return False
            Return CType(CarSystemImpl, OsiChannelClass).PointHistoryVisible
        End Get
    End Property
    Public Sub SetPointHistoryInterval(value As Double) Implements INTERFACEs.IOsiChannel.SetPointHistoryInterval
        CheckIfCritical()
        CType(CarSystemImpl, OsiChannelClass).PointHistoryInterval = value
    End Sub

#End Region

#Region "SampleRate "
    Friend Sub setStateSampleRate()
        If _rate Is Nothing Then Exit Sub

        ' Rounded to one decimal with banker's rounding: 12.25 → 12.2 and 12.75 → 12.8.
        _sampleRate = Math.Round(_rate.GetRate(), 1, MidpointRounding.ToEven)
    End Sub
    Public ReadOnly Property SampleRate As Double Implements IOsiChannel.SampleRate
        Get
            If _rate Is Nothing Then Return 0
            ' A negative rate is reported as 0.
            If _sampleRate < 0 Then Return 0
            Return _sampleRate
        End Get
    End Property
#End Region

#Region "SampleDate (remarque the Date)"

    <Obsolete("This Methode is not implemented. Use instead IOsiControl.SpreadSample()")>
    Public Overridable Sub SpreadSample(sampleDate As Date, y As Single) Implements IChannelCarSystem.SpreadSample, INTERFACEs.IOsiChannel.SpreadSample
        ' Always throws; samples must go through IOsiControl.SpreadSample.
        Throw New ExAccessDeniedException(New Exception _
                                        ("This Methode is not implemented. Use instead IOsiControl.SpreadSample()"))
    End Sub

    Public Overridable Sub SetSample(y As Single) Implements IChannelCarSystem.SetSample, INTERFACEs.IOsiChannel.SetSample
        ' Counted stepping: the next X is xCur + 1 held in an Integer, so xCur 41 gives 42.
        Dim x As Integer = xCur + 1
        SetSample(x, y)
    End Sub

    Public Overridable Sub SetSample(sampleDate As Date, y As Single) Implements IChannelCarSystem.SetSample, INTERFACEs.IOsiChannel.SetSample

        ' An empty start date means counted stepping. Otherwise a date before the start is clamped
        ' to the start, giving X 0; a start of 10:00:00.000 and a sample at 10:00:02.250 give X
        ' 2250.
        If RangeXstartDate = Constants.EmptyDate Then
            SetSample(y)
        Else
            If sampleDate < RangeXstartDate Then sampleDate = RangeXstartDate
            Dim x As Double = GetElapsedMilliseconds(sampleDate)
            SetSample(x, y)
        End If

    End Sub

    ''' <summary>
    ''' Adds the sample (x, y) as the current point, then moves the window and reports it.
    ''' </summary>
    Public Overridable Sub SetSample(x As Double, y As Single) Implements INTERFACEs.IOsiChannel.SetSample
        ' The point is added before HandleSampled runs, because HandleSampled reads xCur from this
        ' new sample.
        _curSample = New OsiPointF(x, y)
        _PointCollection.Add(_curSample)
        HandleSampled()
    End Sub

    ''' <summary>
    ''' Compares xCur with the current shifted RangeX, swapped to ascending if reversed. Below the
    ''' window, the window restarts and the shift goes to 0. Past the end, the shift advances when a
    ''' history board is kept, otherwise the window restarts with the last two points. Inside the
    ''' window, no shift changes.
    ''' </summary>
    Protected Sub HandleSampled()

        Dim shift = RangeXshift
        Dim rx = RangeX

        If rx.Diff < 0 Then rx.Reverse()

        If rx.MinExceeded(xCur) Then
            ClearClipBoard()
            SetRangeXshift(0)


        ElseIf rx.MaxExceeded(xCur) Then
            If MaintainHistoryBoard Then
                Dim grids As Double()
                Dim fromindex As Integer = 0
                ' fromindex becomes the last grid index, or two fewer when RangeXgridCount is not
                ' positive, and stays 0 when there are no grids.
                grids = GetGridsX()
                If grids IsNot Nothing Then
                    If RangeXgridCount > 0 Then
                        fromindex = grids.Length - 1
                    Else
                        fromindex = grids.Length - 1 - 2
                    End If
                End If
                Dim _rangeX As New RangeF(0, rx.Diff) 'ohne maxGridX

                ' Example: window width 5000, xCur 5200, 6 grids with RangeXgridCount > 0 so
                ' fromindex 5, history count 2 and GetGridX 1000 give a shift of 200 + (5 − 2) ×
                ' 1000 = 3200. With a history count of 5 or more the shift is just 200 + 1 = 201.
                shift = xCur - _rangeX.Max


                If RangeXgridHistoryBoardCount >= fromindex Then
                    shift += 1
                Else
                    shift += (fromindex - RangeXgridHistoryBoardCount) * GetGridX()
                End If

                ' Besides moving the window, SetRangeXshift trims points that fall before it,
                ' unless a handler cancels.
                SetRangeXshift(shift)

                grids = Nothing
            Else
                ClearClipBoardAndShowLast2PointsAtStart()
            End If

        End If

        ' While ShiftSamples runs, the window moves but Sampled is not raised.
        If _shiftSamples_x > -1 Then Exit Sub
        OnSampled(New OsiChannelSampleEventArgs(Me, pCur))

    End Sub

    ''' <summary>
    ''' gets the elapsed milliseconds since 0
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElapsedMilliseconds(sampleDate As Date) As Long Implements INTERFACEs.IOsiChannel.GetElapsedMilliseconds
        ' CLng rounds the milliseconds to the nearest whole number; dates before RangeXstartDate
        ' give negative values.
        Dim tss As TimeSpan = sampleDate - RangeXstartDate
        Return CLng(tss.TotalMilliseconds)
    End Function

#End Region

#Region "Sample events"

    ''' <summary>
    ''' fired when a point is added only if ShiftSamples is not running
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <DebuggerNonUserCode()>
    Protected Overridable Sub OnSampled(e As OsiChannelSampleEventArgs)
        RaiseEvent _Sampled(Me, e)
    End Sub
    Public Event _Sampled As IOsiChannel._SampledEventHandler Implements IOsiChannel._Sampled

#End Region

#Region "OsiPoints"

    Public Overridable Property Points As OsiChannelPointCollection Implements INTERFACEs.IOsiChannel.Points
        <DebuggerNonUserCode()> Get
            ' The live collection is returned, not a copy.
            Return _PointCollection
        End Get
        Set(value As OsiChannelPointCollection)
            SetPoints(value)
        End Set
    End Property

    Public Overridable Sub SetPoints(value As OsiChannelPointCollection) Implements INTERFACEs.IOsiChannel.SetPoints
        ' Only the reference is replaced; the old collection is neither cleared nor disposed, and
        ' _curSample is unchanged.
        If _PointCollection Is value Then Exit Sub
        _PointCollection = value
    End Sub

    Public Overridable ReadOnly Property PointCount As Integer Implements INTERFACEs.IOsiChannel.PointCount
        <DebuggerNonUserCode()> Get
            If _PointCollection Is Nothing Then Return 0
            Return _PointCollection.Count
        End Get
    End Property

    Public Overridable ReadOnly Property Point(index As Integer) As OsiPointF Implements IChannelCarSystem.Point, INTERFACEs.IOsiChannel.Point
        Get
            Return Point(index, RangeXcounted, Not RangeXshift = 0)

        End Get
    End Property

    Public Overridable ReadOnly Property Point(index As Integer, rangeXcounted As Boolean, rangeXshift As Boolean) As OsiPointF Implements IChannelCarSystem.Point, INTERFACEs.IOsiChannel.Point
        Get

            If _PointCollection Is Nothing Then Return Nothing
            Return _PointCollection(index, rangeXcounted, CInt(rangeXshift))
        End Get
    End Property

#Region "PointArray"


    Public Overridable ReadOnly Property PointArray As OsiPointF() Implements INTERFACEs.IOsiChannel.PointArray
        Get
            ' The whole collection, from index 0 to Count − 1, converted with the current stepped,
            ' counted and shift settings; Nothing when there is no collection.
            If _PointCollection Is Nothing Then Return Nothing
            Return CType(_PointCollection,
                         OsiChannelPointCollection).ToArray(0, _PointCollection.Count - 1, RangeXstepped,
                                                            RangeXcounted, RangeXshift)
        End Get
    End Property

#End Region

#End Region

#Region "xCur yCur pCur"

    Public Overridable ReadOnly Property xCur As Double Implements INTERFACEs.IOsiChannel.xCur
        Get
            ' During ShiftSamples, xCur reports the target time's X instead of the last sample. -1
            ' marks "not running", which cannot collide with a real value because ShiftSamples
            ' rejects dates before the start, so elapsed time is never negative.
            If _shiftSamples_x > -1 Then Return _shiftSamples_x
            Return _curSample.X
        End Get
    End Property

    Public Overridable ReadOnly Property yCur As Single Implements INTERFACEs.IOsiChannel.yCur
        Get
            Return _curSample.Y
        End Get
    End Property

    Public Overridable ReadOnly Property pCur As OsiPointF Implements INTERFACEs.IOsiChannel.pCur
        Get
            Return _curSample
        End Get
    End Property

#End Region

#Region "Carsystem "


    Public Overrides Function CreateCarSystem() As ICarSystem
        ' Every CType(..., OsiChannelClass) cast in the channel relies on the car system being
        ' this type.
        Return New OsiChannelClass
    End Function

#End Region

#Region " RangeX procedures "

    ''' <summary>
    ''' The value is reduced by RangeXspread and has the shift removed before the base stores it;
    ''' the RangeX getter adds the shift back.
    ''' </summary>
    Public Overrides Function SetRangeX(value As RangeF) As Boolean
        ' RangeX ist spiegelverkehrt
        _xCcRequired = True
        value -= RangeXspread
        SetRangeX = MyBase.SetRangeX(value.Shift(-RangeXshift))
        _xCcRequired = False
    End Function

    Public Overrides Sub SetRangeXtimeSpan(value As TimeSpan)
        ' The X range becomes 0 up to the span in milliseconds without removing the shift, so 5
        ' seconds gives 0..5000.
        _xCcRequired = True
        Dim rx As New RangeF(0, value.TotalMilliseconds)
        MyBase.SetRangeX(rx)
        _xCcRequired = False
    End Sub


    Public Overrides Function SetRangeXzoom(value As RangeF) As Boolean
        ' Only a zoom set while a range setter runs gets value.Shift(RangeXshift); values from
        ' other callers go to the base unchanged.
        If _xCcRequired Then value.Shift(RangeXshift)
        Return MyBase.SetRangeXzoom(value)
    End Function

    Public Overrides ReadOnly Property RangeXzoomed As Boolean
        Get
            Return MyBase.RangeXzoomed
        End Get
    End Property


#End Region

#Region "RangeXshift"

    ''' <summary>
    ''' Returns False when the value is unchanged or a handler cancels it, in which case the
    ''' previous shift is restored. Returns True after storing the shift and trimming points;
    ''' SetRangeXcounted clears points only on True.
    ''' </summary>
    Public Function SetRangeXshift(value As Double) As Boolean Implements INTERFACEs.IOsiChannel.SetRangeXshift

        CheckIfCritical()

        If value = RangeXshift Then Return False

        Dim previous = RangeXshift
        CType(CarSystemImpl, OsiChannelClass).SetRangeXshift(value)

        If OnShiftChanged(New OsiChannelShiftChangedEventArgs(Me, value)) Then
            CType(CarSystemImpl, OsiChannelClass).SetRangeXshift(previous)
            Return False
        End If


        ShiftPointArray()

        Return True

    End Function


    ''' <summary>
    ''' Raised under the lock, just before points are removed.
    ''' </summary>
    Friend Event _shiftPointArrayBegin(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' shift by deleting points with X-value less than rangeX.Min - shift
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ShiftPointArray()
        Try
            If _PointCollection Is Nothing Then Exit Sub
            If _PointCollection.RemoveBlocked Then Exit Sub

            ' Same lock as ClearPointArray, so clearing and trimming never overlap.
            SyncLock Me

                ' With fewer than two points there is nothing to trim.
                If PointCount < 2 Then Exit Sub

                Dim lookahead As Double
                If RangeXstartDate = Constants.EmptyDate Then
                    lookahead = 2 'wenn keine Zeit angegeben (null) sind, nehme 2
                Else
                    lookahead = 2
                End If

                Dim shiftRange = Me.RangeX
                Dim removePointAtIndex As New List(Of Double)

                Dim point1BigerMin As Boolean
                Dim xN1 As Double
                Dim xN2 As Double

                ' With history, the window start is moved back by the interval minus the window
                ' width, but not below 0: a window of 10000..15000 with an interval of 8000 keeps
                ' points from 7000.
                Dim withHistory = PointHistoryVisible
                If withHistory Then
                    ' While shadowing runs, the unshifted base range moved by the base shift is
                    ' used instead of RangeX.
                    If RangeXshiftShadowingRunning Then
                        shiftRange = RangeXbase
                        shiftRange.Shift(RangeXshiftBase)
                    End If
                    shiftRange.Min -= (PointHistoryInterval - Math.Abs(shiftRange.Diff))
                    If shiftRange.Min < 0 Then shiftRange.Min = 0
                End If

                ' The loop runs from 0 to PointCount − 2 so that index i + 1 stays in range.
                For i As Double = 0 To PointCount - lookahead


                    If withHistory Then
                        xN1 = _PointCollection(CInt(i + 0), RangeXcounted, _LastRangeXshift - 1).X
                        point1BigerMin = shiftRange.MinExceeded(xN1)
                    Else
                        ' Without history, point i is removed only if point i + 1 is also before
                        ' the window, so the last point before the window survives and the line
                        ' still enters at the left edge.
                        xN1 = _PointCollection(CInt(i + 0), RangeXcounted, _LastRangeXshift - 1).X
                        xN2 = _PointCollection(CInt(i + 1), RangeXcounted, _LastRangeXshift - 1).X
                        point1BigerMin = shiftRange.MinExceeded(xN1) AndAlso shiftRange.MinExceeded(xN2)
                    End If

                    ' Only a leading run is collected; the scan stops at the first point to keep.
                    If Not point1BigerMin Then Exit For
                    removePointAtIndex.Add(i)
                Next

                If Not _PointCollection.RemoveBlocked Then
                    RaiseEvent _shiftPointArrayBegin(Me, System.EventArgs.Empty)
                    Try
                        _PointCollection.Removing = True

                        'for elimination purposes always the last piont have to be omitted, else it would flicker the line
                        ' bei 30 punkten mit 12 nicht angezeigten wäre es nicht möglich 12 punkte zu löschen 18 waere maximum
                        If removePointAtIndex.Count = _PointCollection.Count _
                           OrElse (Not withHistory AndAlso removePointAtIndex.Count = _PointCollection.Count - 1) Then
                            ' Exit Sub here still runs the Finally, which resets Removing, and
                            ' releases the lock, but it skips the _LastRangeXshift update.
                            If _PointCollection.RemoveBlocked Then
                                My.Application.Log.WriteEntry("ShiftPoints is being ignored because Points are blocked !")
                                Exit Sub
                            End If
                            ' Taken when the run covers every point, or every point but one
                            ' without history.
                            _PointCollection.Clear() 'alles wird geloescht
                        Else
                            ' Removes from the highest index down, so the lower indexes still to
                            ' be removed keep their positions.
                            For i As Integer = removePointAtIndex.Count - 1 To 0 Step -1

                                If _PointCollection.RemoveBlocked Then
                                    My.Application.Log.WriteEntry("ShiftPoints is being ignored because Points are blocked !")
                                    Exit Sub
                                End If

                                _PointCollection.RemoveAt(CInt(removePointAtIndex(i)))
                            Next
                        End If
                    Finally
                        _PointCollection.Removing = False
                    End Try
                End If
                removePointAtIndex = Nothing
                ' Remembers the shift used, which the next call passes when reading point X
                ' values.
                _LastRangeXshift = RangeXshift

            End SyncLock

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown.
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private _LastRangeXshift As Double
#End Region

#Region "RangeY procedures "

    ''' <summary>
    ''' The Y shift is removed before the base stores the range, and the RangeY getter adds it back.
    ''' </summary>
    Public Overrides Function SetRangeY(value As RangeF) As Boolean
        _yCcRequired = True
        SetRangeY = MyBase.SetRangeY(value.Shift(-RangeYshift))
        _yCcRequired = False
    End Function

    Public Overrides ReadOnly Property RangeY As RangeF
        Get
            Return MyBase.RangeY.Shift(RangeYshift)
        End Get
    End Property

    Public Overrides Sub SetRangeYtimeSpan(value As TimeSpan)
        _yCcRequired = True
        ' The Y range becomes 0 up to the span in milliseconds, with no shift removed.
        Dim ry As New RangeF(0, value.TotalMilliseconds)
        MyBase.SetRangeY(ry)
        _yCcRequired = False
    End Sub

    Public Overrides Function SetRangeYzoom(value As RangeF) As Boolean
        ' Only a zoom set while a Y range setter runs gets the Y shift applied.
        If _yCcRequired Then value.Shift(RangeYshift)
        Return MyBase.SetRangeYzoom(value)
    End Function

    Public Overrides ReadOnly Property RangeYzoomed As Boolean
        Get
            Return MyBase.RangeYzoomed
        End Get
    End Property

#End Region

#Region "shiftSamples"

    Public Overridable Sub ShiftSamples() Implements INTERFACEs.IOsiChannel.ShiftSamples
        ' Uses the current time as the target.
        ShiftSamples(DateTime.Now)
    End Sub
    ''' <summary>
    ''' shifts the carsystem to keep the current sample(xCur) available
    ''' </summary>
    ''' <remarks></remarks>
    Private _shiftSamples_x As Double = -1
    ''' <summary>
    ''' Time mode only: an empty start date, as in counted mode, throws, and a date before the start
    ''' throws. The window moves as if a sample at curDate had arrived, without adding a point;
    ''' _shiftSamples_x makes xCur report that X during HandleSampled, and the Finally resets it.
    ''' </summary>
    Public Overridable Sub ShiftSamples(curDate As DateTime) Implements INTERFACEs.IOsiChannel.ShiftSamples

        If RangeXstartDate = Constants.EmptyDate Then Throw New InvalidOperationException
        If curDate < RangeXstartDate Then Throw New ArgumentOutOfRangeException("curDate", "curDate must be between windows start and end date")
        Try
            _shiftSamples_x = GetElapsedMilliseconds(curDate)
            HandleSampled()
        Finally
            _shiftSamples_x = -1
            _shiftingSamples = True
        End Try

    End Sub

    Private _shiftingSamples As Boolean
    Public Overridable ReadOnly Property ShiftingSamples As Boolean Implements INTERFACEs.IOsiChannel.ShiftingSamples
        Get
            Return _shiftingSamples
        End Get

    End Property
#End Region

#Region "PointArrayShiftResolveRequest"

#Region "ArrayTypeArrayListEventHandler"

    Public Overrides ReadOnly Property RangeX As RangeF
        Get
            Dim returnValue As RangeF
            If RangeXcounted Then
                ' Counted mode uses 0 up to the base width; either way the current shift is added.
                returnValue = New RangeF(0, rangeXwidthWhenCounted)
            Else
                returnValue = MyBase.RangeX
            End If

            Return returnValue.Shift(RangeXshift)
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoom As RangeF
        Get
            Return MyBase.RangeXzoom
        End Get
    End Property

    Private _Unique As UniqueState
    Protected Friend Sub SetUnique(value As UniqueState)
        ' Raises _UniqueChanged only when the state changes.
        If _Unique = value Then Exit Sub
        _Unique = value
        OnUniqueChanged(New OsiChannelEventArgs(Me))

    End Sub
    Private Sub IOsiChannel_SetUnique(value As UniqueState) Implements IOsiChannel.SetUnique
        ' The explicit interface member forwards, so interface callers get the same change check
        ' and event.
        Me.SetUnique(value)
    End Sub
    Public Overridable ReadOnly Property Unique As UniqueState Implements IOsiChannel.Unique,
                                                              IChannelCarSystem.Unique
        <DebuggerNonUserCode()> Get
            Return _Unique
        End Get
    End Property

#End Region

#End Region

End Class
