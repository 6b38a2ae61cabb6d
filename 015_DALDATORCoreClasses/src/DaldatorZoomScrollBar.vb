' Keeps horizontal and vertical scroll bars in step with the total and zoomed axis ranges of an
' attached zoom control, in both directions. The shared DaldatorZoomScrollBar helpers turn a total
' range and a zoom range into the bar's Minimum, Maximum, Value and LargeChange (SetState), and
' turn the thumb back into a zoom range (GetRangeInner). The X and Y bars call SetState when the
' control paints and call GetRangeInner when the user moves the thumb. Two flags stop these two
' paths from triggering each other. The frame classes host one bar inside a PictureBox.
Imports System.ComponentModel
Imports System.Windows.Forms

Imports DALDATOR.Core
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

''' <summary>
''' Sends any exception raised while the base scroll bar processes a window message to
''' Basics.HandleException, wrapped in an ExConsoleException, so the exception does not leave
''' WndProc.
''' </summary>
<DebuggerNonUserCode()> Public Class HScrollBarEx : Inherits HScrollBar
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            ' ERROR im DALDATOR_Core Control load bei der Limiter
            MyBase.WndProc(m)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub
End Class
''' <summary>
''' Vertical counterpart of HScrollBarEx, with the same handling of exceptions in WndProc.
''' </summary>
<DebuggerNonUserCode()> Public Class VScrollBarEx : Inherits VScrollBar
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            ' ERROR im DALDATOR_Core Control load bei der Limiter
            MyBase.WndProc(m)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub
End Class


''' <summary>
''' Shared, stateless conversions between axis ranges and scroll bar settings, used by both the X
''' and Y bars.
''' </summary>
Public Class DaldatorZoomScrollBar

    ''' <summary>
    ''' Makes the bar's Minimum..Maximum match the total range, ascending. The axis argument is not
    ''' read here.
    ''' </summary>
    Public Shared Sub Initialized(ByVal scrollBar As ScrollBar, ByVal rangeTotal As RangeF, ByVal axis As Axis)
        If scrollBar Is Nothing Then Return
        '---------------------------------------------------------------------------------

        If rangeTotal.Diff < 0 Then rangeTotal.Reverse()
        ' Each bound is assigned only when it differs, and Maximum is assigned before Minimum.
        If scrollBar.Maximum <> rangeTotal.Max Then scrollBar.Maximum = rangeTotal.Max
        If scrollBar.Minimum <> rangeTotal.Min Then scrollBar.Minimum = rangeTotal.Min
    End Sub
    ''' <summary>
    ''' Sets Value and LargeChange so the thumb covers the zoom range inside the total range. The
    ''' zoom flags are passed in, but only the two ranges and the axis decide the result.
    ''' </summary>
    Public Shared Sub SetState(ByVal scrollBar As ScrollBar, ByVal rangeTotal As RangeF, ByVal rangeZoom As RangeF, _
           ByVal zoomEnabled As Boolean, ByVal zoomFreezed As Boolean, ByVal zoomed As Boolean, ByVal axis As Axis)

        Initialized(scrollBar, rangeTotal, axis)
        If scrollBar Is Nothing Then Return
        '----------------------------------------------------------------------------------

        ' here only normal Zoom-Range

        Dim reversed As Boolean = (rangeZoom.Diff < 0)
        ' Puts the zoom range in ascending order and keeps its original direction in reversed,
        ' which decides below whether the thumb position is mirrored.
        If reversed Then rangeZoom.Reverse()

        ' Clamps the zoom range into the total range. For example, zoom -10..50 inside total
        ' 0..100 becomes 0..50.
        If rangeTotal.Diff > 0 Then
            If rangeZoom.Min < rangeTotal.Min Then rangeZoom.Min = rangeTotal.Min
            If rangeZoom.Max > rangeTotal.Max Then rangeZoom.Max = rangeTotal.Max
        Else
            If rangeZoom.Min < rangeTotal.Max Then rangeZoom.Min = rangeTotal.Max
            If rangeZoom.Max > rangeTotal.Min Then rangeZoom.Max = rangeTotal.Min
        End If

        Dim value As Integer = scrollBar.Value
        Dim largeChange As Integer = scrollBar.LargeChange
        ' When the zoom range does not fit inside the bar's range, the else branch shows the full
        ' range instead.
        If New RangeF(scrollBar.Minimum, scrollBar.Maximum).Contains(rangeZoom) Then ' damit bei dll reload fullrange
            Select Case axis
                Case Axis.X

                    largeChange = rangeZoom.Diff
                    If Not reversed Then
                        value = rangeZoom.Min
                    Else

                        Dim vmin As Integer = scrollBar.Minimum
                        ' Maximum - LargeChange + 1 is the highest Value a user can reach, so
                        ' Maximum 100 with LargeChange 21 gives 80. This uses the new span
                        ' computed above, as LargeChange will be after the += 1 below.
                        Dim vmax As Integer = scrollBar.Maximum - (largeChange + 1) + 1
                        ' A descending X range uses the mirrored position. The zoom start is
                        ' passed to LinearEq together with the reachable Value range and that same
                        ' range reversed. GetRangeInner applies the same call, so a round trip
                        ' returns the original position.
                        value = New LinearEq().GetY(rangeZoom.Min, New RangeF(vmin, vmax), New RangeF(vmax, vmin))
                    End If

                ' VScrollBar puts Minimum at the top, so for Y the mirroring is the opposite of X:
                ' an ascending range is mirrored and a descending one is used directly.
                Case Axis.Y
                    largeChange = rangeZoom.Diff
                    If reversed Then
                        value = rangeZoom.Min
                    Else
                        Dim vmin As Integer = scrollBar.Minimum
                        Dim vmax As Integer = scrollBar.Maximum - (largeChange + 1) + 1
                        value = New LinearEq().GetY(rangeZoom.Min, New RangeF(vmin, vmax), New RangeF(vmax, vmin))
                    End If
            End Select
        Else
            ' Full-range fallback: the thumb spans the whole track, starting at Minimum.
            largeChange = scrollBar.Maximum - scrollBar.Minimum
            value = scrollBar.Minimum
        End If
        ' LargeChange counts both ends of the range. A zoom of 20..40 has Diff 20 and becomes
        ' LargeChange 21, covering values 20 through 40. GetRangeInner relies on this when it
        ' subtracts 1.
        largeChange += 1

        value = rangeTotal.CC(value)
        If axis = Axis.X Then ' neu bei nicht synchronisiert and unsymmetrical rangeTotal
            ' Marker/Zoomrange Left scrolled out of the scrollerrange...
        End If

        ' Assigning a new Value raises ValueChanged. The X and Y bars set _Ignore around this call
        ' so that event does not write back into the zoom control. Value must lie within
        ' Minimum..Maximum, or the ScrollBar setter throws.
        If Not scrollBar.Value = value Then scrollBar.Value = value
        If Not scrollBar.LargeChange = largeChange Then scrollBar.LargeChange = largeChange

    End Sub

    ''' <summary>
    ''' Inverse of SetState: rebuilds the visible zoom range from Value and LargeChange. vReversed
    ''' must describe the axis the same way it did when the bar was set.
    ''' </summary>
    Public Shared Function GetRangeInner(ByVal vScrollBar As ScrollBar, ByVal vReversed As Boolean, ByVal vAxis As Axis) As RangeF
        If vScrollBar Is Nothing Then Return Nothing
        '-------------------------------------------------------------------
        Dim linearEq As New LinearEq
        ' Any axis other than X or Y falls through and returns the default RangeF.
        Select Case vAxis
            Case Axis.X
                If Not vReversed Then
                    ' Example: Value 80 with LargeChange 21 gives the range 80..100.
                    Return New RangeF(vScrollBar.Value, vScrollBar.Value + vScrollBar.LargeChange - 1)
                Else
                    Dim vmin As Integer = vScrollBar.Minimum
                    Dim vmax As Integer = vScrollBar.Maximum - vScrollBar.LargeChange + 1
                    ' Undoes the mirrored position written by SetState, using the reachable range
                    ' Maximum - LargeChange + 1.
                    Dim min As Integer = linearEq.GetY(vScrollBar.Value, New RangeF(vmin, vmax), New RangeF(vmax, vmin))
                    Return New RangeF(min, min + vScrollBar.LargeChange - 1)
                End If
            Case Axis.Y
                If vReversed Then
                    Return New RangeF(vScrollBar.Value, vScrollBar.Value + vScrollBar.LargeChange - 1)
                Else
                    Dim vmin As Integer = vScrollBar.Minimum
                    Dim vmax As Integer = vScrollBar.Maximum - vScrollBar.LargeChange + 1
                    Dim min As Integer = linearEq.GetY(vScrollBar.Value, New RangeF(vmin, vmax), New RangeF(vmax, vmin))
                    Return New RangeF(min, min + vScrollBar.LargeChange - 1)
                End If
        End Select
    End Function

End Class

' ZoomScrollBar X
<ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
Public Class DaldatorZoomScrollBarX : Inherits HScrollBarEx : Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' The attached zoom control. WithEvents lets handlers follow it when it is reassigned.
    ''' </summary>
    Friend WithEvents DaldatorZoomControl1 As IZoomControl
    ''' <summary>
    ''' Holds the same object as DaldatorZoomControl1, typed as Control, so that its Paint event can
    ''' be handled.
    ''' </summary>
    Friend WithEvents DaldatorZoomControlPainthelper As Control
#End Region
    ''' <summary>
    ''' True while SetState writes to this bar, so the ValueChanged and Paint handlers ignore the
    ''' changes it causes.
    ''' </summary>
    Friend _Ignore As Boolean
    ''' <summary>
    ''' True while ValueChanged refreshes the zoom control. Refresh paints synchronously, so the
    ''' Paint handler would otherwise reset the bar from the control in the middle of the user's
    ''' scroll.
    ''' </summary>
    Friend _InnerRefreshCall As Boolean ' verhindern von Stacking( Refresh-, Paint Event )

    Public Sub New()
        MyBase.New()
        CreateInstance()
    End Sub
    Public Sub New(ByVal vZoomControl As DALDATOR.Core.INTERFACEs.IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub
    Private Sub CreateInstance(Optional ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl = Nothing)

        SetZoomControl(value)

    End Sub
    ''' <summary>
    ''' Clearing the WithEvents fields removes the Paint and event handlers from the zoom control
    ''' before the base class disposes.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If MyBase.IsDisposed Then Return
        DaldatorZoomControl1 = Nothing
        DaldatorZoomControlPainthelper = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Each time the zoom control paints, the bar re-reads the control's X ranges, so zoom changes
    ''' made elsewhere move the thumb.
    ''' </summary>
    Private Sub DaldatorZoomControl1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DaldatorZoomControlPainthelper.Paint
        If _InnerRefreshCall Then Exit Sub ' nicht zweimal !
        If _Ignore Then Return
        SetStateZoomScrollBar()
    End Sub

    ''' <summary>
    ''' The base WndProc runs first. After that, a left button press on the bar asks an IOsiControl
    ''' zoom control to set DrawPoints_MouseMovement to False, and repaints it when that call
    ''' returns True. SetZoomControlRangeXzoom sets this flag to True on every scroll.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        Const WM_LBUTTONDOWN As Long = &H201& ' Left mouse button down
        If (m.Msg = WM_LBUTTONDOWN) AndAlso (TypeOf Me.ZoomControl Is IOsiControl) Then
            Dim osi = CType(Me.ZoomControl, IOsiControl)
            If osi.SetDrawPoints_MouseMovement(False) Then
                ' Requires the zoom control to also implement ICarSystemControl, or the cast
                ' throws InvalidCastException.
                CType(Me.ZoomControl, ICarSystemControl).Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' User scrolling: turns the thumb back into a zoom range with GetRangeInner and pushes it into
    ''' the control. Programmatic changes are skipped through _Ignore.
    ''' </summary>
    Private Sub DaldatorZoomScrollBarX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ValueChanged
        ' if the user change the value -> SetZoomControl new refreshed with Invalidate;
        Dim vZoomControl As IZoomControl = DaldatorZoomControl1
        If DaldatorZoomControl1 Is Nothing Then Exit Sub
        If _Ignore Then Exit Sub
        '------------------------- real value-change...

        Dim vZoomEnabled As Boolean = vZoomControl.RangeXzoomEnabled
        Dim reversed As Boolean = vZoomControl.RangeX.Diff < 0
        ' The direction is taken from the control's total X range, matching how SetState mirrored
        ' the thumb.
        Dim innerZoomRange As RangeF = DaldatorZoomScrollBar.GetRangeInner(Me, reversed, Axis.X)

        SetZoomControlRangeXzoom(innerZoomRange)
        ' The flag covers only the synchronous Refresh, and so blocks the Paint handler for that
        ' repaint alone.
        _InnerRefreshCall = True
        CType(DaldatorZoomControl1, ICarSystemControl).Refresh() ' fixed Reversed...
        _InnerRefreshCall = False
        vZoomControl = Nothing
    End Sub

    ''' <summary>
    ''' Overridable hook that sets the control's X zoom range. An IOsiControl control first gets
    ''' DrawPoints_MouseMovement set to True.
    ''' </summary>
    Protected Overridable Sub SetZoomControlRangeXzoom(ByVal value As RangeF)
        If DaldatorZoomControl1 Is Nothing Then Return

        If TypeOf (Me.ZoomControl) Is IOsiControl Then
            CType(Me.ZoomControl, IOsiControl).DrawPoints_MouseMovement = True
        End If

        DaldatorZoomControl1.SetRangeXzoom(value)
    End Sub

    ''' <summary>
    ''' Attaching the control that is already attached only resynchronises the bar. A different
    ''' value rewires both WithEvents fields.
    ''' </summary>
    Public Sub SetZoomControl(ByVal value As IZoomControl) Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.SetZoomControl
        If DaldatorZoomControl1 Is value Then SetStateZoomScrollBar() : Exit Sub
        DaldatorZoomControl1 = value
        ' The assignment to the Control-typed field requires value to be a Control (or Nothing),
        ' or the conversion throws.
        DaldatorZoomControlPainthelper = value
        SetStateZoomScrollBar()
    End Sub

    Protected Overloads Sub SetStateZoomScrollBar()
        Dim vZoomControl As IZoomControl = DaldatorZoomControl1
        ' With no control attached, the bar shows a neutral 0..100 full range: Minimum 0, Maximum
        ' 100, LargeChange 101.
        If DaldatorZoomControl1 Is Nothing _
            Then SetStateZoomScrollBar(Me, New RangeF(0, 100), New RangeF(0, 100), False, False, False, Axis.X) : Exit Sub

        SetStateZoomScrollBar(Me, vZoomControl.RangeX, vZoomControl.RangeXzoom, vZoomControl.RangeXzoomEnabled, vZoomControl.RangeXzoomFreezed, vZoomControl.RangeXzoomed, Axis.X)
        vZoomControl = Nothing
    End Sub
    ''' <summary>
    ''' Wraps SetState in _Ignore so the ValueChanged events it raises are not treated as user
    ''' scrolls. Overridable so derived bars can adjust the state pushed to the bar.
    ''' </summary>
    Protected Overridable Overloads Sub SetStateZoomScrollBar(ByVal vScrollBar As ScrollBar, ByVal vRangeTotal As RangeF, ByVal vRangeZoom As RangeF, _
     ByVal vZoomEnabled As Boolean, ByVal zoomFreezed As Boolean, ByVal vZoomed As Boolean, ByVal vAxis As Axis)
        ' set because changed and refreshed else loop
        _Ignore = True
        DaldatorZoomScrollBar.SetState(vScrollBar, vRangeTotal, vRangeZoom, vZoomEnabled, zoomFreezed, vZoomed, vAxis)
        _Ignore = False
    End Sub

    ReadOnly Property ZoomControl() As DALDATOR.Core.INTERFACEs.IZoomControl Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            Return DaldatorZoomControl1
        End Get
    End Property


    ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property



End Class


' ZoomScrollBar X mit Frame, damit in des BackColor gesetzt werden kann
<ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
Public Class DaldatorZoomScrollBarXframe : Inherits PictureBox : Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The hosted X bar, created and owned by this frame and disposed with it.
    ''' </summary>
    Friend WithEvents _ZoomScrollBarX As DaldatorZoomScrollBarX
#End Region
    Public Sub New()
        MyBase.New()
        CreateInstance()
    End Sub
    Public Sub New(ByVal vZoomControl As DALDATOR.Core.INTERFACEs.IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub
    Private Sub CreateInstance(Optional ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl = Nothing)
        _ZoomScrollBarX = New DaldatorZoomScrollBarX
        With _ZoomScrollBarX
            ' Inset by 1 pixel on the left, right and bottom, so the black PictureBox background
            ' shows as a frame on those sides. The bar's size is taken from the frame's size at
            ' construction, and the anchors make it resize with the frame.
            .Location = New System.Drawing.Point(1, 0)
            .Size = Me.Size - New Size(2, 1)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        End With
        Me.Controls.Add(_ZoomScrollBarX)
        ' Sets the black frame colour through MyBase.BackColor.
        MyBase.BackColor = System.Drawing.Color.Black

        ' Aufruf wegen lokale instance
        Me.SetZoomControl(value)
    End Sub

    ''' <summary>
    ''' Disposes the inner bar explicitly, which also detaches its zoom control handlers.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If MyBase.IsDisposed Then Return
        If _ZoomScrollBarX IsNot Nothing Then _ZoomScrollBarX.Dispose()
        _ZoomScrollBarX = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Forwards to the inner bar. Nothing happens once the inner bar has been disposed and cleared.
    ''' </summary>
    Public Sub SetZoomControl(ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl) Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.SetZoomControl
        If _ZoomScrollBarX Is Nothing Then Return
        _ZoomScrollBarX.SetZoomControl(value)
    End Sub

    Public ReadOnly Property ZoomControl() As DALDATOR.Core.INTERFACEs.IZoomControl Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            If _ZoomScrollBarX Is Nothing Then Return Nothing
            Return _ZoomScrollBarX.ZoomControl
        End Get
    End Property

    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
End Class

' ZoomScrollBar Y

<ToolboxBitmap(GetType(System.Windows.Forms.VScrollBar))> _
Public Class DaldatorZoomScrollBarY : Inherits VScrollBarEx : Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Same roles as the X bar's fields: the attached zoom control, and the same object as a
    ''' Control for its Paint event.
    ''' </summary>
    Friend WithEvents DaldatorZoomControl1 As IZoomControl
    Friend WithEvents HelpControl1 As Control
#End Region
    ''' <summary>
    ''' Same guard flags as the X bar: _Ignore covers SetState writes, and _InnerRefreshCall covers
    ''' the synchronous Refresh after a user scroll.
    ''' </summary>
    Friend _Ignore As Boolean
    Friend _InnerRefreshCall As Boolean ' verhindern von Stacking( Refresh-, Paint Event )

    Public Sub New()
        MyBase.New()
        CreateInstance()
    End Sub

    Public Sub New(ByVal vZoomControl As DALDATOR.Core.INTERFACEs.IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub
    Private Sub CreateInstance(Optional ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl = Nothing)
        ' Aufruf wegen lokale instance
        Me.SetZoomControl(value)
    End Sub
    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If MyBase.IsDisposed Then Return
        DaldatorZoomControl1 = Nothing
        HelpControl1 = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Keeps the thumb in step with the control's Y ranges on every paint, except during this bar's
    ''' own refresh or its own SetState.
    ''' </summary>
    Private Sub DaldatorZoomControl1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles HelpControl1.Paint
        If _InnerRefreshCall Then Exit Sub  ' nicht zweimal !
        If _Ignore Then Return
        SetStateZoomScrollBar()
    End Sub
    ''' <summary>
    ''' Mirror of the X handler using the Y ranges. Unlike the X bar, it does not touch
    ''' DrawPoints_MouseMovement.
    ''' </summary>
    Private Sub DaldatorZoomScrollBarY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ValueChanged
        '  if the user change the value -> SetZoomControl new refreshed with Invalidate;
        Dim vZoomControl As IZoomControl = DaldatorZoomControl1
        If DaldatorZoomControl1 Is Nothing Then Exit Sub
        If _Ignore Then Exit Sub
        '------------------------- real value-change...

        Dim vZoomEnabled As Boolean = vZoomControl.RangeYzoomEnabled
        Dim reversed As Boolean = vZoomControl.RangeY.Diff < 0
        Dim innerZoomRange As RangeF = DaldatorZoomScrollBar.GetRangeInner(Me, reversed, Axis.Y)

        SetZoomControlRangeYzoom(innerZoomRange)
        _InnerRefreshCall = True
        ' The control must implement ICarSystemControl, or this cast throws.
        CType(DaldatorZoomControl1, ICarSystemControl).Refresh() ' fixed reversed Axis

        _InnerRefreshCall = False
        vZoomControl = Nothing
    End Sub

    ''' <summary>
    ''' Overridable hook that sets the control's Y zoom range.
    ''' </summary>
    Protected Overridable Sub SetZoomControlRangeYzoom(ByVal value As RangeF)
        If DaldatorZoomControl1 Is Nothing Then Return
        DaldatorZoomControl1.SetRangeYzoom(value)
    End Sub

    Public Sub SetZoomControl(ByVal value As IZoomControl) Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.SetZoomControl
        If DaldatorZoomControl1 Is value Then SetStateZoomScrollBar() : Exit Sub
        DaldatorZoomControl1 = value
        ' As in the X bar, value must be a Control or Nothing for this assignment to succeed.
        HelpControl1 = value
        SetStateZoomScrollBar()
    End Sub

    Protected Overloads Sub SetStateZoomScrollBar()
        Dim vZoomControl As IZoomControl = DaldatorZoomControl1
        If DaldatorZoomControl1 Is Nothing _
            Then SetStateZoomScrollBar(Me, New RangeF(0, 100), New RangeF(0, 100), False, False, False, Axis.Y) : Exit Sub

        SetStateZoomScrollBar(Me, vZoomControl.RangeY, vZoomControl.RangeYzoom, vZoomControl.RangeYzoomEnabled, vZoomControl.RangeYzoomFreezed, vZoomControl.RangeYzoomed, Axis.Y)
        vZoomControl = Nothing
    End Sub

    ''' <summary>
    ''' Same _Ignore wrapping as the X bar, applied to the Y axis.
    ''' </summary>
    Protected Overridable Overloads Sub SetStateZoomScrollBar(ByVal vScrollBar As ScrollBar, ByVal vRangeTotal As RangeF, ByVal vRangeZoom As RangeF, _
      ByVal vZoomEnabled As Boolean, ByVal zoomFreezed As Boolean, ByVal vZoomed As Boolean, ByVal vAxis As Axis)
        ' set because changed and refreshed else loop
        _Ignore = True
        DaldatorZoomScrollBar.SetState(vScrollBar, vRangeTotal, vRangeZoom, vZoomEnabled, zoomFreezed, vZoomed, vAxis)
        _Ignore = False
    End Sub

    ReadOnly Property ZoomControl() As DALDATOR.Core.INTERFACEs.IZoomControl Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            Return DaldatorZoomControl1
        End Get
    End Property

End Class

''' <summary>
''' Vertical frame: hosts a DaldatorZoomScrollBarY on a black PictureBox and forwards the
''' IZoomScrollBar members to it.
''' </summary>
<ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
   Public Class DaldatorZoomScrollBarYframe : Inherits PictureBox : Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar

#Region " Windows Form Designer generated code "

    Friend WithEvents _ZoomScrollBarY As DaldatorZoomScrollBarY
#End Region
    Public Sub New()
        MyBase.New()
        CreateInstance()
    End Sub

    Public Sub New(ByVal vZoomControl As DALDATOR.Core.INTERFACEs.IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub

    Private Sub CreateInstance(Optional ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl = Nothing)
        _ZoomScrollBarY = New DaldatorZoomScrollBarY
        With _ZoomScrollBarY
            ' 1-pixel inset on the left, top and bottom. The right edge of the bar reaches the
            ' frame's edge.
            .Location = New System.Drawing.Point(1, 1)
            .Size = Me.Size - New Size(1, 2)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        End With
        Me.Controls.Add(_ZoomScrollBarY)
        MyBase.BackColor = System.Drawing.Color.Black

        ' Aufruf wegen lokale instance
        Me.SetZoomControl(value)
    End Sub

    ''' <summary>
    ''' Disposes the owned inner bar before the frame itself.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If MyBase.IsDisposed Then Return
        If _ZoomScrollBarY IsNot Nothing Then _ZoomScrollBarY.Dispose()
        _ZoomScrollBarY = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Delegates to the inner bar, and does nothing after disposal has cleared it.
    ''' </summary>
    Public Sub SetZoomControl(ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl) Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.SetZoomControl
        If _ZoomScrollBarY Is Nothing Then Return
        _ZoomScrollBarY.SetZoomControl(value)
    End Sub

    Public ReadOnly Property ZoomControl() As DALDATOR.Core.INTERFACEs.IZoomControl Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            If _ZoomScrollBarY Is Nothing Then Return Nothing
            Return _ZoomScrollBarY.ZoomControl
        End Get
    End Property

    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
End Class
