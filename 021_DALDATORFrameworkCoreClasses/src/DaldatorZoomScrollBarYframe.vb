' A black picture box that frames a DaldatorZoomScrollBarY, inset one pixel and anchored on all
' sides so it resizes with the frame. Both constructors create the inner bar first and only then
' hand it the zoom control, since SetZoomControl forwards to the bar. ZoomControl reads back
' through the same bar. Dispose releases the inner bar before the base frame.
Imports DALDATOR.Framework.Core
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))>
Public Class DaldatorZoomScrollBarYframe
    Inherits Windows.Forms.PictureBox
    Implements IZoomScrollBar

    Friend WithEvents _ZoomScrollBarY As DALDATOR.Framework.Core.Classes.DaldatorZoomScrollBarY
    Sub New()
        CreateInstance()
    End Sub
    Sub New(ByVal vZoomControl As IZoomControl)
        CreateInstance(vZoomControl)
    End Sub
    Private Sub CreateInstance(Optional ByVal value As INTERFACEs.IZoomControl = Nothing)
        _ZoomScrollBarY = New DaldatorZoomScrollBarY()
        SetZoomControl(value)
        _ZoomScrollBarY.Location = New System.Drawing.Point(1, 1)
        ' Default PictureBox size 100x50 gives a 99x48 bar at (1,1). That leaves one black pixel
        ' on the top, left and bottom edges and none on the right, and the anchors keep those
        ' margins.
        _ZoomScrollBarY.Size = Me.Size - New Drawing.Size(1, 2)
        _ZoomScrollBarY.Anchor = Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Right
        Me.Controls.Add(_ZoomScrollBarY)
        Me.BackColor = Drawing.Color.Black

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes a second Dispose call do nothing. The bar is disposed and released so
        ' ZoomControl then returns Nothing.
        If IsDisposed = False Then
            If _ZoomScrollBarY IsNot Nothing Then _ZoomScrollBarY.Dispose()
            _ZoomScrollBarY = Nothing
            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Sub SetZoomControl(value As INTERFACEs.IZoomControl) Implements IZoomScrollBar.SetZoomControl
        ' Ignored once the bar has been released by Dispose.
        If _ZoomScrollBarY IsNot Nothing Then _ZoomScrollBarY.SetZoomControl(value)
    End Sub

    Public ReadOnly Property ZoomControl As INTERFACEs.IZoomControl Implements IZoomScrollBar.ZoomControl
        Get
            Return If(_ZoomScrollBarY Is Nothing, Nothing, _ZoomScrollBarY.ZoomControl)
        End Get
    End Property

    Public ReadOnly Property IsDisposed As Boolean Implements IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property


End Class
End Namespace
