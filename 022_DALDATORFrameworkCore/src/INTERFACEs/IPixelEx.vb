Namespace INTERFACEs

    Public Interface IPixelEx 'Enhancements for Structure "PixelEx" (W/o enhancing the Structure makes implementation of other functions easier!)
        Inherits IComparable(Of Structures.PixelEx)
        Inherits IDisposable

        ReadOnly Property Index() As Integer
        ReadOnly Property X() As Integer
        ReadOnly Property Y() As Integer

        ''' <summary>
        ''' The channels are declared in the order R, B, G, not R, G, B. Match them by name, never
        ''' by position.
        ''' </summary>
        ReadOnly Property R() As Byte
        ReadOnly Property B() As Byte
        ReadOnly Property G() As Byte
        ''' <summary>
        ''' Brightness is read-only here. SetBrightness is the only member of this contract that
        ''' changes it.
        ''' </summary>
        ReadOnly Property Brightness() As Byte
        Sub SetBrightness(ByVal value As Byte)
    End Interface

End Namespace
