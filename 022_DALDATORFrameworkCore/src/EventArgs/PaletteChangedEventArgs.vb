' Declares two event argument classes. The PaletteChangedEventArgs block sits under #If False and
' is never compiled, so only OutputPaletteColorArrayCalculatedEventArgs exists at runtime. The
' compiled class forwards a thermo frame's output palette data, both as a two-dimensional array
' and as separate blue, green and red arrays, plus the elapsed time, reading the frame on each
' access.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace EventArgs
#If False Then ' PaletteChangedEventArgs is built from 016_DALDATORCore/src/EventArgs/PaletteChangedEventArgs.vb
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class PaletteChangedEventArgs
        Inherits System.EventArgs
        Implements IPaletteProperty


        Private _vPaletteImpl As IPalette

        ''' <summary>
        ''' A shared instance built with no palette, so every guarded property returns False,
        ''' Nothing or a default value.
        ''' </summary>
        Public Shared Empty As New PaletteChangedEventArgs()

        Public Sub New(ByVal vPaletteImpl As IPalette)
            _vPaletteImpl = vPaletteImpl
        End Sub
        Private Sub New()
        End Sub
        Public ReadOnly Property Inverted As Boolean Implements IPaletteProperty.Inverted
            Get
                ' Each property here checks for a missing palette first, which is what makes Empty
                ' usable; Inverted reads False in that case.
                If _vPaletteImpl Is Nothing Then Return False Else Return _vPaletteImpl.Inverted
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IPaletteProperty.Name
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.Name
            End Get
        End Property
        Public ReadOnly Property ColorByteArray As Byte(,) Implements IPaletteProperty.ColorByteArray
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.ColorByteArray
            End Get
        End Property
        Public ReadOnly Property Image As Bitmap Implements IPaletteProperty.Image
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.Image
            End Get
        End Property
        Public ReadOnly Property NameID As String Implements IPaletteProperty.NameID
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.NameID
            End Get
        End Property

        Public ReadOnly Property Color(ByVal vIndex As Integer) As Drawing.Color
            Get
                ' Return Nothing in a Color getter yields the default Color, which is Color.Empty,
                ' not black.
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.Color(vIndex)
            End Get
        End Property

        ''' <summary>
        ''' Unguarded; it returns Nothing for Empty, so callers can test it to tell Empty from a
        ''' real palette.
        ''' </summary>
        Public ReadOnly Property PaletteImpl As IPalette Implements IPaletteProperty.PaletteImpl
            Get
                Return _vPaletteImpl
            End Get
        End Property

        ''' <summary>
        ''' Private but implementing the interface, so it can be reached only through an
        ''' IPaletteProperty reference.
        ''' </summary>
        Private ReadOnly Property IsDisposed As Boolean Implements IPaletteProperty.IsDisposed
            Get
                If _vPaletteImpl Is Nothing Then Return False Else Return _vPaletteImpl.IsDisposed
            End Get
        End Property

        Public ReadOnly Property ColorIndexRange As Range Implements IPaletteProperty.ColorIndexRange
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.ColorIndexRange
            End Get
        End Property

        ''' <summary>
        ''' These array properties have no access modifier, so they default to Public.
        ''' </summary>
        ReadOnly Property RedArray As Byte() Implements IPaletteProperty.RedArray
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.RedArray
            End Get
        End Property
        ReadOnly Property GreenArray As Byte() Implements IPaletteProperty.GreenArray
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.GreenArray
            End Get
        End Property
        ReadOnly Property BlueArray As Byte() Implements IPaletteProperty.BlueArray
            Get
                If _vPaletteImpl Is Nothing Then Return Nothing Else Return _vPaletteImpl.BlueArray
            End Get
        End Property
    End Class
#End If

    Public Class OutputPaletteColorArrayCalculatedEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' Unlike the disabled class, there is no Nothing guard: a Nothing frame makes every
        ''' property below throw.
        ''' </summary>
        Private _vThermoFrameImpl As IThermoFrame

        Public Sub New(ByVal vThermoFrameImpl As IThermoFrame)
            _vThermoFrameImpl = vThermoFrameImpl
        End Sub

        ''' <summary>
        ''' Both the combined array and the per-channel arrays come from the frame; this class
        ''' builds neither.
        ''' </summary>
        Public ReadOnly Property OutputPaletteColorArray() As Byte(,)
            Get
                Return _vThermoFrameImpl.OutputPaletteColorArray
            End Get
        End Property
        ''' <summary>
        ''' Read at access time, not captured when the event was raised.
        ''' </summary>
        Public ReadOnly Property ElapsedMilliseconds As Long
            Get
                Return _vThermoFrameImpl.ElapsedMilliseconds
            End Get
        End Property

        Public ReadOnly Property OutputBlueArray As Byte()
            Get
                Return _vThermoFrameImpl.OutputBlueArray
            End Get
        End Property
        Public ReadOnly Property OutputGreenArray As Byte()
            Get
                Return _vThermoFrameImpl.OutputGreenArray
            End Get
        End Property
        Public ReadOnly Property OutputRedArray As Byte()
            Get
                Return _vThermoFrameImpl.OutputRedArray
            End Get
        End Property

        ''' <summary>
        ''' Gives handlers the whole frame, for data that these properties do not forward.
        ''' </summary>
        Public ReadOnly Property ThermoFrameImpl As IThermoFrame
            Get
                Return _vThermoFrameImpl
            End Get

        End Property
    End Class


End Namespace
