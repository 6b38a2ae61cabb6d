' Thin static wrappers over System.Drawing.Graphics that create, clear, draw on and release a
' Graphics. Each drawing call first runs IsNullOrEmpty and throws a plain Exception when the
' target is Nothing or has an empty clip, so callers should pair Create with Delete and be ready
' for that exception.
Namespace Classes

    Public Class GraphicsEx

        Private Shared _vGraphics As Graphics

#Region "Graphics"
        Public Shared Sub Clear(ByRef vGraphics As Graphics)
            If GraphicsEx.IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
            ' Defaults the fill colour to white and goes through the two-argument overload, which
            ' repeats the emptiness check.
            GraphicsEx.Clear(vGraphics, Color.White)
        End Sub
        Public Shared Sub Clear(ByRef vGraphics As Graphics, ByVal vColor As Color)
            If GraphicsEx.IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
            vGraphics.Clear(vColor)
        End Sub
        Public Shared Sub DrawBitmap(ByRef vGraphics As Graphics, ByRef vBitmap As Bitmap, ByVal vSize As Size)
            If GraphicsEx.IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
            vGraphics.DrawImage(vBitmap, New Rectangle(New Point(0, 0), vSize))
        End Sub
        Public Shared Sub DrawFrame(ByRef vGraphics As Graphics, ByVal vSize As Size, ByRef vPen As Pen)
            If GraphicsEx.IsNullOrEmpty(vGraphics) Then Throw New Exception("No graphics control is presented")
            ' GDI+ outlines a rectangle one pixel wider and taller than its size, so shrinking by
            ' one keeps the frame inside: a 100 by 50 size gives a 99 by 49 rectangle covering
            ' pixels 0 to 99 and 0 to 49.
            vGraphics.DrawRectangle(vPen, New Rectangle(New Point(0, 0), (vSize - New Size(1, 1))))
        End Sub
        Public Shared Function Create(ByRef vBitmap As Bitmap) As Graphics
            If BitmapEx.IsEmptyOrNull(vBitmap) Then Throw New Exception("Bitmap is empty.")
            Return System.Drawing.Graphics.FromImage(vBitmap)
        End Function
        Public Shared Function Create(ByRef vControl As Control) As Graphics
            If vControl Is Nothing Then Throw New Exception("Control is empty.")
            Return vControl.CreateGraphics
        End Function
        ''' <summary>
        ''' Does nothing when the graphics is Nothing; a Graphics whose clip is empty is still disposed.
        ''' </summary>
        Public Shared Sub Delete(ByRef vGraphics As Graphics)
            If vGraphics Is Nothing Then Exit Sub
            vGraphics.Dispose()
            ' ByRef lets this clear the caller's own variable, so a later IsNullOrEmpty on it
            ' reports True.
            vGraphics = Nothing
        End Sub
        ''' <summary>
        ''' Empty means no usable drawing area: either Nothing, or a Graphics whose visible clip
        ''' region is empty.
        ''' </summary>
        Public Shared Function IsNullOrEmpty(ByRef vGraphics As Graphics) As Boolean
            If vGraphics Is Nothing Then
                Return True
            ElseIf vGraphics.IsClipEmpty Then
                Return True
            End If
            Return False
        End Function
#End Region

    End Class

End Namespace
