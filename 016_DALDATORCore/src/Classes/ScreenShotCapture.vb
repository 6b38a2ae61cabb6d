Namespace Classes
    ''' <summary>
    ''' Takes a picture of a window as it is shown on the screen.
    ''' </summary>
    Public Class ScreenShotCapture

        ''' <summary>
        ''' The screen area of the window with the given handle, or Nothing when the handle is no
        ''' control of this program.
        ''' </summary>
        Public Function CaptureWindow(ByVal handle As IntPtr) As Bitmap
            Dim window As Control = Control.FromHandle(handle)
            If window Is Nothing OrElse window.Width < 1 OrElse window.Height < 1 Then Return Nothing
            Dim bounds As Rectangle = If(window.Parent Is Nothing, window.Bounds, window.RectangleToScreen(window.ClientRectangle))
            Dim bmp As New Bitmap(bounds.Width, bounds.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size)
            End Using
            Return bmp
        End Function

    End Class
End Namespace
