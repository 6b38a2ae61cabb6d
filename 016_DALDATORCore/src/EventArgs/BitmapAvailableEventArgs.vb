' Event data that carries one Bitmap reference, set once in the constructor and exposed read-only
' to BitmapAvailable handlers.
#Region " Imports "

Imports System.Drawing 

#End Region

Namespace EventArgs 

    <System.Diagnostics.DebuggerNonUserCode()> _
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
