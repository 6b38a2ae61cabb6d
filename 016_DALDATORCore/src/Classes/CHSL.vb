' Holds hue, saturation and lightness as doubles, and keeps each one within 0 to 1.
Namespace Classes
    Public Class CHSL

#Region " Private Member "

        ''' <summary>
        ''' Each field starts at 0, which is also its lower bound.
        ''' </summary>
        Private _h As Double = 0.0
        Private _s As Double = 0.0
        Private _l As Double = 0.0

#End Region

#Region " Property_Public "

        Public Property H() As Double
            Get
                Return _h
            End Get
            Set(ByVal Value As Double)
                _h = Value
                ' Out-of-range values are clamped rather than rejected, so 1.5 becomes 1 and -0.2
                ' becomes 0. The S and L setters do the same.
                _h = IIf(_h > 1, 1, IIf(_h < 0, 0, _h))
            End Set
        End Property

        Public Property S() As Double
            Get
                Return _s
            End Get
            Set(ByVal Value As Double)
                _s = Value
                _s = IIf(_s > 1, 1, IIf(_s < 0, 0, _s))
            End Set
        End Property

        Public Property L() As Double
            Get
                Return _l
            End Get
            Set(ByVal Value As Double)
                _l = Value
                _l = IIf(_l > 1, 1, IIf(_l < 0, 0, _l))
            End Set
        End Property

#End Region

    End Class
End Namespace
