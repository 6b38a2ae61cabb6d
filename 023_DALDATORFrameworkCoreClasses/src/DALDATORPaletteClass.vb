''' <summary>
''' One palette of DALDATORPalettesClass: a named colour table (one row of red, green, blue per colour
''' index), shown in reverse order when inverted, with a strip image of its colours (index 0 at the bottom).
''' </summary>
<DebuggerDisplay("{ToString}")>
Public Class DALDATORPaletteClass
    Inherits DALDATORBaseClassEx
    Implements IPalette

    Public Event _EDisposed(ByVal sender As Object, ByVal e As PaletteChangedEventArgs) Implements IPaletteEvents._EDisposed

    ''' <summary>
    ''' The user palette's settings as text, set by DALDATORPalettesClass; part of NameID.
    ''' </summary>
    Friend _vUser3ColorPaletteDataString As String

    ''' <summary>
    ''' Starts as this palette itself (set in the constructor). SetPaletteImpl can replace it, and
    ''' PaletteImpl returns whichever object was set last.
    ''' </summary>
    Private _vPaletteImpl As IPalette
    Private _vName As String
    ''' <summary>
    ''' The caller's table as passed in, one row per colour index with columns 0, 1 and 2 for red,
    ''' green and blue. Build reads it again whenever the inversion changes.
    ''' </summary>
    Private _vSourceArray As Byte(,)
    ''' <summary>
    ''' The table in display order, rebuilt by Build from _vSourceArray. It stays Nothing when no
    ''' source table has been set.
    ''' </summary>
    Private _vColorByteArray As Byte(,)
    Private _vInverted As Boolean
    Private _vImage As Bitmap

    Public Sub New(ByVal vPaletteEnum As Palettes, ByVal vColorByteArray As Byte(,))
        MyBase.New(True)
        _vPaletteImpl = Me
        SetColorByteArray(vPaletteEnum, vColorByteArray)
    End Sub

    Public Sub OnDisposed(ByVal e As PaletteChangedEventArgs) Implements IPaletteEvents.OnDisposed
        RaiseEvent _EDisposed(Me, e)
    End Sub

    Public Sub SetPaletteImpl(ByVal vPaletteImpl As IPalette) Implements IPalette.SetPaletteImpl
        _vPaletteImpl = vPaletteImpl
    End Sub

    Public Sub SetColorByteArray(ByVal vPaletteEnum As Palettes, ByVal vColorByteArray As Byte(,)) Implements IPalette.SetColorByteArray
        _vName = vPaletteEnum.ToString()
        _vSourceArray = vColorByteArray
        Build()
    End Sub

    Public Sub SetInverted(ByVal vInverted As Boolean) Implements IPalette.SetInverted
        ' An unchanged value returns at once, so the table and strip image are not rebuilt.
        If _vInverted = vInverted Then Exit Sub
        _vInverted = vInverted
        Build()
    End Sub

    ''' <summary>
    ''' Clears the previous results first, so a Nothing source leaves both ColorByteArray and Image
    ''' as Nothing rather than stale.
    ''' </summary>
    Private Sub Build()
        _vColorByteArray = Nothing
        ' The old strip is disposed here, so a Bitmap read from Image before a rebuild cannot be
        ' drawn afterwards.
        If _vImage IsNot Nothing Then _vImage.Dispose()
        _vImage = Nothing
        If _vSourceArray Is Nothing Then Exit Sub

        Dim vCount As Integer = _vSourceArray.GetLength(0)
        Dim vArray(vCount - 1, 2) As Byte
        ' Math.Max keeps the bitmap at least 1 pixel high. With a source of zero rows, the image
        ' is 1 x 1 with no pixel set.
        Dim vImage As New Bitmap(1, Math.Max(vCount, 1))
        For i As Integer = 0 To vCount - 1
            ' When inverted, row i takes source row count-1-i. Example: with 4 rows, display row 0
            ' takes source row 3.
            Dim vSource As Integer = If(_vInverted, vCount - 1 - i, i)
            For c As Integer = 0 To 2
                vArray(i, c) = _vSourceArray(vSource, c)
            Next
            ' Display index 0 goes to the bottom pixel. Example: with 256 colours, index 0 is
            ' drawn at y 255 and index 255 at y 0.
            vImage.SetPixel(0, vCount - 1 - i, System.Drawing.Color.FromArgb(vArray(i, 0), vArray(i, 1), vArray(i, 2)))
        Next
        _vColorByteArray = vArray
        _vImage = vImage
    End Sub

    ''' <summary>
    ''' Each call copies one column into a new array. Changing the result does not touch the
    ''' palette.
    ''' </summary>
    Private Function Channel(ByVal vChannel As Integer) As Byte()
        If _vColorByteArray Is Nothing Then Return Nothing
        Dim vBytes(_vColorByteArray.GetLength(0) - 1) As Byte
        For i As Integer = 0 To vBytes.Length - 1
            vBytes(i) = _vColorByteArray(i, vChannel)
        Next
        Return vBytes
    End Function

    Default Public ReadOnly Property Color(ByVal vIndex As Integer) As System.Drawing.Color Implements IPalette.Color
        Get
            ' The index must lie in ColorIndexRange. Any other index throws.
            Return System.Drawing.Color.FromArgb(_vColorByteArray(vIndex, 0), _vColorByteArray(vIndex, 1), _vColorByteArray(vIndex, 2))
        End Get
    End Property

    Public ReadOnly Property PaletteImpl As IPalette Implements IPaletteProperty.PaletteImpl
        Get
            Return _vPaletteImpl
        End Get
    End Property

    Public Overrides ReadOnly Property IsDisposed As Boolean Implements IPalette.IsDisposed, IPaletteProperty.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IPaletteProperty.Name
        Get
            Return _vName
        End Get
    End Property

    Public ReadOnly Property NameID As String Implements IPaletteProperty.NameID
        Get
            ' Two palettes with the same enum name still get different IDs when their user
            ' three-colour settings differ.
            Return _vName & _vUser3ColorPaletteDataString
        End Get
    End Property

    Public ReadOnly Property ColorByteArray As Byte(,) Implements IPaletteProperty.ColorByteArray
        Get
            Return _vColorByteArray
        End Get
    End Property

    Public ReadOnly Property Inverted As Boolean Implements IPaletteProperty.Inverted
        Get
            Return _vInverted
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IPaletteProperty.Image
        Get
            Return _vImage
        End Get
    End Property

    Public ReadOnly Property ColorIndexRange As Range Implements IPaletteProperty.ColorIndexRange
        Get
            If _vColorByteArray Is Nothing Then Return Nothing
            ' Example: a 256-row table gives the range 0 to 255.
            Return New Range(0, _vColorByteArray.GetLength(0) - 1)
        End Get
    End Property

    Public ReadOnly Property RedArray As Byte() Implements IPaletteProperty.RedArray
        Get
            Return Channel(0)
        End Get
    End Property

    Public ReadOnly Property GreenArray As Byte() Implements IPaletteProperty.GreenArray
        Get
            Return Channel(1)
        End Get
    End Property

    Public ReadOnly Property BlueArray As Byte() Implements IPaletteProperty.BlueArray
        Get
            Return Channel(2)
        End Get
    End Property

    ''' <summary>
    ''' Listeners get the disposed event with this palette before it is released.
    ''' </summary>
    Public Overrides Sub Dispose()
        ' A repeated Dispose returns here, so the disposed event is raised only once.
        If IsDisposed Then Exit Sub
        ' The event is raised while the image is still alive, so listeners can still read the
        ' palette.
        OnDisposed(New PaletteChangedEventArgs(Me))
        If _vImage IsNot Nothing Then _vImage.Dispose()
        _vImage = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' The palette list of DALDATORPalettesControl shows this text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _vName
    End Function

End Class
