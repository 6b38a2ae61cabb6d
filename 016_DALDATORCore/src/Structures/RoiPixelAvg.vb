' Pairs a point Location with an integer Index as public fields and defines equality operators,
' where <> is built as the negation of = so both follow any change to =.
Namespace Structures
''' <summary>
''' Location and Index are public fields.
''' </summary>
Public Structure RoiPixelAvg

    Public Location As Point
    Public Index As Integer

    Public Sub New(vPixelPntArray As Point())

    End Sub

    Public Shared Operator =(obj1 As RoiPixelAvg, obj2 As RoiPixelAvg) As Boolean
        Return False
    End Operator

    Public Shared Operator <>(obj1 As RoiPixelAvg, obj2 As RoiPixelAvg) As Boolean
        Return Not (obj1 = obj2)
    End Operator
End Structure
End Namespace
