' Defines a small point value type that pairs a Double X with a Single Y, compares both
' coordinates exactly and combines points one coordinate at a time through overloaded operators.
Namespace Structures
#Region "OsiPointF"

    ''' <summary>
    ''' OsiRamData uses X as a millisecond offset. Equality compares X and Y exactly, with no
    ''' tolerance.
    ''' </summary>
    Public Structure OsiPointF
        Public X As Double
        Public Y As Single

        Public Sub New(ByVal x As Double, ByVal y As Single)

            Me.X = x
            Me.Y = y

        End Sub

        Public Shared Operator =(ByVal obj1 As OsiPointF, ByVal obj2 As OsiPointF) As Boolean

            Return ((obj1.X = obj2.X) AndAlso (obj1.Y = obj2.Y))

        End Operator
        Public Shared Operator <>(ByVal obj1 As OsiPointF, ByVal obj2 As OsiPointF) As Boolean

            Return Not (obj1 = obj2)

        End Operator

        Public Shared Operator +(ByVal obj1 As OsiPointF, ByVal obj2 As OsiPointF) As OsiPointF

            Return New OsiPointF(obj1.X + obj2.X, obj1.Y + obj2.Y)

        End Operator

        Public Shared Operator -(ByVal obj1 As OsiPointF, ByVal obj2 As OsiPointF) As OsiPointF

            ' Each coordinate is subtracted separately, so (1750, 3) minus (1500, 1) gives (250,
            ' 2). X keeps Double precision and Y stays Single.
            Return New OsiPointF(obj1.X - obj2.X, obj1.Y - obj2.Y)

        End Operator

    End Structure

#End Region

End Namespace
