' Shared helpers that check a Graphics before clearing it, drawing a bitmap or drawing a frame,
' create a Graphics for a bitmap or a control, and dispose one while setting the caller's variable
' to Nothing through ByRef.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes
Public Class GraphicsEx

#Region "Objects property"
    Private Shared _vGraphics As Graphics
#End Region

#Region "Shared Functions"
    Public Shared Sub Clear(ByRef vGraphics As Graphics)
        If IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
        ' White is the default colour; the same check runs again inside the two-argument overload.
        Clear(vGraphics, Color.White)
    End Sub
    Public Shared Sub Clear(ByRef vGraphics As Graphics, vColor As Color)
        If IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
        vGraphics.Clear(vColor)
    End Sub
    Public Shared Sub DrawBitmap(ByRef vGraphics As Graphics, ByRef vBitmap As Bitmap, vSize As Size)
        If IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
        vGraphics.DrawImage(vBitmap, New Rectangle(New Point(0, 0), vSize))
    End Sub
    Public Shared Sub DrawFrame(ByRef vGraphics As Graphics, vSize As Size, ByRef vPen As Pen)
        If IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
        ' A missing pen falls back to red. The rectangle is one pixel smaller, so for 100x50 it
        ' spans 0 to 99 by 0 to 49 and stays inside the surface.
        vGraphics.DrawRectangle(If(vPen, System.Drawing.Pens.Red), New Rectangle(New Point(0, 0), vSize - New Size(1, 1)))
    End Sub
    Public Shared Function Create(ByRef vBitmap As Bitmap) As Graphics
        If BitmapEx.IsEmptyOrNull(vBitmap) Then Throw New Exception("Bitmap is empty.")
        Create = Graphics.FromImage(vBitmap)
    End Function
    ''' <summary>
    ''' CreateGraphics returns a drawing surface for the control, which the caller must dispose, for
    ''' example through Delete.
    ''' </summary>
    Public Shared Function Create(ByRef vControl As Control) As Graphics
        If vControl Is Nothing Then Throw New Exception("Control is empty.")
        Create = vControl.CreateGraphics
    End Function
    Public Shared Sub Delete(ByRef vGraphics As Graphics)
        If vGraphics Is Nothing Then Exit Sub
        vGraphics.Dispose()
        vGraphics = Nothing
    End Sub
    ''' <summary>
    ''' A Graphics with an empty clip region counts as empty, so the methods above throw for it.
    ''' Delete still disposes it.
    ''' </summary>
    Public Shared Function IsNullOrEmpty(ByRef vGraphics As Graphics) As Boolean
        If vGraphics Is Nothing Then Return True
        If vGraphics.IsClipEmpty Then Return True
        Return False
    End Function
#End Region

End Class
End Namespace
