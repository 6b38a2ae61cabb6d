' Keeps scroll bars and a zoomable control's visible range in step, in both directions. A bar
' bound through SetZoomControl rereads the control's total and zoomed range whenever that control
' paints, and pushes them into Minimum, Maximum, Value and LargeChange through the shared
' DaldatorZoomScrollBar.SetState. Whenever Value changes outside SetState, ValueChanged turns
' Value and LargeChange back into a zoom range through GetRangeInner and sets it on the control.
' Two flags break the loop: _Ignore is raised while SetState writes the bar, so the resulting
' ValueChanged is dropped, and _InnerRefreshCall is raised around the bar's own Refresh of the
' control, so that paint does not resync the bar. The X and Y bars differ in which axis they read
' and in when the thumb position is mirrored.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace DALDATOR.Framework.Core.Classes

<System.Diagnostics.DebuggerNonUserCode()> _
Public Class HScrollBarEx
    Inherits HScrollBar

    ''' <summary>
    ''' Every message goes through the base handler inside a Try, and any exception it throws is
    ''' caught here and passed to Basics.HandleException wrapped in an ExConsoleException.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
Public Class VScrollBarEx
    Inherits VScrollBar

    ''' <summary>
    ''' Same catch-and-forward wrapper as HScrollBarEx, for the vertical bar.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub
End Class

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.VScrollBar))> _
Public Class DaldatorZoomScrollBarY
    Inherits VScrollBarEx
    Implements INTERFACEs.IZoomScrollBar

    ''' <summary>
    ''' Satisfies IZoomScrollBar with a member of the same name as Control.IsDisposed, forwarding to
    ''' it.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean Implements IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' The body runs only when not already disposed; setting the WithEvents fields to Nothing
    ''' detaches the Paint handler, so a disposed bar is no longer resynced when the zoom control
    ''' paints.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsDisposed Then
            DaldatorZoomControl1 = Nothing
            HelpControl1 = Nothing

            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        ' With no control, SetZoomControl finds Nothing equal to Nothing and still resyncs, so a
        ' new bar starts at Minimum 0, Maximum 100.
        CreateInstance(Nothing)
    End Sub
    Public Sub New(vZoomControl As IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub

#End Region

    ''' <summary>
    ''' Bound zoom control; HelpControl1 holds the same object typed as Control, because Paint is
    ''' handled through that field.
    ''' </summary>
    Friend WithEvents DaldatorZoomControl1 As IZoomControl
    Friend WithEvents HelpControl1 As Control

    ''' <summary>
    ''' _Ignore is True only while SetState writes the bar; _InnerRefreshCall is True only while
    ''' ValueChanged refreshes the control.
    ''' </summary>
    Friend _Ignore As Boolean
    Friend _InnerRefreshCall As Boolean
    Private Sub CreateInstance(Optional value As IZoomControl = Nothing)
        SetZoomControl(value)
    End Sub
    ''' <summary>
    ''' Despite its name, this listens to HelpControl1.Paint: each repaint of the zoom control that
    ''' the bar did not trigger itself resyncs the bar, which is how range changes made elsewhere
    ''' reach it.
    ''' </summary>
    Private Sub DaldatorZoomControl1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles HelpControl1.Paint
        If Not _InnerRefreshCall AndAlso Not _Ignore Then
            SetStateZoomScrollBar()
        End If
    End Sub
    Private Sub DaldatorZoomScrollBarY_ValueChanged(sender As Object, e As System.EventArgs) Handles MyBase.ValueChanged
        Dim __DaldatorZoomControl As IZoomControl = DaldatorZoomControl1


        ' Skipped while SetState is writing Value, otherwise the bar would write back the range it
        ' just read.
        If DaldatorZoomControl1 IsNot Nothing AndAlso Not _Ignore Then

            Dim vZoomEnabled As Boolean = __DaldatorZoomControl.RangeYzoomEnabled
            'scrollBar bedeutet value up (Negativ) also der wert steigt
            Dim vRangeYzoom As RangeF = DaldatorZoomScrollBar.GetRangeInner(Me, __DaldatorZoomControl.RangeY.Diff < 0, Core.Enums.Axis.Y)
            ' The Y bar mirrors the thumb when the total RangeY is ascending. For example, with
            ' Minimum 0, Maximum 100, LargeChange 21 and Value 70, RangeYzoom becomes 10..30.
            SetZoomControlRangeYzoom(vRangeYzoom)
            ' The flag makes the Paint handler skip any paint raised during this Refresh, so the
            ' bar does not reset itself while being moved.
            _InnerRefreshCall = True
            DaldatorZoomControl1.Refresh()
            _InnerRefreshCall = False

        End If
    End Sub

    ''' <summary>
    ''' Overridable hook for how the computed range reaches the control.
    ''' </summary>
    Protected Overridable Sub SetZoomControlRangeYzoom(value As RangeF)
        If DaldatorZoomControl1 IsNot Nothing Then
            DaldatorZoomControl1.SetRangeYzoom(value)

        End If
    End Sub

    ''' <summary>
    ''' Binding the same control again only resyncs. Otherwise value must be Nothing or a Control,
    ''' since DirectCast to Control throws for anything else; assigning the WithEvents field moves
    ''' the Paint handler from the old control to the new one.
    ''' </summary>
    Public Sub SetZoomControl(value As INTERFACEs.IZoomControl) Implements INTERFACEs.IZoomScrollBar.SetZoomControl
        If DaldatorZoomControl1 Is value Then
            SetStateZoomScrollBar()
            Exit Sub
        End If

        DaldatorZoomControl1 = value
        HelpControl1 = DirectCast(value, Control)
        SetStateZoomScrollBar()
    End Sub
    ''' <summary>
    ''' With no control bound, the bar is reset to a 0..100 range with the zoom covering all of it.
    ''' </summary>
    Protected Sub SetStateZoomScrollBar()
        Dim vZoomControl As Core.INTERFACEs.IZoomControl = DaldatorZoomControl1

        If DaldatorZoomControl1 Is Nothing Then
            SetStateZoomScrollBar(Me, New RangeF(0, 100), New RangeF(0, 100), False, False, False, Core.Enums.Axis.Y)
            Exit Sub
        End If

        SetStateZoomScrollBar(Me, vZoomControl.RangeY, vZoomControl.RangeYzoom, vZoomControl.RangeYzoomEnabled, _
        vZoomControl.RangeYzoomFreezed, vZoomControl.RangeYzoomed, Core.Enums.Axis.Y)
    End Sub
    ''' <summary>
    ''' _Ignore brackets SetState so the Value it assigns does not come back through ValueChanged as
    ''' a user scroll.
    ''' </summary>
    Protected Overridable Sub SetStateZoomScrollBar(vScrollBar As ScrollBar, vRangeTotal As RangeF, vRangeZoom As RangeF, vZoomEnabled As Boolean, zoomFreezed As Boolean, vZoomed As Boolean, vAxis As Core.Enums.Axis)
        _Ignore = True
        DaldatorZoomScrollBar.SetState(vScrollBar, vRangeTotal, vRangeZoom, vZoomEnabled, zoomFreezed, vZoomed, vAxis)
        _Ignore = False
    End Sub

    Public ReadOnly Property ZoomControl As INTERFACEs.IZoomControl Implements INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            Return DaldatorZoomControl1
        End Get
    End Property
End Class

''' <summary>
''' Stateless helpers shared by the X and Y bars. SetState and GetRangeInner invert each other for a
''' given bar, since both mirror over the same limit, Maximum - LargeChange + 1.
''' </summary>
Public Class DaldatorZoomScrollBar

    ''' <summary>
    ''' Makes Minimum and Maximum match rangeTotal in ascending order, writing each only when it
    ''' differs. CInt rounds, so a total of 0.4..99.6 gives 0..100.
    ''' </summary>
    Public Shared Sub Initialized(scrollBar As ScrollBar, rangeTotal As RangeF, axis As Core.Enums.Axis)
        If scrollBar Is Nothing Then Exit Sub


        If rangeTotal.Diff < 0 Then
            rangeTotal.Reverse()
        End If

        If scrollBar.Maximum <> rangeTotal.Max Then
            scrollBar.Maximum = CInt(rangeTotal.Max)
        End If
        If scrollBar.Minimum <> rangeTotal.Min Then
            scrollBar.Minimum = CInt(rangeTotal.Min)
        End If
    End Sub


    ''' <summary>
    ''' The zoom is made ascending and clamped to the total, then placed as the thumb. LargeChange
    ''' ends as the zoom span + 1, so Value..Value+LargeChange-1 covers the zoom with both ends
    ''' included. A zoom that does not fit the bar gives a thumb over the whole track.
    ''' </summary>
    Public Shared Sub SetState(scrollBar As ScrollBar, rangeTotal As RangeF, rangeZoom As RangeF, zoomEnabled As Boolean, zoomFreezed As Boolean, zoomed As Boolean, axis As Core.Enums.Axis)
        Initialized(scrollBar, rangeTotal, axis)
        If scrollBar Is Nothing Then Exit Sub

        ' Taken before reversing; together with the axis it decides whether Value is mirrored.
        Dim vReversed = rangeZoom.Diff < 0
        If vReversed Then
            rangeZoom.Reverse()
        End If
        If rangeTotal.Diff > 0 Then
            If rangeZoom.Min < rangeTotal.Min Then
                rangeZoom.Min = rangeTotal.Min
            End If
            If rangeZoom.Max > rangeTotal.Max Then
                rangeZoom.Max = rangeTotal.Max
            End If
        Else
            ' For a descending total, each zoom bound is compared against the opposite end of the
            ' total.
            If rangeZoom.Min < rangeTotal.Max Then
                rangeZoom.Min = rangeTotal.Max
            End If
            If rangeZoom.Max > rangeTotal.Min Then
                rangeZoom.Max = rangeTotal.Min
            End If
        End If

        Dim value = scrollBar.Value
        Dim largeChange = scrollBar.LargeChange
        Dim vRangeScrollBar As New RangeF(scrollBar.Minimum, scrollBar.Maximum)

        ' A zoom outside Minimum..Maximum falls to the full-track case below.
        If vRangeScrollBar.Contains(rangeZoom) Then
            Select Case axis
                Case Core.Enums.Axis.X

                    ' Span only; the +1 for inclusive ends is added after the Select.
                    largeChange = CInt(rangeZoom.Diff)
                    If Not vReversed Then
                        value = CInt(rangeZoom.Min)
                    Else
                        Dim vMin As Integer = scrollBar.Minimum
                        ' A scroll bar's Value reaches at most Maximum - LargeChange + 1, with the
                        ' LargeChange set below (the new span + 1). Mirroring over Minimum..that
                        ' limit: with Minimum 0, Maximum 100 and LargeChange 21 the limit is 80, so
                        ' zoom.Min 10 becomes Value 70.
                        Dim vMax As Integer = scrollBar.Maximum - (largeChange + 1) + 1
                        value = CInt(New LinearEq().GetY(rangeZoom.Min, _
                                                            New RangeF(vMin, vMax), New RangeF(vMax, vMin)))
                    End If
                Case Core.Enums.Axis.Y


                    largeChange = CInt(rangeZoom.Diff)

                    ' Y mirrors in the opposite case to X: a descending zoom is used directly, an
                    ' ascending one is mirrored.
                    If vReversed Then
                        value = CInt(rangeZoom.Min)
                    Else
                        Dim vMin As Integer = scrollBar.Minimum
                        ' Same limit as in the X branch, so Minimum 0, Maximum 100 and zoom 10..30
                        ' give Value 70 here as well.
                        Dim vMax As Integer = scrollBar.Maximum - (largeChange + 1) + 1
                        value = CInt(New LinearEq().GetY(rangeZoom.Min, _
                         New RangeF(vMin, vMax), New RangeF(vMax, vMin)))

                    End If
            End Select
        Else
            ' Thumb over the whole track: Minimum 0, Maximum 100 ends with Value 0 and LargeChange
            ' 101.
            largeChange = scrollBar.Maximum - scrollBar.Minimum
            value = scrollBar.Minimum
        End If

        With rangeTotal
            largeChange += 1

            ' Value passes through rangeTotal.CC before assignment. Value and LargeChange are
            ' written only when they differ, and a changed Value raises ValueChanged, which the
            ' bars drop through _Ignore.
            value = CInt(.CC(CDbl(value)))
            If scrollBar.Value <> value Then
                scrollBar.Value = value
            End If

            If scrollBar.LargeChange <> largeChange Then
                scrollBar.LargeChange = CInt(largeChange)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The thumb Value..Value+LargeChange-1 is the zoom, mirrored over
    ''' Minimum..Maximum-LargeChange+1 for X when vReversed and for Y when not. Unmirrored, Value 10
    ''' with LargeChange 21 gives 10..30. The result is ascending in every case; a Nothing bar or
    ''' any other axis returns Nothing.
    ''' </summary>
    Public Shared Function GetRangeInner(vScrollBar As ScrollBar, vReversed As Boolean, vAxis As Core.Enums.Axis) As RangeF
        If vScrollBar Is Nothing Then Return Nothing
        Dim vLinearEq As New LinearEq
        Select Case vAxis
            Case Core.Enums.Axis.X

                If Not vReversed Then
                    Return New RangeF(vScrollBar.Value, vScrollBar.Value + vScrollBar.LargeChange - 1)
                Else
                    Dim vMin As Integer = vScrollBar.Minimum
                    Dim vMax As Integer = vScrollBar.Maximum - vScrollBar.LargeChange + 1
                    Dim valueL As Integer = CInt(vLinearEq.GetY(vScrollBar.Value, _
                                                               New RangeF(vMin, vMax), New RangeF(vMax, vMin)))

                    Return New RangeF(valueL, valueL + vScrollBar.LargeChange - 1)
                End If
            Case Core.Enums.Axis.Y

                If vReversed Then
                    Return New RangeF(vScrollBar.Value, vScrollBar.Value + vScrollBar.LargeChange - 1)
                Else
                    Dim vMin As Integer = vScrollBar.Minimum
                    Dim vMax As Integer = vScrollBar.Maximum - vScrollBar.LargeChange + 1
                    Dim value As Integer = CInt(vLinearEq.GetY(vScrollBar.Value, _
                                                               New RangeF(vMin, vMax), New RangeF(vMax, vMin)))
                    Return New RangeF(value, value + vScrollBar.LargeChange - 1)
                End If
        End Select
        Return Nothing
    End Function

End Class

''' <summary>
''' Horizontal counterpart of DaldatorZoomScrollBarY for RangeX and RangeXzoom. It also switches
''' DrawPoints_MouseMovement of an IOsiControl around scrolling.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
Public Class DaldatorZoomScrollBarX
    Inherits HScrollBarEx
    Implements IZoomScrollBar

#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' The body runs only when not already disposed; clearing the WithEvents fields detaches the
    ''' Paint handler from the zoom control.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsDisposed Then
            DaldatorZoomControl1 = Nothing
            DaldatorZoomControlPainthelper = Nothing

            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        CreateInstance(Nothing)
    End Sub
    Public Sub New(vZoomControl As IZoomControl)
        MyBase.New()
        CreateInstance(vZoomControl)
    End Sub

#End Region

    Friend WithEvents DaldatorZoomControl1 As IZoomControl
    Friend WithEvents DaldatorZoomControlPainthelper As Control

    Friend _Ignore As Boolean
    Friend _InnerRefreshCall As Boolean

    Private Sub CreateInstance(Optional value As IZoomControl = Nothing)
        SetZoomControl(value)
    End Sub


    Private Sub DaldatorZoomControl1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles DaldatorZoomControlPainthelper.Paint
        If Not _InnerRefreshCall AndAlso Not _Ignore Then
            SetStateZoomScrollBar()
        End If
    End Sub

    ''' <summary>
    ''' After base processing, a left button press on the bar calls
    ''' SetDrawPoints_MouseMovement(False) on an IOsiControl zoom control and refreshes it only if
    ''' that call returns True. Scrolling sets DrawPoints_MouseMovement back to True in
    ''' SetZoomControlRangeXzoom.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        If m.Msg = Val("&H0201") Then '^ WM_LBUTTONDOWN
            If TypeOf ZoomControl Is IOsiControl AndAlso DirectCast(ZoomControl, IOsiControl).SetDrawPoints_MouseMovement(False) Then
                ZoomControl.Refresh()
            End If
        End If
    End Sub
    Private Sub DaldatorZoomScrollBarX_ValueChanged(sender As Object, e As System.EventArgs) Handles MyBase.ValueChanged
        Dim __DaldatorZoomControl As IZoomControl = DaldatorZoomControl1


        If DaldatorZoomControl1 IsNot Nothing AndAlso Not _Ignore Then

            Dim vZoomEnabled As Boolean = __DaldatorZoomControl.RangeXzoomEnabled
            'scrollBar bedeutet value up (Positiv) also der wert steigt
            Dim vRangeXzoom As RangeF = DaldatorZoomScrollBar.GetRangeInner(Me, __DaldatorZoomControl.RangeX.Diff < 0, Core.Enums.Axis.X)
            SetZoomControlRangeXzoom(vRangeXzoom)
            _InnerRefreshCall = True
            DaldatorZoomControl1.Refresh()
            _InnerRefreshCall = False

        End If
    End Sub

    Protected Overridable Sub SetZoomControlRangeXzoom(value As RangeF)
        If DaldatorZoomControl1 IsNot Nothing Then
            If TypeOf ZoomControl Is IOsiControl Then
                DirectCast(ZoomControl, IOsiControl).DrawPoints_MouseMovement = True
            End If

            DaldatorZoomControl1.SetRangeXzoom(value)

        End If
    End Sub
    ''' <summary>
    ''' Same binding rules as the Y bar: rebinding the same control only resyncs, and value must be
    ''' Nothing or a Control for the DirectCast.
    ''' </summary>
    Public Sub SetZoomControl(value As IZoomControl) Implements IZoomScrollBar.SetZoomControl
        If DaldatorZoomControl1 Is value Then
            SetStateZoomScrollBar()
            Exit Sub
        End If

        DaldatorZoomControl1 = value
        DaldatorZoomControlPainthelper = DirectCast(value, Control)

        SetStateZoomScrollBar()
    End Sub
    ''' <summary>
    ''' Unbound bars fall back to 0..100 with the zoom covering it all.
    ''' </summary>
    Protected Sub SetStateZoomScrollBar()
        Dim vZoomControl As Core.INTERFACEs.IZoomControl = DaldatorZoomControl1

        If DaldatorZoomControl1 Is Nothing Then
            SetStateZoomScrollBar(Me, New RangeF(0, 100), New RangeF(0, 100), False, False, False, Core.Enums.Axis.X)
            Exit Sub
        End If

        SetStateZoomScrollBar(Me, vZoomControl.RangeX, vZoomControl.RangeXzoom, vZoomControl.RangeXzoomEnabled, _
            vZoomControl.RangeXzoomFreezed, vZoomControl.RangeXzoomed, Core.Enums.Axis.X)
    End Sub
    ''' <summary>
    ''' _Ignore keeps the Value written by SetState from being handled as a user scroll.
    ''' </summary>
    Protected Overridable Sub SetStateZoomScrollBar(vScrollBar As ScrollBar, vRangeTotal As RangeF, vRangeZoom As RangeF, vZoomEnabled As Boolean, zoomFreezed As Boolean, vZoomed As Boolean, vAxis As Core.Enums.Axis)
        _Ignore = True
        DaldatorZoomScrollBar.SetState(vScrollBar, vRangeTotal, vRangeZoom, vZoomEnabled, zoomFreezed, vZoomed, vAxis)

        _Ignore = False
    End Sub

    Public ReadOnly Property ZoomControl As INTERFACEs.IZoomControl Implements INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            Return DaldatorZoomControl1
        End Get
    End Property

    Public ReadOnly Property IsDisposed As Boolean Implements IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
End Class

End Namespace
