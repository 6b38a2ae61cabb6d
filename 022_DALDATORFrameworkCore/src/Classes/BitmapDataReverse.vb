' Precomputes, for each pixel of a packed three-bytes-per-pixel image, the byte offsets of its
' blue, green and red components. BitmapPixelIndArray visits the pixels row by row and wraps each
' running offset in a BitmapByteIndex, so list item n holds the offsets of the n-th pixel visited.
' Rows are treated as contiguous runs of width times three bytes.
Namespace Classes

    Public Class BitmapByteIndex

        Public ReadOnly Index As Integer
        Public ReadOnly IndexR As Integer
        Public ReadOnly IndexG As Integer
        Public ReadOnly IndexB As Integer
        Public ReadOnly IndexA As Integer

        ''' <summary>
        ''' Components are taken in B, G, R order from the start offset, and IndexA is -1 because
        ''' there is no alpha byte.
        ''' </summary>
        Public Sub New(ByVal vIndex As Integer)
            Index = vIndex
            IndexB = vIndex
            IndexG = vIndex + 1
            IndexR = vIndex + 2
            IndexA = -1
        End Sub


    End Class

    Public Class BitmapPixelIndArray
        Inherits ArrayList

        Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vBottomTop As Boolean)

            Dim vIndex As Integer = 0
            Select Case vBottomTop
                Case False ' TopBottom
                    ' The index grows by three per pixel, so a 4 x 2 bitmap yields offsets 0 to 21.
                    For vY As Integer = 0 To vHeight - 1
                        For vX = 0 To vWidth - 1
                            Add(New BitmapByteIndex(vIndex))
                            vIndex = vIndex + 3
                        Next
                    Next
                ' Rows are added from last to first.
                Case True ' BottomTop
                    Dim vStep As Integer = 3
                    For vY As Integer = vHeight - 1 To 0 Step -1
                        ' Each row restarts from its own offset: width 4 and height 2 give 12, 15,
                        ' 18, 21, then 0, 3, 6, 9.
                        vIndex = vY * vWidth * vStep
                        For vX As Integer = 0 To vWidth - 1
                            Add(New BitmapByteIndex(vIndex))
                            vIndex = vIndex + vStep
                        Next
                    Next
            End Select

        End Sub

    End Class

    Public Class Pixel

        Public ReadOnly Location As Point
        Public ReadOnly X As Integer
        Public ReadOnly Y As Integer

        Public Sub New()

        End Sub

    End Class

End Namespace
