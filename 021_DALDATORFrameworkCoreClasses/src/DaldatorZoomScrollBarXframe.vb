' Wraps a DaldatorZoomScrollBarX in a black PictureBox that shows as a thin frame around it. The
' inner bar is created in the constructor, inset by one pixel at left, right and bottom, and
' anchored on all sides so the border stays as the frame resizes. SetZoomControl and ZoomControl
' only forward to the inner bar, which does all syncing with the zoom control.
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
Public Class DaldatorZoomScrollBarXframe
    Inherits System.Windows.Forms.PictureBox
    Implements DALDATOR.Framework.Core.INTERFACEs.IZoomScrollBar

#Region " Windows Form Designer generated code "

    Public Sub New()
        CreateInstance(Nothing)
    End Sub
    Public Sub New(vZoomControl As DALDATOR.Framework.Core.INTERFACEs.IZoomControl)
        CreateInstance(vZoomControl)
    End Sub

    ''' <summary>
    ''' Disposes the inner bar before the base, and only when not already disposed.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsDisposed Then
            If _ZoomScrollBarX IsNot Nothing Then _
                _ZoomScrollBarX.Dispose()
            _ZoomScrollBarX = Nothing

            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region


    Friend WithEvents _ZoomScrollBarX As DaldatorZoomScrollBarX


    Private Sub CreateInstance(Optional value As DALDATOR.Framework.Core.INTERFACEs.IZoomControl = Nothing)
        _ZoomScrollBarX = New DaldatorZoomScrollBarX
        _ZoomScrollBarX.Location = New System.Drawing.Point(1, 0)
        ' Uses the frame's Size at construction time, and the anchors keep the margins afterwards;
        ' a 200x18 frame gives a 198x17 bar at (1,0).
        _ZoomScrollBarX.Size = Size - New System.Drawing.Size(2, 1)
        _ZoomScrollBarX.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom

        Controls.Add(_ZoomScrollBarX)

        SetZoomControl(value)

        Me.BackColor = System.Drawing.Color.Black
    End Sub

#Region "IZoomScrollBar"
    Public Sub SetZoomControl(value As DALDATOR.Framework.Core.INTERFACEs.IZoomControl) Implements INTERFACEs.IZoomScrollBar.SetZoomControl
        If _ZoomScrollBarX IsNot Nothing Then
            _ZoomScrollBarX.SetZoomControl(value)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing once the inner bar has been cleared in Dispose.
    ''' </summary>
    ReadOnly Property ZoomControl As INTERFACEs.IZoomControl Implements INTERFACEs.IZoomScrollBar.ZoomControl
        Get
            If _ZoomScrollBarX Is Nothing Then
                Return Nothing
            Else
                Return _ZoomScrollBarX.ZoomControl
            End If
        End Get
    End Property

    Public ReadOnly Property IsDisposed As Boolean Implements IZoomScrollBar.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

#End Region

End Class

End Namespace
