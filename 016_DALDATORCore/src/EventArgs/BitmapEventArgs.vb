' Event data that carries one Bitmap reference, stored by the constructor and returned unchanged
' by its read-only property.
#Region " Imports "

Imports System.Drawing 

#End Region

Namespace EventArgs 

    <System.Diagnostics.DebuggerNonUserCode()> _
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
