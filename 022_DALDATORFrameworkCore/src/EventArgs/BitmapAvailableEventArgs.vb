' Passes a Bitmap to handlers. The property returns the very object the raiser supplied, so a
' handler that disposes or edits it affects every other reader.
Imports System.ComponentModel
Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class BitmapAvailableEventArgs
        Inherits System.EventArgs

        Private _vBitmap As Bitmap

        Public Sub New(ByVal vBitmap As Bitmap)
            _vBitmap = vBitmap
        End Sub
        Public ReadOnly Property Bitmap() As Bitmap
            Get
                Return _vBitmap
            End Get
        End Property

    End Class
End Namespace
