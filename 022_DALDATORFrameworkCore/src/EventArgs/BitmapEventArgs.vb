' Same shape as BitmapAvailableEventArgs: one Bitmap reference, stored without checks and returned
' as is, so handlers share the raiser's object rather than a copy.
Imports System.ComponentModel
Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class BitmapEventArgs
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
