' Holds one pixel's red, green and blue bytes together with its x and y position, an index and the
' rounded average of the three channels. All of these are set once in the constructor and exposed
' as read-only fields.
Namespace Classes

    Public Class RGBf
        Public ReadOnly R, G, B, AVG As Byte
        Public ReadOnly x As Integer
        Public ReadOnly y As Integer
        Public ReadOnly Index As Integer
        Public Sub New(ByVal vR As Byte, ByVal vG As Byte, ByVal vB As Byte, ByVal vX As Integer, ByVal vY As Integer, ByVal vIndex As Integer)
            R = vR
            G = vG
            B = vB
            x = vX
            y = vY
            Index = vIndex
            ' CInt widens R before the addition, so a sum of up to 765 cannot overflow Byte. The /
            ' operator yields a Double, which CByte rounds to the nearest integer. For example,
            ' 10, 20, 31 gives 61 / 3 = 20.33, stored as 20, and 1, 2, 2 gives 1.67, stored as 2.
            AVG = CByte((CInt(R) + G + B) / 3)
        End Sub
    End Class

#If False Then ' RGBDivision is built from 016_DALDATORCore/src/Classes/MathOperators.vb
    <DebuggerNonUserCodeAttribute()> _
    Public Class RGBDivision

        Public Items() As Integer

        Public Sub New()
            CreateInstance(Nothing)
        End Sub

        Public Sub New(ByVal vItems() As Integer)
            If vItems Is Nothing Then
                CreateInstance(Nothing)
            Else
                CreateInstance(vItems)
            End If
        End Sub

        Public Sub New(ByVal vRGBDivision As RGBDivision)
            If vRGBDivision Is Nothing Then
                CreateInstance(Nothing)
            Else
                CreateInstance(vRGBDivision.Items)
            End If
        End Sub

        Private Sub CreateInstance(ByVal vItems() As Integer)

            If vItems Is Nothing OrElse vItems.Length = 0 Then
                ReDim Items(0 To (255 * 3))
                For vR As Integer = 0 To 255
                    For vG As Integer = 0 To 255
                        For vB As Integer = 0 To 255
                            Items(vR + vG + vB) = (vR + vG + vB) / 3
                        Next
                    Next
                Next
            Else
                ReDim Preserve Items(0 To vItems.Length - 1)
                Array.Copy(vItems, Items, vItems.Length)
            End If

        End Sub

    End Class
#End If

End Namespace
