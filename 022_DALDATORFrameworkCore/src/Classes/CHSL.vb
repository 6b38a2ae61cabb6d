' Holds a colour as hue, saturation and lightness, each a Double that its setter keeps between 0
' and 1.
Namespace Classes
    Public Class CHSL
        Private _h As Double = 0 'matiz
        Private _s As Double = 0 'saturação
        Private _l As Double = 0 'luminosidade
        Public Property H() As Double
            Get
                Return _h
            End Get
            Set(ByVal value As Double)
                _h = value
                ' Values out of range are clamped, so 1.3 becomes 1 and -0.2 becomes 0. IIf
                ' returns Object, which is converted back to Double here.
                _h = IIf(_h > 1, 1, IIf(_h < 0, 0, _h))
            End Set
        End Property
        Public Property S() As Double
            Get
                Return _s
            End Get
            Set(ByVal value As Double)
                _s = value
                _s = IIf(_s > 1, 1, IIf(_s < 0, 0, _s))
            End Set
        End Property
        Public Property L() As Double
            Get
                Return _l
            End Get
            Set(ByVal value As Double)
                _l = value
                _l = IIf(_l > 1, 1, IIf(_l < 0, 0, _l))
            End Set
        End Property
    End Class
End Namespace
