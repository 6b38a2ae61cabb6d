' Builds lookup tables indexed by the sum of three 0-255 channel values, 0 to 765. RGBAddition
' maps each sum to itself, and RGBDivision maps it to the sum divided by three or copies a given
' table.
Namespace Classes
<DebuggerNonUserCode()> _
Public Class RGBAddition
    Public Items As Int32()

    Public Sub New()
        ' ReDim takes the upper bound, so there are 766 entries, indexes 0 to 765. The loops visit
        ' all 16,777,216 combinations but only rewrite those entries.
        ReDim Items(764 + 1)
        For R As Integer = 0 To 255 Step 1
            For g As Integer = 0 To 255 Step 1
                For B As Integer = 0 To 255 Step 1
                    Items(R + g + B) = R + g + B
                Next
            Next
        Next
    End Sub

End Class

<DebuggerNonUserCode()> _
Public Class RGBDivision
    Public Items As Int32()

    Public Sub New()
        CreateInstance(Nothing)
    End Sub

    Public Sub New(ByVal vItems() As Int32)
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

    Private Sub CreateInstance(ByVal vItems() As Int32)

        If vItems Is Nothing OrElse vItems.Length = 0 Then
            ReDim Items(764 + 1)
            For R As Integer = 0 To 255 Step 1
                For g As Integer = 0 To 255 Step 1
                    For B As Integer = 0 To 255 Step 1
                        ' The Double quotient is rounded on assignment to Int32: sum 4 gives 1.33,
                        ' stored as 1, and sum 5 gives 1.67, stored as 2.
                        Items(R + g + B) = (R + g + B) / 3.0
                    Next
                Next
            Next
        Else
            ' Resizing the still-Nothing Items allocates a new array, so the caller's array is
            ' copied, not shared.
            System.Array.Resize(Items, vItems.Length)
            System.Array.Copy(vItems, Items, vItems.Length)
        End If
    End Sub
End Class
End Namespace
