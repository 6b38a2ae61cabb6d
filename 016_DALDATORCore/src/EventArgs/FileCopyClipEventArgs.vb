' Event data that starts with no image. A handler supplies a bitmap through SetImage, and the code
' that raised the event reads it back from Image, which stays Nothing if no handler sets one.
Imports DALDATOR.Core.Classes

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileCopyClipEventArgs
    Inherits System.EventArgs

    Friend _Image As System.Drawing.Bitmap

    Public Sub New()
    End Sub

    Public Sub SetImage(ByVal copyClipImage As System.Drawing.Bitmap)
        _Image = copyClipImage
    End Sub
    Public ReadOnly Property Image() As System.Drawing.Bitmap
        Get
            Return _Image
        End Get
    End Property
End Class
End Namespace
