' Wraps a palette for palette-change events and exposes it through IPaletteProperty. Each member
' reads from the wrapped palette on every call rather than caching. The shared Empty instance
' holds no palette, and most members then return a default in place of a value.
Namespace EventArgs
<DebuggerNonUserCode()> _
Public Class PaletteChangedEventArgs
    Inherits System.EventArgs
    Implements DALDATOR.Core.INTERFACEs.IPaletteProperty

    Private _vPaletteImpl As INTERFACEs.IPalette
    ''' <summary>
    ''' Built with the private constructor, so its palette is Nothing. Name, NameID, ColorByteArray
    ''' and Image then return Nothing, and Color returns Color.Empty.
    ''' </summary>
    Public Shared Empty As New PaletteChangedEventArgs()

    Public Sub New(vPaletteImpl As DALDATOR.Core.INTERFACEs.IPalette)
        _vPaletteImpl = vPaletteImpl
    End Sub

    Private Sub New()
    End Sub

    Public ReadOnly Property Inverted As Boolean Implements INTERFACEs.IPaletteProperty.Inverted
        Get
            If _vPaletteImpl Is Nothing Then
                ' Nothing converts to False for a Boolean, so a missing palette reads as not
                ' inverted.
                Return Nothing
            Else
                Return _vPaletteImpl.Inverted
            End If
        End Get
    End Property

    Public ReadOnly Property Name As String Implements INTERFACEs.IPaletteProperty.Name
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.Name
            End If
        End Get
    End Property

    Public ReadOnly Property ColorByteArray As Byte(,) Implements INTERFACEs.IPaletteProperty.ColorByteArray
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.ColorByteArray
            End If
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements INTERFACEs.IPaletteProperty.Image
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.Image
            End If
        End Get
    End Property


    Public ReadOnly Property NameID As String Implements INTERFACEs.IPaletteProperty.NameID
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.NameID
            End If
        End Get
    End Property

    Public ReadOnly Property Color(vIndex As Integer) As System.Drawing.Color
        Get
            If _vPaletteImpl Is Nothing Then
                Return System.Drawing.Color.Empty
            Else
                ' Reads the color through the palette's default indexed property.
                Return _vPaletteImpl(vIndex)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the wrapped palette itself, which is Nothing for Empty.
    ''' </summary>
    Public ReadOnly Property PaletteImpl As INTERFACEs.IPalette Implements INTERFACEs.IPaletteProperty.PaletteImpl
        Get
            Return _vPaletteImpl
        End Get
    End Property

    ''' <summary>
    ''' Private, so it can be reached only through IPaletteProperty.IsDisposed. It returns False
    ''' when no palette is wrapped.
    ''' </summary>
    Private ReadOnly Property Isdisposed() As Boolean Implements INTERFACEs.IPaletteProperty.IsDisposed
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.IsDisposed
            End If
        End Get
    End Property

    Public ReadOnly Property ColorIndexRange As DALDATOR.Core.Structures.Range Implements INTERFACEs.IPaletteProperty.ColorIndexRange
        Get
            If _vPaletteImpl Is Nothing Then
                Return Nothing
            Else
                Return _vPaletteImpl.ColorIndexRange
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike the members above, the three channel arrays have no Nothing check and need a wrapped
    ''' palette, which Empty lacks.
    ''' </summary>
    ReadOnly Property RedArray As Byte() Implements INTERFACEs.IPaletteProperty.RedArray
        Get
            Return _vPaletteImpl.RedArray
        End Get
    End Property

    ReadOnly Property GreenArray As Byte() Implements INTERFACEs.IPaletteProperty.GreenArray
        Get
            Return _vPaletteImpl.GreenArray
        End Get
    End Property

    ReadOnly Property BlueArray As Byte() Implements INTERFACEs.IPaletteProperty.BlueArray
        Get
            Return _vPaletteImpl.BlueArray
        End Get
    End Property
End Class

End Namespace
