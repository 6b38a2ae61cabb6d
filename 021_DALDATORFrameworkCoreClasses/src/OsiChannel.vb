' Implements a plotting control for one measurement channel that stores sampled points, scrolls
' its x window as new samples arrive and draws the visible part of the curve. Incoming samples go
' through HandleSampled, which decides whether to reset or advance the x shift. A shift change
' goes through SetRangeXshift, which raises the cancelable _ShiftChanged event and then
' ShiftPointArray, which drops points that have scrolled out on the left. DrawChannel
' binary-searches the first and last visible point indices, widens the slice by one point on each
' side and hands it to DrawPoints. Shift, counted-mode, shadow and history values live in an
' OsiChannelClass object reached through CarSystemImpl or _carSystem. CopyChannelTotalViewClip
' temporarily overrides bounds, zoom and padding to render the whole channel into a bitmap, and
' restores them in Finally.
#Region " Imports "

Option Strict On
Option Explicit On 
Option Infer On

Imports DALDATOR.Framework.Core.Classes.CarSystemEx
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs

#End Region

Namespace DALDATOR.Framework.Core.Classes

  <Serializable()>
  <DebuggerDisplay("{ToString}")>
  <ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiChannel16x16.png")>
  Partial Public Class OsiChannel
    'Enthält folgende Klassen:
    'OsiChannel(1):DaldatorZoomControl(2):PictureBox
    Inherits DaldatorZoomControl
    Implements IOsiChannel

    ''' <summary>
    ''' Averaging rate source; setStateSampleRate copies its rounded value into _sampleRate. Dispose
    ''' sets it to Nothing, which is why SampleRate and setStateSampleRate check it first.
    ''' </summary>
    Private _rate As New Rate(AvgMode.Mean, 210)
    ''' <summary>
    ''' -1 means inactive. While ShiftSamples runs, it holds the elapsed milliseconds, so xCur
    ''' returns it instead of the last sample's X and HandleSampled skips raising Sampled.
    ''' </summary>
    Private _shiftSamples_x As Double = -1

#Region " Overrides "

    ''' <summary>
    ''' Several defaults are set twice and the later call wins: the history board count ends at 2,
    ''' and the x range ends as a 5000 span starting at construction time rather than 0..100.
    ''' </summary>
    Public Sub New()
      Name = Me.GetType.Name
      Text = ""

      ' Assigning through the Pen property runs SetPen, which also builds the LightPen and raises
      ' _PenChanged.
      Pen = New Pen(Color.Black)

      SetRangeY(New RangeF(-10, +10))
      SetRangeX(New RangeF(0, 100))

      SetRangeXstartDate(Nothing)
      RangeXstepped = No
      RangeXgridHistoryBoardCount = 1

      Visible = Yes
      _Selected = No

      MyBase.SizeMode = PictureBoxSizeMode.Normal
      MyBase.SizeMode = PictureBoxSizeMode.StretchImage

      ' set defaults
      SetRangeXgridHistoryBoardCount(2)

      SetRangeXstartDate(Now)
      SetRangeXtimeSpan(5000.0)

      ' The collection is created only after the ranges are set; outside disposal, the other
      ' members expect _PointCollection to be non-Nothing.
      _PointCollection = New OsiChannelPointCollection()

      Text = Me.GetType.Name

      ' Flags must exist before drawing, because DrawChannel, DrawMouseNeighborPoint and
      ' getBestNeighborPosition all read it.
      ctrFlags()

    End Sub

    ''' <summary>
    ''' Braces are passed as arguments 5 and 6 because literal braces cannot stand unescaped in a
    ''' format string, e.g. "OsiChannel {x=0..5000, y=-10..10}".
    ''' </summary>
    Public Overrides Function ToString() As String
      Return String.Format("{0} {5}x={1}..{2}, y={3}..{4}{6}",
                    Name,
                    RangeXzoom.Min, RangeXzoom.Max, RangeYzoom.Min, RangeYzoom.Max, "{", "}")
    End Function

    ''' <summary>
    ''' The IsDisposed guard makes a repeated call return at once. IsDisposing is set before
    ''' ClearPointArray so that the collection is left as Nothing instead of being recreated; other
    ''' members test for Nothing to detect disposal.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

      If IsDisposed Then Exit Sub

      IsDisposing = Yes

      'Rahmen. Verhindern, dass der Rahmen ausgegraut wird
      _Selected = No

      ClearPointArray()

      MemoryEx.FlushMemory()

      If _LightPen IsNot Nothing Then _LightPen.Dispose()
      _LightPen = Nothing

      ' After this, SampleRate reports 0 and setStateSampleRate does nothing.
      If _rate IsNot Nothing Then _rate.Dispose()
      _rate = Nothing

      disposeFlags()

      MyBase.Dispose(disposing)

    End Sub

    ''' <summary>
    ''' Replaces all points with the array contents and makes its last element the current sample.
    ''' With Nothing or an empty array, the collection stays empty and _curSample keeps the value
    ''' ClearPointArray reset it to. Sampled is raised in both cases.
    ''' </summary>
    Public Overridable Overloads Sub SetPointArray(value() As OsiPointF)

      ClearPointArray()

      If value IsNot Nothing Then _PointCollection.AddRange(value)
      If value IsNot Nothing AndAlso value.Length > 0 Then _curSample = value(value.Length - 1)

      OnSampled(New OsiChannelSampleEventArgs(Me, New OsiPointF(xCur, yCur)))

    End Sub

    ''' <summary>
    ''' Reads the last two points before ClearClipBoard discards them, then re-adds them. Example
    ''' with zoom width 500: if p1.X=900 and p2.X=1000, the distance 100 fits, so both are kept and
    ''' the shift drops by 100. If p1.X=0 and p2.X=1000, the distance 1000 exceeds 500, so only p2
    ''' remains.
    ''' </summary>
    Public Sub ClearClipBoardAndShowLast2PointsAtStart()

      Dim p1, p2 As OsiPointF

      Dim lResume As Boolean = PointCount > 1

      If lResume Then
        p1 = _PointCollection(PointCount - 2, RangeXcounted, RangeXshift)
        p2 = _PointCollection(PointCount - 1, RangeXcounted, RangeXshift)
      End If

      ClearClipBoard()

      If Not lResume Then Exit Sub

      ' Two identical points collapse into one, so the line has no zero-length segment.
      If p1 = p2 Then
        ClearPointArray()
        _PointCollection.Add(p2)
        Exit Sub
      End If

      _PointCollection.Add(p1)
      _PointCollection.Add(p2)

      ' CType to Integer rounds to the nearest even integer, e.g. 100.5 becomes 100 and 101.5
      ' becomes 102.
      Dim distance = CType(Math.Abs(p2.X - p1.X), Integer)
      If distance > RangeXzoom.Diff Then
        'ClipBoard mindestens eine Page voll machen. Nur den letzten Punkt behalten
        ClearPointArray()
        _PointCollection.Add(p2)
      Else
        'Distance zwischen den beiden Punkten auf dem Clipboard belassen.
        SetRangeXshift(RangeXshift - distance)
      End If

    End Sub

    ''' <summary>
    ''' Does nothing when there are no points. Otherwise it moves the x shift to the current
    ''' sample's x and then empties the collection. The points are cleared even if a ShiftChanged
    ''' handler cancels the shift. SetRangeXshift runs ShiftPointArray before the clear.
    ''' </summary>
    Public Overridable Sub ClearClipBoard()

      If PointCount = 0 Then Exit Sub

      If RangeXstartDate = Nothing Then
        SetRangeXshift(xCur)
        ClearPointArray()
      Else
        SetRangeXshift(xCur)
        ClearPointArray()

      End If

    End Sub

    ''' <summary>
    ''' Disposes the old collection and, outside disposal, replaces it with a new empty one. Anyone
    ''' still holding the object returned by Points is left with a disposed collection.
    ''' RemoveBlocked is reset first so the Clear call is not held back by an earlier block.
    ''' </summary>
    Public Sub ClearPointArray()

      If Not _PointCollection Is Nothing Then
        _PointCollection.RemoveBlocked = No
        _PointCollection.Clear()
        _PointCollection.Dispose()
      End If

      _PointCollection = Nothing

      _curSample = Nothing

      If IsDisposing Then Exit Sub

      _PointCollection = New OsiChannelPointCollection

    End Sub

    ''' <summary>
    ''' Axis label colours follow Pen, so they show the LightPen colour while light-pen drawing is
    ''' active.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXforeColor() As Color
      Get
        Return Pen.Color
      End Get
    End Property

    Public Overrides ReadOnly Property RangeYforeColor() As Color
      Get
        Return Pen.Color
      End Get
    End Property

    Public Overrides Function ShowTotalClip() As Boolean
      Return MyBase.ShowTotalClip
    End Function

    ''' <summary>
    ''' Records the shift at mouse press so ZoomNetStartPoint can move the zoom rectangle's start by
    ''' however far the data has scrolled since.
    ''' </summary>
    Private Sub OsiChannel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
      _xMouseShift = RangeXshift
    End Sub

    Public Overrides ReadOnly Property ZoomNetStartPoint() As OsiPointF
      Get
        If Not ZoomNetRunning Then Return MyBase.ZoomNetStartPoint
        ' Example: a shift of 1000 at press and 1300 now moves the start point 300 to the right,
        ' keeping it on the same data.
        Return MyBase.ZoomNetStartPoint + New OsiPointF(RangeXshift - _xMouseShift, 0)
      End Get
    End Property

    Public Overrides ReadOnly Property ZoomNetCurPoint() As OsiPointF
      Get
        If Not ZoomNetRunning Then Return MyBase.ZoomNetCurPoint
        Return GetMousePoint(True, False)
      End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomMinDif() As Integer
      Get
        ' In counted mode any zoom width down to zero is accepted.
        If RangeXcounted Then Return 0
        Return MyBase.RangeXzoomMinDif
      End Get
    End Property

    Private _backupCopyClipMousePointSample As OsiSampleData
    ''' <summary>
    ''' Never assigned, so it keeps its type's default value; ResetCopyClipMousePointSample uses it
    ''' to blank the backup.
    ''' </summary>
    Private ReadOnly _backupEmptyClipMousePointSample As OsiSampleData

    ''' <summary>
    ''' Captures the sample nearest the mouse and marks it as available. It stays in use for copies
    ''' until ResetCopyClipMousePointSample is called.
    ''' </summary>
    Public Overridable Function BackupCopyClipMousePointSampleData() As Boolean
      _backupCopyClipMousePointSample = GetMouseNeighborPointSample()
      _backupCopyClipMousePointSampleAvailable = True
      Return Nothing
    End Function

    Public Overridable Sub ResetCopyClipMousePointSample()
      _backupCopyClipMousePointSample = _backupEmptyClipMousePointSample
      _backupCopyClipMousePointSampleAvailable = False
    End Sub

    Public Overridable ReadOnly Property BackupCopyClipMousePointSample As OsiSampleData
      Get
        Return _backupCopyClipMousePointSample
      End Get
    End Property

    Private _backupCopyClipMousePointSampleAvailable As Boolean
    Public Overridable ReadOnly Property BackupCopyClipMousePointSampleAvailable As Boolean
      Get
        Return _backupCopyClipMousePointSampleAvailable
      End Get
    End Property

    ''' <summary>
    ''' On the first copy without a backup, the mouse neighbour sample is captured here.
    ''' DrawMouseNeighborPoint with copyingClip set then shows that fixed sample instead of one that
    ''' follows the live mouse position.
    ''' </summary>
    Public Overrides Function CopyClip(imageWidth As UInt16, imageHeight As UInt16, backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap

      If Not BackupCopyClipMousePointSampleAvailable Then
        'Funktioniert nur, wenn BackupCopyClipMousePointSampleAvailable On ist!
        'Macht somit nur Sinn im Rahmen der Mass-Channel-Situation, wenn die Maus stehen bleibt.
        'Jeder Channel wertet eigenständig verschiedene Punkte, um vergrößernd anzuzeigen.
        '^Dieser gesicherte Punkt kann genau hier gesichert werden!
        BackupCopyClipMousePointSampleData()
      End If

      Return MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)

    End Function

    ''' <summary>
    ''' Renders the whole unzoomed channel into a bitmap of the given size and returns it. A zero
    ''' width or height returns Nothing. Drawing errors are logged, not rethrown, so the partly
    ''' drawn image is still returned.
    ''' </summary>
    Public Overridable Function CopyChannelTotalViewClip(imageWidth As UInt16, imageHeight As UInt16,
                                                         Optional userImage As Bitmap = Nothing) As Bitmap

      If imageWidth < 1 Then Return Nothing
      If imageHeight < 1 Then Return Nothing

      ' The previous flag is saved and restored in the outer Finally, so a copy started inside
      ' another copy does not end the outer one's suppression of zoom events.
      Dim lCopyingClip = _copyingClip

      Try
        _copyingClip = Yes
        _copyingChannelTotalViewClip = Yes

        'Rettung der Werte
        Dim lAutoSize = AutoSize
        ' Every setting changed below is saved here so the Finally block can put it back.
        Dim lCarSysBounds = CarSysBounds
        Dim lRangeXzoom = RangeXzoom
        Dim lRangeXzoomed = RangeXzoomed
        Dim lRangeYzoom = RangeYzoom
        Dim lRangeYzoomed = RangeYzoomed
        Dim lCarSysPadding = CarSysPadding

        SetAutoSize(No)
        ' The bounds match the image, e.g. a 200x100 image gives Rectangle(0, 0, 199, 99). Zoom is
        ' reset to the full ranges only if it was zoomed, so the whole channel fills the bitmap.
        SetCarSysBounds(New Rectangle(0, 0, imageWidth - 1, imageHeight - 1))
        If lRangeXzoomed Then SetRangeXzoom(RangeX)
        If lRangeYzoomed Then SetRangeYzoom(RangeY)
        SetCarSysPadding(New Padding(0))

        Try

          ' A caller-supplied non-empty image is drawn over as is; otherwise a transparent image
          ' of the requested size is created.
          If BitmapEx.IsEmptyOrNull(userImage) Then
            'rückgabe image ist immer transparent und auf der grösse imageWidth / imageHeight
            userImage = CreateTransparentImage(imageWidth, imageHeight)
          End If

          'ZeichnungsContext zwischen speichern
          Using newGraphic As Graphics = Graphics.FromImage(userImage)


            ' Redirects the following drawing calls to the image's graphics context.
            SetGraphics(newGraphic)

            ' DrawChannel passes Not _copyingChannelTotalViewClip to DrawPoints, so this render
            ' uses the copy-mode variant.
            DrawChannel()

          End Using

        Catch ex As Exception
          My.Application.Log.WriteEntry(String.Format("@{0}:   {1}", DateTime.Now.ToLongTimeString, ex.Message & vbCrLf & vbCrLf & ex.ToString()), TraceEventType.Error)
        Finally
          'Initialzustand wieder herstellen
          SetCarSysBounds(lCarSysBounds)
          ' Zoom is restored under the same conditions it was changed, so an unzoomed channel is
          ' left unzoomed.
          SetAutoSize(lAutoSize)
          If lRangeXzoomed Then SetRangeXzoom(lRangeXzoom)
          If lRangeYzoomed Then SetRangeYzoom(lRangeYzoom)
          SetCarSysPadding(lCarSysPadding)
        End Try

        Return userImage

      Finally
        _copyingClip = lCopyingClip
        ' Unlike _copyingClip, this flag is cleared rather than restored.
        _copyingChannelTotalViewClip = No
      End Try

    End Function

    Protected Overrides Sub OnZoomRangeChanged(e As AxisEventArgs)
      ' While a copy runs, the temporary zoom changes made for rendering are not passed on to
      ' listeners.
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

    ''' <summary>
    ''' Supplies the OsiChannelClass that every DirectCast on CarSystemImpl and _carSystem in this
    ''' class expects; an override returning another type would make those casts throw
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Function CreateCarSystem() As ICarSystem
      Return New OsiChannelClass()
    End Function

#End Region

#Region " Channel "

#Region " Files "

    ''' <summary>
    ''' Methode, die es erlaubt, durch Übergabe den letzen Punkt markieren oder nicht.
    ''' </summary>
    ''' <param name="pointMarked">Punkt markieren True oder False</param>
    Public Overridable Sub DrawChannel(pointMarked As Boolean)
      ' Goes through PointMarked, which raises _PointMarkedChanged on a change; the new value
      ' stays set after drawing.
      Me.PointMarked = pointMarked
      DrawChannel()
    End Sub

    ''' <summary>
    ''' Zeichnet den Stream zwischen Punkt A und B, DrawChannelBegin ... DrawChannelEnd
    ''' Zwischen den werden zwei Punkte zusätzlich gezeichnet
    ''' </summary>
    Public Overridable Sub DrawChannel()

      ' Points is Nothing after disposal.
      If Points Is Nothing Then Exit Sub 'Without no point to draw

      'Clipping von außen nach innen
      '.---.--------.--.-------.-.----.
      'A   '        '  '       ' '
      '    '--------' .'-------' '
      '    A        B             '

      Dim iA = CType(GetRangeXminNeighborPointIndex(), Integer)
      ' In counted mode the zoom bounds are used directly as indices; otherwise each bound is
      ' located by binary search over point x values.
      Dim iB = CType(GetRangeXmaxNeighborPointIndex(), Integer)

      ' -1 means no matching point, so nothing is drawn and neither the Begin nor the End event is
      ' raised.
      If iA = -1 Then Exit Sub
      If iB = -1 Then Exit Sub

      If RangeXstepped Then iB += iB

      'Entfernung vom linken Anzeigenanfang.  A'* Diese Entfernung wird um einen Punkt vergrössert
      iA -= 1             'Clipping: um einen Punkt vergrössern
      ' One extra point on each side lets the segments that cross the left and right edges be
      ' drawn. Example with 50 points: visible indices 10..20 become 9..21, and 0..49 stays 0..49
      ' after clamping.
      If iA < 0 Then iA = 0  'Ohne Übergang, direkter Anfangspunkt des Channels

      'Entfernung vom rechten Anzeigenende.  B'* Diese Entfernung wird um einen Punkt vergrössert
      iB += 1                                    'Clipping: um einen Punkt vergrössern
      If iB > PointCount - 1 Then iB = PointCount - 1 'Ohne Übergang, direkter Endpunkt des Channels

      Try
        ' Begin is raised inside the Try, so End in Finally fires even when drawing throws.
        OnDrawChannelBegin(System.EventArgs.Empty)

        'Punktearray holen
        Dim Points() = Me.Points.ToArray(iA, iB, RangeXstepped, RangeXcounted, RangeXshift)

        'Zeichnungsvorgang im Parent ausführen.
        DrawPoints(Points, Pen, RangeXstepped, PointMarked, Flags, Font, Not _copyingChannelTotalViewClip)

      Catch ex As Exception
        ' The error text is drawn at the top-left of the channel as well as logged, and the
        ' exception goes no further.
        g.DrawString(ex.Message & vbCrLf & vbCrLf & ex.ToString(), Font, Pen.Brush, 0, 0)
        My.Application.Log.WriteEntry(String.Format("@{0}:   {1}", DateTime.Now.ToLongTimeString, ex.Message & vbCrLf & vbCrLf & ex.ToString()), TraceEventType.Error)
      Finally
        'aufruf garbage collector
        If GC.GetTotalMemory(No) > 1073741824.0 Then
          ' After every draw the managed heap size is read without forcing a collection; above the
          ' fixed threshold, a message is written and MemoryEx.FlushMemory runs.
          Console.WriteLine("######## MemoryEx.FlushMemory() wurde ausgelöst. Weil aktuell verbrauchter Speicher {0} ist größer als der geplante Speicher {1}", Basics.BytesToString(GC.GetTotalMemory(No)), Basics.BytesToString(1073741824L))
          MemoryEx.FlushMemory()
        End If
        OnDrawChannelEnd(System.EventArgs.Empty)
      End Try

    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Each event is raised only through its matching protected On… method, which subclasses can
    ''' override.
    ''' </summary>
    Public Event _ShiftChanged As IOsiChannel._ShiftChangedEventHandler Implements IOsiChannel._ShiftChanged
    Public Event _UniqueChanged As IOsiChannel._UniqueChangedEventHandler Implements IOsiChannel._UniqueChanged
    Public Event _DrawChannelBegin As IOsiChannel._DrawChannelBeginEventHandler Implements IOsiChannel._DrawChannelBegin
    Public Event _DrawChannelEnd As IOsiChannel._DrawChannelEndEventHandler Implements IOsiChannel._DrawChannelEnd
    Public Event _RangeXcountedChanged As IOsiChannel._RangeXcountedChangedEventHandler Implements IOsiChannel._RangeXcountedChanged
    Public Event _RangeXsteppedChanged As IOsiChannel._RangeXsteppedChangedEventHandler Implements IOsiChannel._RangeXsteppedChanged
    Public Event _PointMarkedChanged As IOsiChannel._PointMarkedChangedEventHandler Implements IOsiChannel._PointMarkedChanged
    Public Event _PenChanged As IOsiChannel._PenChangedEventHandler Implements IOsiChannel._PenChanged
    Public Event _PenColorChanged As IOsiChannel._PenColorChangedEventHandler Implements IOsiChannel._PenColorChanged
    Public Event _Sampled As IOsiChannel._SampledEventHandler Implements IOsiChannel._Sampled

    ''' <summary>
    ''' Meldet eine Verschiebung. Gibt True zurück, wenn die Verschiebung abgebrochen wurde.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overridable Function OnShiftChanged(ByVal e As OsiChannelShiftChangedEventArgs) As Boolean
      ' Returns e.Cancel after all handlers have run; SetRangeXshift and SetRangeYshift restore
      ' the previous value when it is True.
      RaiseEvent _ShiftChanged(Me, e)
      Return e.Cancel
    End Function

    Protected Overridable Sub OnUniqueChanged(ByVal e As OsiChannelEventArgs)
      RaiseEvent _UniqueChanged(Me, e)
    End Sub

    Protected Overridable Sub OnDrawChannelBegin(ByVal e As System.EventArgs)
      RaiseEvent _DrawChannelBegin(Me, e)
    End Sub

    Protected Overridable Sub OnDrawChannelEnd(ByVal e As System.EventArgs)
      RaiseEvent _DrawChannelEnd(Me, e)
    End Sub

    Protected Overridable Sub OnRangeXcountedChanged(ByVal e As System.EventArgs)
      RaiseEvent _RangeXcountedChanged(Me, e)
    End Sub

    Protected Overridable Sub OnRangeXsteppedChanged(ByVal e As System.EventArgs)
      RaiseEvent _RangeXsteppedChanged(Me, e)
    End Sub

#End Region

#End Region

#Region " Rate "

#Region " Files "

    ''' <summary>
    ''' These overloads funnel into the four-argument version with the pen colour, a transparent
    ''' background, the integer format "0" and live mouse data.
    ''' </summary>
    Public Overridable Sub DrawMouseNeighborPoint()
      DrawMouseNeighborPoint(Pen.Color, Color.Transparent, "0", No)
    End Sub

    Public Overridable Sub DrawMouseNeighborPoint(format As String)
      DrawMouseNeighborPoint(Pen.Color, Color.Transparent, format, No)
    End Sub

    Public Overridable Sub DrawMouseNeighborPoint(format As String, copyingClip As Boolean)
      DrawMouseNeighborPoint(Pen.Color, Color.Transparent, format, copyingClip)
    End Sub

    ''' <summary>
    ''' Marks the sample nearest the mouse with a labelled point and a dotted vertical line across
    ''' the y zoom range. During a copy with a backup available, it uses the saved sample so that
    ''' every channel shows the point captured at copy time.
    ''' </summary>
    Public Overridable Sub DrawMouseNeighborPoint(
                                                  foreColor As Color,
                                                  backGroundColor As Color,
                                                  Optional format As String = "0",
                                                  Optional copyingClip As Boolean = No)

      Dim data As OsiSampleData

      If copyingClip AndAlso BackupCopyClipMousePointSampleAvailable Then
        data = _backupCopyClipMousePointSample
      Else
        data = GetMouseNeighborPointSample()
      End If

      ' OsiSampleData with sampleTime -1 means no neighbour point was found.
      If data.sampleTime = -1 Then Exit Sub 'Tests if a point is available

      'Sind die Werte im Flag-Range dann nicht anzeigen!!
      If Flags.Contains(data.SampleValue) Then Exit Sub

      Dim xText As String
      ' In counted mode the label is the sample time number; otherwise it is the sample's clock
      ' time, e.g. "14:05:09".
      If data.RangeXcounted Then
        xText = CStr(data.sampleTime)
      Else
        xText = String.Format("{0}:{1}:{2}", data.SampleDate.Hour.ToString("00"), data.SampleDate.Minute.ToString("00"), data.SampleDate.Second.ToString("00"))
      End If

      ' The pen is disposed at End Using, so DashStyle can be changed on it without touching the
      ' channel's Pen.
      Using nearPointPencil As New Pen(foreColor, 1)
        'Definiert den zu malenden Farbpunkt

        Dim yText As String = Nothing
        ' An empty or Nothing format suppresses the y label. Otherwise the value gets that format
        ' and the unit, e.g. 3.456 with "0.0" and unit "V" gives "3.5V".
        If Not String.IsNullOrEmpty(format) Then yText = data.SampleValue.ToString(format) & RangeYunit

        ' The point is drawn only when its value lies inside the y zoom, but the vertical line
        ' below is drawn regardless.
        If RangeYzoom.Contains(data.SampleValue) Then DrawPoint(data.sampleTime, data.SampleValue, yText, nearPointPencil, backGroundColor)

        'Senkrechte gepunktete Linie durch den Punkt zeichnen.
        nearPointPencil.DashStyle = Drawing.Drawing2D.DashStyle.Dot
        DrawLine(data.sampleTime, RangeYzoom.Min, data.sampleTime, RangeYzoom.Max, nearPointPencil)

      End Using

    End Sub

#End Region

#End Region

#Region " Light Pen "

    ''' <summary>
    ''' Lässt den Kanal mit dem hellen Stift (Light Pen) zeichnen
    ''' </summary>
    ''' <param name="useLightPen">True oder False</param>
    Public Overridable Sub DrawChannel(markPoints As Boolean, useLightPen As Boolean)
      ' Light-pen mode lasts only for this draw; Finally turns it off even if drawing throws.
      Try
        _useLightPen = useLightPen
        DrawChannel()
      Finally
        _useLightPen = No
      End Try
    End Sub

    ''' <summary>
    ''' Stift des Kanals. Liefert den LightPen, solange er aktiv ist.
    ''' </summary>
    Public Overridable Property Pen() As Pen Implements IOsiChannel.Pen
      Get
        ' Returns the translucent LightPen only while light-pen drawing is active and a LightPen
        ' exists.
        If _useLightPen AndAlso _LightPen IsNot Nothing Then Return _LightPen
        Return _Pen
      End Get
      Set(ByVal value As Pen)
        SetPen(value)
      End Set
    End Property

    ''' <summary>
    ''' Compares by reference, so passing the same Pen object does nothing. Setting PenColor to the
    ''' new pen's own colour makes SetPenColor find no change, so normally only _PenChanged is
    ''' raised. With Nothing, the LightPen is dropped and _PenChanged is still raised.
    ''' </summary>
    Public Overridable Function SetPen(value As Pen) As Boolean

      If _Pen Is value Then Return No

      _Pen = value
      setStateLightPen()

      If Pen IsNot Nothing Then PenColor = Pen.Color

      OnPenChanged(New OsiChannelEventArgs(Me))

      Return Yes

    End Function

    ''' <summary>
    ''' The old LightPen is disposed before it is replaced. Because _LightPen is cleared first, Pen
    ''' here resolves to _Pen even during light-pen drawing. An alpha of 45 out of 255 gives a faint
    ''' version of the pen colour.
    ''' </summary>
    Private Sub setStateLightPen()
      If _LightPen IsNot Nothing Then _LightPen.Dispose()
      _LightPen = Nothing
      If _Pen Is Nothing Then Exit Sub
      _LightPen = New Pen(Color.FromArgb(45, Pen.Color))
    End Sub

    ''' <summary>
    ''' LightPen:
    ''' eine sehr helle Variante der Farbe des Pens.
    ''' </summary>
    Public Overridable ReadOnly Property LightPen() As Pen
      Get
        Return _LightPen
      End Get
    End Property

    Protected Overridable Sub OnPenChanged(ByVal e As OsiChannelEventArgs)
      RaiseEvent _PenChanged(Me, e)
    End Sub

    Protected Overridable Sub OnPenColorChanged(ByVal e As OsiChannelEventArgs)
      RaiseEvent _PenColorChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Gets or sets the color of the pen for the channel
    ''' </summary>
    ''' <returns>The color of the pencil to draw curve the Channel</returns>
    Public Property PenColor() As Color Implements IOsiChannel.PenColor
      Get
        ' With no pen the getter returns the default Color, which equals Color.Empty.
        If Pen Is Nothing Then Return Nothing
        Return Pen.Color
      End Get
      Set(ByVal value As Color)
        SetPenColor(value)
      End Set
    End Property

    ''' <summary>
    ''' Throws when there is no pen. Setting the same colour does nothing unless _forceNextSetXXX is
    ''' set. The colour is changed on the Pen object itself, so everyone sharing that Pen sees it,
    ''' and the LightPen is then rebuilt from it.
    ''' </summary>
    Public Function SetPenColor(value As Color) As Boolean

      If Pen Is Nothing Then Throw New ExNullParamException("Channel.Pen")
      If _forceNextSetXXX Then
        'nothing
      ElseIf Pen.Color = value Then
        Return No
      End If

      Pen.Color = value
      setStateLightPen()
      OnPenColorChanged(New OsiChannelEventArgs(Me))

      Return Yes

    End Function

#End Region

#Region " Shift & Zoom "

#Region " RangeX "

    ''' <summary>
    ''' Raised by ShiftPointArray just before it removes points.
    ''' </summary>
    Friend Event _shiftPointArrayBegin(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Files "

    ''' <summary>
    ''' The base class stores the range without shift, and RangeX adds the shift back. Example with
    ''' a shift of 1000 and no spread: setting 1000..6000 stores 0..5000, and RangeX then reports
    ''' 1000..6000. _xCcRequired is set only around the base call, so SetRangeXzoom can tell it is
    ''' being called from there.
    ''' </summary>
    Public Overrides Function SetRangeX(value As RangeF) As Boolean

      _xCcRequired = Yes
      value -= RangeXspread
      Dim lResume = MyBase.SetRangeX(value.Shift(-RangeXshift))
      _xCcRequired = No

      Return lResume

    End Function

    Public Overrides Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
      _xCcRequired = Yes
      ' A time span gives a base range of 0..TotalMilliseconds, e.g. 5 seconds gives 0..5000.
      MyBase.SetRangeX(New RangeF(0, value.TotalMilliseconds))
      _xCcRequired = No
    End Sub

    Public Overrides Function SetRangeXzoom(value As RangeF) As Boolean
      If _xCcRequired Then value.Shift(RangeXshift)
      Return MyBase.SetRangeXzoom(value)
    End Function


    ''' <summary>
    ''' Writes the new shift into the car system before raising _ShiftChanged so that handlers see
    ''' it. A cancel puts the old value back and returns No. Otherwise ShiftPointArray drops the
    ''' points now outside the window and the method returns Yes. An unchanged value returns No
    ''' without raising the event.
    ''' </summary>
    Public Function SetRangeXshift(ByVal value As Double) As Boolean

      CheckIfCritical()

      If value = RangeXshift Then Return No

      Dim lastValue = RangeXshift

      DirectCast(CarSystemImpl, OsiChannelClass).SetRangeXshift(value)

      If OnShiftChanged(New OsiChannelShiftChangedEventArgs(Me, value)) Then
        DirectCast(CarSystemImpl, OsiChannelClass).SetRangeXshift(lastValue)
        Return No
      End If

      ShiftPointArray()

      Return Yes

    End Function

    Public Overridable ReadOnly Property RangeXshift() As Double
      Get
        ' While IsCritical is true these shift getters report 0 instead of reading the car system.
        If IsCritical() Then Return 0
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeXshift
      End Get
    End Property

    Public Overridable ReadOnly Property RangeXshiftBase() As Double
      Get
        If IsCritical() Then Return 0
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeXshiftBase
      End Get
    End Property

    Public Overridable Property RangeXstepped() As Boolean
      <DebuggerNonUserCode()>
      Get
        Return _RangeXstepped
      End Get
      Set(ByVal value As Boolean)
        SetRangeXstepped(value)
      End Set
    End Property

    ''' <summary>
    ''' Switching step mode also unfreezes the zoom and raises _RangeXsteppedChanged; the same value
    ''' does nothing.
    ''' </summary>
    Public Overridable Sub SetRangeXstepped(value As Boolean)

      If _RangeXstepped = value Then Exit Sub

      SetZoomFreezed(No)
      _RangeXstepped = value
      OnRangeXsteppedChanged(System.EventArgs.Empty)

    End Sub

    Public Overridable ReadOnly Property MaintainHistoryBoard() As Boolean
      Get
        ' A count above zero makes HandleSampled advance the window by grid cells; zero or less
        ' uses ClearClipBoardAndShowLast2PointsAtStart instead.
        Return RangeXgridHistoryBoardCount > 0
      End Get
    End Property

    Public Overridable Property RangeXgridHistoryBoardCount() As Integer
      <DebuggerNonUserCode()>
      Get
        Return _RangeXgridHistoryBoardCount
      End Get
      Set(ByVal value As Integer)
        SetRangeXgridHistoryBoardCount(value)
      End Set
    End Property

    Public Sub SetRangeXgridHistoryBoardCount(value As Integer)
      ' Stores the value without checking it and raises no event.
      _RangeXgridHistoryBoardCount = value
    End Sub

    ''' <summary>
    ''' Switching between counted and time mode unfreezes the zoom, updates the car system and
    ''' resets the shift to 0. The points are cleared only if that reset actually changes the shift
    ''' and is not cancelled, so a channel already at shift 0 keeps its points. _forceNextSetXXX
    ''' forces the whole sequence even when the mode is unchanged.
    ''' </summary>
    Public Overridable Sub SetRangeXcounted(value As Boolean)

      If _forceNextSetXXX Then
        'nothing
      ElseIf RangeXcounted = value Then
        Exit Sub
      End If

      SetZoomFreezed(No)
      DirectCast(_carSystem, OsiChannelClass).RangeXcounted = value
      ShowTotalClip()

      If SetRangeXshift(0) Then ClearPointArray()

      OnRangeXcountedChanged(System.EventArgs.Empty)

    End Sub

    Public Overridable ReadOnly Property RangeXcounted() As Boolean
      <DebuggerNonUserCode()>
      Get
        Return DirectCast(_carSystem, OsiChannelClass).RangeXcounted
      End Get
    End Property

    Public Overrides ReadOnly Property RangeXstartDate() As DateTime
      Get
        ' In counted mode there is no start date; ShiftSamples then throws, and SetSample with a
        ' date falls back to index-based placement.
        If RangeXcounted Then Return Helper.Constants.EmptyDate
        Return MyBase.RangeXstartDate
      End Get
    End Property

    Public Overridable ReadOnly Property RangeXbase() As RangeF
      Get
        ' The base range without counted-mode replacement or shift.
        Return MyBase.RangeX
      End Get
    End Property

    Public Overridable ReadOnly Property RangeXstartDatebase() As DateTime
      Get
        If TypeOf _carSystem Is OsiChannelClass Then Return DirectCast(_carSystem, OsiChannelClass).RangeXstartDateBase
        Return MyBase.RangeXstartDate
      End Get
    End Property

    Public Overrides ReadOnly Property RangeXdata() As ScalingData
      Get
        ' Adds the channel's counted mode, pen colour and shift to the base scaling data for the
        ' axis.
        Dim data = MyBase.RangeXdata
        data.Counted = RangeXcounted
        data.ForeColor = Pen.Color
        data.Shift = RangeXshift
        Return data
      End Get
    End Property

    Public Overrides ReadOnly Property RangeYdata() As ScalingData
      Get
        Dim data = MyBase.RangeYdata
        data.ForeColor = Pen.Color
        Return data
      End Get
    End Property

#Region " RangeXzoomed "

#Region " Files "

    Public Overrides ReadOnly Property RangeXzoomed() As Boolean
      Get
        Return MyBase.RangeXzoomed
      End Get
    End Property


#End Region

#End Region

#Region " RangeX "

#Region " Files "

    ''' <summary>
    ''' Lässt alte Punkte weg
    ''' </summary>
    ''' <remarks>
    ''' Entsorgt die Daten, welche nicht mehr benötigt werden. Löscht die alten Daten des Arrays.
    ''' </remarks>
    Public Overridable Sub ShiftPointArray()
      'FaultTolerance
      Try
        'Disposed obvious?
        If _PointCollection Is Nothing Then Exit Sub

        'DIE PUNKTE SICHERN
        If _PointCollection.RemoveBlocked Then Exit Sub

        ' Returning inside SyncLock releases the lock, so the early exits below need no extra
        ' cleanup.
        SyncLock Me 'Alles synchronisieren, damit kein anderer Thread gleichzeitig die Punkte verändert

          'Punkteanzahl.
          If PointCount < 2 Then Exit Sub

          Dim tempShiftBase As Double
          If RangeXstartDate = Helper.Constants.EmptyDate Then
            tempShiftBase = 2
          Else
            tempShiftBase = 2
          End If

          Dim range2Plot = RangeX
          Dim indicesToCheck As New List(Of Double)
          'Punkte müssen nicht auf Delete geprüft werden
          Dim needsCheck As Boolean
          Dim pointHistoryVisible = Me.PointHistoryVisible
          Dim x1 As Double
          Dim x2 As Double

          ' With point history, the lower bound moves left so history stays. Example: a range of
          ' 1000..6000 with an interval of 20000 gives min = 1000 - (20000 - 5000) = -14000,
          ' clamped to 0.
          If pointHistoryVisible Then

            ' While shadowing runs, the check uses the base range shifted by the base shift
            ' instead of the current RangeX.
            If RangeXshiftShadowingRunning Then
              'Checking start of the virtual channeldate is needed
              range2Plot = RangeXbase
              range2Plot.Shift(RangeXshiftBase)
            End If

            'Point History: current minus history, that is never erased
            range2Plot.Min = range2Plot.Min - (PointHistoryInterval - Math.Abs(range2Plot.Diff))

            If range2Plot.Min < 0 Then range2Plot.Min = 0

          End If

          Dim itemIndex As Double
          ' The last index checked is PointCount - 2, so the final point is never marked inside
          ' this loop.
          For itemIndex = 0 To PointCount - tempShiftBase
            If pointHistoryVisible Then
              x1 = _PointCollection(CInt(itemIndex + 0), RangeXcounted, _LastRangeXshift - 1).X
              needsCheck = range2Plot.MinExceeded(x1)
            Else
              ' Without history, a point is marked only when it and its successor are both past
              ' the minimum, so one point left of the window remains to anchor the line into view.
              ' Example: with x = 100, 200, 1200 and min 1000, only index 0 is removed and 200
              ' stays.
              x1 = _PointCollection(CInt(itemIndex + 0), RangeXcounted, _LastRangeXshift - 1).X
              x2 = _PointCollection(CInt(itemIndex + 1), RangeXcounted, _LastRangeXshift - 1).X
              needsCheck = range2Plot.MinExceeded(x1) AndAlso range2Plot.MinExceeded(x2)
            End If
            If Not needsCheck Then Exit For

            indicesToCheck.Add(itemIndex)

          Next itemIndex

          If Not _PointCollection.RemoveBlocked Then

            RaiseEvent _shiftPointArrayBegin(Me, System.EventArgs.Empty)

            'warning beginn of critical function
            Try
              ' Removing is set for the duration of the removal and cleared in Finally even when
              ' an exit or an error occurs.
              _PointCollection.Removing = Yes

              ' When every point, or without point history every point but one, is marked, the
              ' whole collection is cleared in one call.
              If indicesToCheck.Count = _PointCollection.Count OrElse
                               (Not pointHistoryVisible AndAlso indicesToCheck.Count = _PointCollection.Count - 1) Then
                ' When every pair qualifies, all but the last point are marked, and this branch
                ' then clears the whole collection, including that last point.
                If _PointCollection.RemoveBlocked Then
                  My.Application.Log.WriteEntry("ShiftPoints is being ignored because Points are blocked !")
                  Exit Sub
                End If

                _PointCollection.Clear()

              Else

                ' Removal runs from the highest index down so earlier removals do not move the
                ' indices still waiting.
                For i = indicesToCheck.Count - 1 To 0 Step -1
                  ' A block set during removal stops it at once; points already removed stay
                  ' removed, and _LastRangeXshift is not updated.
                  If _PointCollection.RemoveBlocked Then
                    My.Application.Log.WriteEntry("ShiftPoints is being ignored because Points are blocked !")
                    Exit Sub
                  End If
                  _PointCollection.RemoveAt(CType(indicesToCheck(i), Integer))

                Next i

              End If

            Finally
              'warning end of critical function
              _PointCollection.Removing = No

            End Try

          End If

          indicesToCheck = Nothing
          ' The shift recorded here is the one passed to the collection indexer on the next run.
          _LastRangeXshift = RangeXshift

        End SyncLock

      Catch ex As Exception
        ' Any exception is shown in a message box rather than propagated to the caller.
        MsgBox(ex.ToString)
      End Try

    End Sub

#End Region

#End Region

#Region " RangeY "

#Region " Files "

    ''' <summary>
    ''' Mirrors SetRangeX on the y axis: the base class stores the range without y shift, and RangeY
    ''' adds it back.
    ''' </summary>
    Public Overrides Function SetRangeY(value As RangeF) As Boolean

      _yCcRequired = Yes
      Dim lResume = MyBase.SetRangeY(value.Shift(-RangeYshift))
      _yCcRequired = No

      Return lResume

    End Function

    Public Overrides ReadOnly Property RangeY() As RangeF
      Get
        RangeY = MyBase.RangeY.Shift(RangeYshift)
      End Get
    End Property

    Public Overrides Sub SetRangeYtimeSpan(value As TimeSpan)
      _yCcRequired = Yes
      MyBase.SetRangeY(New RangeF(0, value.TotalMilliseconds))
      _yCcRequired = No
    End Sub

    Public Overrides Function SetRangeYzoom(value As RangeF) As Boolean
      If _yCcRequired Then value.Shift(RangeYshift)
      Return MyBase.SetRangeYzoom(value)
    End Function

    ''' <summary>
    ''' Like SetRangeXshift, a cancel restores the previous value, but no points are pruned and
    ''' nothing is returned.
    ''' </summary>
    Public Overridable Sub SetRangeYshift(value As Double)

      CheckIfCritical()

      If value = RangeYshift Then Exit Sub

      Dim lastValue As Single = CSng(RangeYshift)

      DirectCast(CarSystemImpl, OsiChannelClass).SetRangeYshift(value)

      If OnShiftChanged(New OsiChannelShiftChangedEventArgs(Me, value)) Then
        DirectCast(CarSystemImpl, OsiChannelClass).SetRangeYshift(lastValue)
      End If

    End Sub

    Public ReadOnly Property RangeYshift() As Double
      Get
        If IsCritical() Then Return 0
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeYshift
      End Get
    End Property

#Region " RangeYzoomed "

#Region " Files "

    Public Overrides ReadOnly Property RangeYzoomed() As Boolean
      Get
        Return MyBase.RangeYzoomed
      End Get
    End Property

#End Region

#End Region

#End Region

#Region " SampleShift & InternalCurrenPoint "

#Region " Files "

    ''' <summary>
    ''' Shiftet die Samples und übergibt neue Shift-Werte
    ''' </summary>
    Public Overridable Sub ShiftSamples()
      ' Uses the current clock time.
      ShiftSamples(Now)
    End Sub

    ''' <summary>
    ''' Requires time mode and a date at or after the start date. It advances the window as if a
    ''' sample had arrived at curDate, but raises no Sampled event. Example: start 12:00:00 and
    ''' curDate 12:00:07.5 give an x of 7500. ShiftingSamples stays True after the first call.
    ''' </summary>
    Public Overridable Sub ShiftSamples(ByVal curDate As DateTime)
      If RangeXstartDate = Helper.Constants.EmptyDate Then Throw New InvalidOperationException
      If curDate < RangeXstartDate Then Throw New ArgumentOutOfRangeException("curDate", "curDate must be between windows start and end date")

      Try
        _shiftSamples_x = GetElapsedMilliseconds(curDate)
        HandleSampled()
      Finally
        _shiftSamples_x = -1
        _shiftingSamples = Yes
      End Try
    End Sub

    Public Overridable ReadOnly Property ShiftingSamples() As Boolean
      Get
        Return _shiftingSamples
      End Get
    End Property

    Protected Overridable ReadOnly Property rangeXwidthWhenCounted As Integer
      Get
        ' CType rounds the width to the nearest integer.
        Dim tempWidth As Integer = CType(MyBase.RangeX.Diff, Integer)
        Return tempWidth
      End Get
    End Property

#End Region

#Region " RangeX "

#Region " Files "

    Public Overrides ReadOnly Property RangeX() As RangeF
      Get
        Dim lRangeX As RangeF
        ' In counted mode the window is 0 to the base width, shifted. Example: a base of 0..5000
        ' with a shift of 12000 gives 12000..17000.
        If RangeXcounted Then
          lRangeX = New RangeF(0, rangeXwidthWhenCounted)
        Else
          lRangeX = MyBase.RangeX
        End If

        Return lRangeX.Shift(RangeXshift)
      End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoom() As RangeF
      Get
        Return MyBase.RangeXzoom
      End Get
    End Property

#End Region

#End Region

#End Region

#End Region

#End Region

#End Region

#End Region

#Region " Selected & Unique "

    Public ReadOnly Property Selected() As Boolean
      <DebuggerNonUserCode()>
      Get
        Return _Selected
      End Get
    End Property

    ''' <summary>
    ''' Changes the selection flag without raising any event.
    ''' </summary>
    Public Overridable Sub SetSelected(value As Boolean)
      If _Selected = value Then Exit Sub
      _Selected = value
    End Sub

    ''' <summary>
    ''' Raises _UniqueChanged only when the state actually changes.
    ''' </summary>
    Protected Friend Sub SetUnique(value As UniqueState) Implements IOsiChannel.SetUnique
      If _Unique = value Then Exit Sub
      _Unique = value
      OnUniqueChanged(New OsiChannelEventArgs(Me))
    End Sub

    Public Overridable ReadOnly Property Unique() As UniqueState
      <DebuggerNonUserCode()>
      Get
        Return _Unique
      End Get
    End Property

#End Region

#Region " FlagVisible "

    ''' <summary>
    ''' Lesbar aktueller Sichtbarkeitszustand der Flags.
    ''' </summary>
    ''' <returns>Sichtbarkeit des ersten Flags, -1 wenn keine Flags vorhanden sind</returns>
    Public Overridable Property FlagVisible As OsiFlagParam Implements INTERFACEs.IOsiChannel.FlagVisible
      Get
        ' Reports only the first flag's visibility; with no flags it returns -1 cast to
        ' OsiFlagParam.
        For Each flag In Flags
          Return flag.Visible
        Next

        Return CType(-1, OsiFlagParam)
      End Get
      Set(ByVal value As OsiFlagParam)
        SetFlagVisible(value)
      End Set
    End Property

    ''' <summary>
    ''' Setzt die Sichtbarkeit aller Flags
    ''' </summary>
    ''' <returns>True, wenn sich mindestens ein Flag geändert hat</returns>
    Public Overridable Function SetFlagVisible(value As OsiFlagParam) As Boolean

      ' Every flag is assigned. The result is True if at least one flag differed; an empty
      ' collection returns False.
      Dim lResume As Boolean = No

      For Each flag In Flags
        lResume = (lResume OrElse flag.Visible <> value)
        flag.Visible = value
      Next

      Return lResume

    End Function

#End Region

#Region " Flags "

    Private Sub ctrFlags()
      Flags = New OsiFlagCollection
    End Sub

    Private Sub disposeFlags()
      If _flags IsNot Nothing Then _flags.Dispose()
      _flags = Nothing
    End Sub

    ''' <summary>
    '''Gets or sets the flags of the channel
    ''' </summary>
    Public Overridable Property Flags() As OsiFlagCollection Implements IOsiChannel.Flags
      Get
        Return _flags
      End Get
      Set(ByVal value As OsiFlagCollection)
        SetFlags(value)
      End Set
    End Property

    ''' <summary>
    ''' Swaps the reference without disposing the old collection; disposeFlags later disposes only
    ''' whichever collection is current.
    ''' </summary>
    Public Overridable Function SetFlags(value As OsiFlagCollection) As Boolean

      If _flags Is value Then Return No

      _flags = value

      Return Yes

    End Function

#End Region

#Region " PointMarked "

#Region " Files "

    Public Overridable Function SetPointMarked(value As Boolean) As Boolean

      ' Raises _PointMarkedChanged only on an actual change.
      If _pointMarked = value Then Return No

      _pointMarked = value
      OnPointMarkedChanged(New OsiChannelEventArgs(Me))

      Return Yes

    End Function

    Public Overridable Property PointMarked() As Boolean Implements INTERFACEs.IOsiChannel.PointMarked
      Get
        Return _pointMarked
      End Get
      Set(ByVal value As Boolean)
        SetPointMarked(value)
      End Set
    End Property

    Protected Overridable Sub OnPointMarkedChanged(ByVal e As OsiChannelEventArgs)
      RaiseEvent _PointMarkedChanged(Me, e)
    End Sub

#End Region

#End Region

#Region " Mouse Neighbour Point Single data "

#Region " Files "

    ''' <summary>
    ''' Gets the next point according to the mouse position
    ''' </summary>
    ''' <returns>Point next to the mouse position, X = -1 if there is none</returns>
    Public Overridable Function GetMouseNeighborPointF() As OsiPointF

      ' The index is kept in _iSample so GetMouseNeighborPointSample can store it in the sample
      ' data.
      Dim iSample As Integer = CType(GetMouseNeighborPointIndex(), Integer)
      _iSample = iSample
      If iSample = -1 Then Return New OsiPointF(-1, 10000)
      If iSample > PointCount - 1 Then Return New OsiPointF(-1, 10000)

      Return _PointCollection(iSample, RangeXcounted, RangeXshift)

    End Function

    Public Overridable Function GetMouseNeighborPointSample() As OsiSampleData

      Dim neighborPoint As OsiPointF = GetMouseNeighborPointF()

      If neighborPoint.X = -1 Then Return OsiSampleData.Empty

      ' In counted mode the sample carries the index, x and y. Otherwise it also carries a date:
      ' start plus x milliseconds, e.g. 08:00:00 plus 2500 gives 08:00:02.500.
      If RangeXcounted Then
        Return New OsiSampleData(_iSample, neighborPoint.X, neighborPoint.Y)
      Else
        Dim sampleDate = RangeXstartDate
        sampleDate = sampleDate.AddMilliseconds(neighborPoint.X)
        Return New OsiSampleData(_iSample, neighborPoint.X, sampleDate, neighborPoint.Y)
      End If

    End Function

    Public Overridable Function GetMouseNeighborPointIndex() As Double
      Return GetNeighborPointIndex(GetMousePoint(False, False).X)
    End Function

    Public Overridable Function GetRangeXminNeighborPointIndex() As Double
      If RangeXcounted Then Return RangeXzoom.Min
      Return GetNeighborPointIndex(RangeXzoom.Min)
    End Function

    Public Overridable Function GetRangeXmaxNeighborPointIndex() As Double
      If RangeXcounted Then Return RangeXzoom.Max
      Return GetNeighborPointIndex(RangeXzoom.Max)
    End Function

    Public Overridable Function GetNeighborPointIndex(xCarsys As Double) As Double
      If _PointCollection Is Nothing Then Return -1

      ' An empty collection gives the range 0..-1, whose negative Diff makes the search return -1.
      Return getBestNeighborPosition(New RangeF(0, PointCount - 1), xCarsys)
    End Function

    ''' <summary>
    ''' Versucht in der Reihe die "beste" benachbarte Position zu finden.
    ''' Achtung: rekursiver Aufruf, bis der Indexbereich auf einen Punkt reduziert ist
    ''' </summary>
    ''' <param name="indexRange"></param>
    ''' <param name="xCarsys"></param>
    ''' <returns>gibt Indexposition zurück, bei keinen Übereinstimmungen -1</returns>
    Private Function getBestNeighborPosition(indexRange As RangeF, xCarsys As Double) As Double
      'X-Points should be managed only within display X-Range

      If xCarsys = Helper.Constants.OutOfRange Then Return -1
      ' Recursive binary search over point indices by x value. It narrows the index range until
      ' two adjacent points remain and returns whichever is closer; a tie goes to the higher
      ' index. Example with x = 0, 100, 200, 300, 400 and a target of 260: the search moves to
      ' indices 2..4, then 2..3, and 300 is closer, so it returns 3.
      If indexRange.Diff < 0 Then Return -1
      ' For the single-point range 0..0 the function returns the default Double 0, which is that
      ' point's index.
      If indexRange.Min = 0 AndAlso indexRange.Max = 0 Then Exit Function 'Gibt den einzel Index zurück
      If indexRange.Max > _PointCollection.Count - 1 Then Return -1

      If indexRange.Diff = 0 Then Return indexRange.Min


      If indexRange.Diff = 1 Then
        'Suchfeld ausreizen
        If indexRange.Min < 0 Then Return -1
        If indexRange.Min >= _PointCollection.Count Then Return -1
        If indexRange.Max >= _PointCollection.Count Then Return -1

        Dim x2Min, x2Max As Double

        Try
          'Prüft, ob die Punkte im Flag-Bereich liegen
          Dim point1 = _PointCollection(CType(indexRange.Min, Integer), RangeXcounted, RangeXshift)
          Dim point2 = _PointCollection(CType(indexRange.Max, Integer), RangeXcounted, RangeXshift)

          Dim in1Flag = Flags.InsideFlagRange(point1.Y)
          Dim in2Flag = Flags.InsideFlagRange(point2.Y)
          ' When exactly one of the two points has its y inside a flag range, the flag check picks
          ' the result instead of the distance.
          If in1Flag OrElse in2Flag Then
            'Check if only one of the points is in flag
            If in1Flag AndAlso Not in2Flag Then Return indexRange.Min
            If in2Flag AndAlso Not in1Flag Then Return indexRange.Max
          End If
          x2Min = point1.X
          x2Max = point2.X

        Catch ex As Exception
          'Punkte-Collection entspricht nicht dem Index
          Return -1
        End Try

        If Math.Abs(x2Min - xCarsys) < Math.Abs(x2Max - xCarsys) Then
          Return indexRange.Min
        Else
          Return indexRange.Max
        End If

      End If

      If xCarsys = _PointCollection(CType(indexRange.Min, Integer), RangeXcounted, RangeXshift).X Then
        Return indexRange.Min
      End If
      If xCarsys = _PointCollection(CType(indexRange.Max, Integer), RangeXcounted, RangeXshift).X Then
        Return indexRange.Max
      End If
      'nimmt die Zahl an der Mitte zwischen diesen zwei Bereichen
      Dim newMidPos = Math.Round(indexRange.Diff / 2, 0) + indexRange.Min
      If newMidPos >= _PointCollection.Count Then Return -1
      'lokale x-Koordinate des mittleren Punktes auswählen
      Dim x2Mid = _PointCollection(CType(newMidPos, Integer), RangeXcounted, RangeXshift).X

      Select Case xCarsys
        Case Is < x2Mid 'Kleiner als Mitte
          Return getBestNeighborPosition(New RangeF(indexRange.Min, newMidPos), xCarsys)
        Case Is > x2Mid 'grösser als Mitte
          Return getBestNeighborPosition(New RangeF(newMidPos, indexRange.Max), xCarsys)
        Case Else
          Return newMidPos
      End Select
    End Function

#End Region

#End Region

#Region " SetRate("

#Region " Files "

    Friend Sub setStateSampleRate()
      If _rate Is Nothing Then Exit Sub
      ' Rounds half to even at one decimal, e.g. 12.25 becomes 12.2.
      _sampleRate = Math.Round(_rate.GetRate(), 1, MidpointRounding.ToEven)
    End Sub

    Public ReadOnly Property SampleRate() As Double
      Get
        If _rate Is Nothing Then Return 0
        ' Negative rates are reported as 0.
        If _sampleRate < 0 Then Return 0
        Return _sampleRate
      End Get
    End Property

    ''' <summary>
    ''' Nicht implementiert
    ''' </summary>
    ''' <param name="sampleDate"></param>
    ''' <param name="y"></param>
    <Obsolete("This Methode is not implemented. Use instead IOsiControl.SpreadSample()")>
    Public Overridable Overloads Sub SpreadSample(sampleDate As DateTime, y As Single) Implements IOsiControl.SpreadSample
      ' This overload throws on every call.
      Throw New ExAccessDeniedException(New Exception("This Methode is not implemented. Use instead IOsiControl.SpreadSample()"))
    End Sub

    ''' <summary>
    ''' Setzt ein Sample auf die nächste x-Position
    ''' </summary>
    ''' <param name="y">Wert des neuen Samples</param>
    Public Overridable Overloads Sub SetSample(y As Single) Implements IOsiControl.SetSample
      ' Places the sample one unit right of the current x, rounded to an integer, e.g. 41 gives
      ' 42.
      Dim x = CType(xCur + 1, Integer) 'neuen Punkt nach rechts versetzen.
      SetSample(x, y)
    End Sub


    ''' <summary>
    ''' Setzt ein Sample mit Zeitangabe.
    ''' </summary>
    ''' <param name="sampleDate">Zeit des neuen Samples</param>
    ''' <param name="y">Wert des neuen Samples</param>
    Public Overridable Overloads Sub SetSample(sampleDate As DateTime, y As Single) Implements IOsiControl.SetSample
      ' Without a start date the sample is placed by index. With one, dates before the start are
      ' clamped to it, giving an x of 0.
      If Me.RangeXstartDate = Helper.Constants.EmptyDate Then
        SetSample(y)
      Else
        'Invalid sample exception while Sampledate lower than first lot data sample time.
        If sampleDate < Me.RangeXstartDate Then sampleDate = RangeXstartDate

        Dim x As Double = GetElapsedMilliseconds(sampleDate)

        SetSample(x, y)
      End If

    End Sub

    ''' <summary>
    ''' Keeps the current sample inside the x window. A sample before the window clears the points
    ''' and resets the shift to 0. A sample past the window advances it, either by grid cells or by
    ''' keeping the last two points. Sampled is raised afterwards, except during ShiftSamples.
    ''' </summary>
    Protected Sub HandleSampled()
      Dim shift = RangeXshift
      Dim curRangeX = RangeX
      ' The range is normalised so Min is below Max before the Exceeded checks.
      If curRangeX.Diff < 0 Then curRangeX.Reverse()

      If curRangeX.MinExceeded(xCur) Then

        ClearClipBoard()

        'Setzt zu Beginn den Shift auf Null.
        SetRangeXshift(0)

      ElseIf curRangeX.MaxExceeded(xCur) Then

        If MaintainHistoryBoard Then
          Dim iGrids = 0
          Dim xGrids = GetGridsX()
          If xGrids IsNot Nothing Then
            If RangeXgridCount > 0 Then
              iGrids = xGrids.Length - 1
            Else
              iGrids = xGrids.Length - 1 - 2
            End If
          End If

          Dim tmpShift = New RangeF(0, curRangeX.Diff)
          'Verschiebung vom Ursprung: neuer Bereich: minX = Letzen Punkt und neuer Bereich ist die Breite bis zum Punkt
          shift = xCur - tmpShift.Max
          If RangeXgridHistoryBoardCount >= iGrids Then
            ' When the history count is at least iGrids, the window ends one unit past the current
            ' sample.
            shift += 1
          Else
            shift += (iGrids - RangeXgridHistoryBoardCount) * GetGridX()
          End If

          SetRangeXshift(shift)

          xGrids = Nothing

        Else
          'Verbessert die Darstellung der zwei letzten Samples
          ClearClipBoardAndShowLast2PointsAtStart()
        End If

      End If

      'Save Current point
      If _shiftSamples_x > -1 Then Exit Sub

      OnSampled(New OsiChannelSampleEventArgs(Me, pCur))

    End Sub

    ''' <summary>
    ''' Gibt die seit dem Startdatum vergangenen Millisekunden zurück
    ''' </summary>
    ''' <param name="sampleDate">Aktuelles Datum des Samples in der Messung</param>
    ''' <returns>Millisekunden seit RangeXstartDate</returns>
    Public Function GetElapsedMilliseconds(sampleDate As DateTime) As Long
      ' CType rounds the milliseconds to the nearest Long, half to even.
      Return CType((sampleDate - RangeXstartDate).TotalMilliseconds, Long)
    End Function

    ''' <summary>
    ''' Raises wenn das Control-Sample sich geändert hat.
    ''' </summary>
    ''' <param name="e">EventArguments</param>
    <DebuggerNonUserCode()>
    Protected Overridable Sub OnSampled(ByVal e As OsiChannelSampleEventArgs)
      RaiseEvent _Sampled(Me, e)
    End Sub

#End Region

#End Region

#Region " Points "

#Region " Files "

    Public Overridable Sub SetPoints(value As OsiChannelPointCollection)

      ' Swaps the reference without disposing the old collection or updating the current sample.
      If _PointCollection Is value Then Exit Sub

      _PointCollection = value

    End Sub

    Public Overridable Property Points() As OsiChannelPointCollection
      <DebuggerNonUserCode()>
      Get
        Return _PointCollection
      End Get
      Set(ByVal value As OsiChannelPointCollection)
        SetPoints(value)
      End Set
    End Property

#End Region

#Region " Available "

    Public Overridable ReadOnly Property PointCount() As Integer
      <DebuggerNonUserCode()>
      Get
        ' Nothing converts to 0 for the Integer result.
        If _PointCollection Is Nothing Then Return Nothing
        Return _PointCollection.Count
      End Get
    End Property

#End Region

#Region " Point "

#Region " Files "

    Public Overridable ReadOnly Property Point(ByVal index As Integer) As OsiPointF
      Get
        ' Turns the numeric shift into a flag; the overload below then passes -1 or 0 to the
        ' indexer instead of the shift value itself.
        Return Point(index, RangeXcounted, RangeXshift <> 0)
      End Get
    End Property

    Public Overridable ReadOnly Property Point(ByVal index As Integer, rangeXcounted As Boolean, rangeXshift As Boolean) As OsiPointF
      Get
        If _PointCollection Is Nothing Then Return Nothing
        Return _PointCollection(index, rangeXcounted, If(rangeXshift, -1, 0))
      End Get
    End Property

#End Region

#End Region

#Region " PointArray "

#Region " Files "

    Public Overridable ReadOnly Property PointArray() As OsiPointF()
      Get
        If _PointCollection Is Nothing Then Return Nothing
        ' Copies the whole collection through the indexer's conversion using the current stepped,
        ' counted and shift settings.
        Return _PointCollection.ToArray(0, _PointCollection.Count - 1, RangeXstepped, RangeXcounted, RangeXshift)
      End Get
    End Property

#End Region

#End Region

#End Region

#Region " SampleX & SampleY "

    Public Overridable ReadOnly Property xCur() As Double Implements IOsiChannel.xCur
      Get
        ' During ShiftSamples the artificial x replaces the last sample's x.
        If _shiftSamples_x > -1 Then Return _shiftSamples_x
        Return _curSample.X
      End Get
    End Property

    Public Overridable ReadOnly Property yCur() As Single Implements IOsiChannel.yCur
      Get
        Return _curSample.Y
      End Get
    End Property

#End Region

#Region " Control of current Point "

    Public Overridable ReadOnly Property pCur() As OsiPointF
      Get
        Return _curSample
      End Get
    End Property

#End Region

#Region " Shadow & Point History "

    Public Property RangeXshiftShadow() As Double
      Get
        ' While IsCritical is true these shadow and history getters return fixed defaults (-1,
        ' False or 0), and the setters call CheckIfCritical before writing to the car system.
        If IsCritical() Then Return -1
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeXshiftShadow
      End Get
      Set(ByVal value As Double)
        SetRangeXshiftShadow(value)
      End Set
    End Property

    Public Sub SetRangeXshiftShadow(value As Double)
      CheckIfCritical()
      DirectCast(CarSystemImpl, OsiChannelClass).RangeXshiftShadow = value
    End Sub

    Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean
      Get
        If IsCritical() Then Return False
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeXshiftShadowingRunning
      End Get
    End Property

    Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean
      Get
        If IsCritical() Then Return False
        Return DirectCast(CarSystemImpl, OsiChannelClass).RangeXshiftShadowingVisible
      End Get
    End Property

    Public Property PointHistoryInterval() As Double
      Get
        If IsCritical() Then Return 0
        Return DirectCast(CarSystemImpl, OsiChannelClass).PointHistoryInterval
      End Get
      Set(ByVal value As Double)
        SetPointHistoryInterval(value)
      End Set
    End Property

    Public ReadOnly Property PointHistoryVisible() As Boolean
      Get
        If IsCritical() Then Return False
        Return DirectCast(CarSystemImpl, OsiChannelClass).PointHistoryVisible
      End Get
    End Property

    Public Sub SetPointHistoryInterval(value As Double)
      CheckIfCritical()
      DirectCast(CarSystemImpl, OsiChannelClass).PointHistoryInterval = value
    End Sub

#End Region

  End Class

End Namespace
