' Exposes the zoom settings of a zoom-capable control as categorized properties for a property
' grid. The control's general axis settings appear as a nested DaldatorCarSystemProperties built
' on the same control object. Because both levels share one control, editing a nested setting and
' editing a zoom setting change the same object, and each refreshes it. Assigning Image here
' rewrites the base ranges that the nested object shows as RangeX and RangeY. The per-axis zoom
' range, switch, minimum distance and time span are separate values from those base ranges.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports System.ComponentModel

''' <summary>
''' Grid view of a zoom control. Zoom values pass through to the control the same way as in
''' DaldatorCarSystemProperties. Image is the exception: it is also kept in a field here.
''' </summary>
<DebuggerNonUserCodeAttribute(), TypeConverter(GetType(ExpandableObjectConverter)), DebuggerDisplayAttribute("{ToString}")> Public Class DaldatorZoomProperties
    ''' <summary>
    ''' Every zoom property below calls this control. It is also the control behind the nested
    ''' carsys properties unless that object is replaced.
    ''' </summary>
    Friend _ZoomControl As INTERFACEs.IZoomControl
    ''' <summary>
    ''' This is created in the constructor over the same control. Replacing it through
    ''' CarSysProperties does not change _ZoomControl, so the two levels can then point at different
    ''' controls.
    ''' </summary>
    Friend _DaldatorCarSystemProperties As DaldatorCarSystemProperties

    Sub New(ByVal vZoomControl As INTERFACEs.IZoomControl)
        MyBase.New()
        Me._ZoomControl = vZoomControl
        ' The zoom control is passed where an ICarSystemControl is expected, so one object serves
        ' both the zoom properties and the nested axis properties.
        Me._DaldatorCarSystemProperties = New DaldatorCarSystemProperties(vZoomControl)
    End Sub

    ''' <inheritdoc cref="INTERFACEs.ICarSystemControl" />
    <Category("_core carsys"), [Description]("Level 0"), DisplayName("_properties")> Public Property CarSysProperties() As DaldatorCarSystemProperties
        Get
            Return Me._DaldatorCarSystemProperties
        End Get
        Set(ByVal Value As DaldatorCarSystemProperties)
            ' The setter stores Nothing or another wrapper as given and does not refresh. The zoom
            ' properties keep working either way because they use _ZoomControl directly.
            Me._DaldatorCarSystemProperties = Value
        End Set
    End Property

#Region "Category(zoom common), DisplayName(zoomable)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl"/>
    <Category("zoom common"), DisplayName("zoomable"), [Description]("Ruft einen Wert ab, der angibt, ob Zoomfunktion aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> Public Overridable Property ZoomEnabled() As Boolean
        Get
            ' This reads the control's global zoom switch. The per-axis switches RangeXzoomEnabled
            ' and RangeYzoomEnabled are separate values that this setter does not change.
            Return _ZoomControl.ZoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ZoomControl.SetZoomEnabled(Value)
            ' The switch is written before Refresh, which is the same order every setter in this
            ' class uses.
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region
#Region "Category(zoom common)"
    Private _Image As Bitmap
    <Category("zoom common"), [Description]("Ruft einen Wert ab, der den Test-Image angibt, oder liegt diesen fest.")> Public Property Image() As Bitmap
        Get
            Return Me._Image
        End Get
        Set(ByVal Value As Bitmap)
            ' This field is separate from DaldatorCarSystemFunctions.Image, so the two can hold
            ' different bitmaps.
            Me._Image = Value
            ' This sets the control's base ranges, not its zoom ranges. A 1024×768 bitmap gives
            ' RangeX (0, 1023) and RangeY (767, 0) and leaves RangeXzoom and RangeYzoom as they
            ' were. Assigning Nothing leaves every range unchanged.
            If Not Value Is Nothing Then
                _ZoomControl.SetRangeX(New RangeF(0, Value.Width - 1))
                _ZoomControl.SetRangeY(New RangeF(Value.Height - 1, 0))
            End If
            ' The control is refreshed even when the bitmap is Nothing.
            _ZoomControl.Refresh()
        End Set
    End Property

#End Region

#Region "Category(zoom x axis), DisplayName(x timeSpan)"

    ''' <inheritdoc cref="INTERFACEs.IRangeTimeSpan.RangeXtimeSpan"/>
    <Category("zoom x axis"), DisplayName("x timeSpan"), [Description]("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> Public Overridable Property RangeXtimeSpan() As TimeSpan
        Get
            ' The time-span members are called directly on the zoom control, so that control also
            ' exposes the IRangeTimeSpan members. Any span, including zero or negative ones, is
            ' passed on without a check here.
            Return _ZoomControl.RangeXtimeSpan
        End Get
        Set(ByVal Value As TimeSpan)
            _ZoomControl.SetRangeXtimeSpan(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region

#Region "Category(zoom x axis), DisplayName(x zoom range)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeXzoom"/>
    <DisplayName("x zoom range"), Category("zoom x axis"), [Description]("Ruft einen Wert ab, der den Zoombereich angibt, oder liegt diesen fest.")> Public Overridable Property RangeXzoom() As RangeF
        Get
            ' RangeXzoom is a different value from the base RangeX in the nested properties, and
            ' writing one here does not write the other.
            Return _ZoomControl.RangeXzoom
        End Get
        Set(ByVal Value As RangeF)
            _ZoomControl.SetRangeXzoom(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region

#Region "Category(zoom x axis), DisplayName(x zoomable)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeXzoomEnabled"/>
    <Category("zoom x axis"), DisplayName("x zoomable"), [Description]("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> Public Overridable Property RangeXzoomEnabled() As Boolean
        Get
            Return _ZoomControl.RangeXzoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' This flag is written on its own. The global ZoomEnabled switch keeps its value.
            _ZoomControl.SetRangeXzoomEnabled(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region

#Region "Category(zoom x axis), DisplayName(x zoom min diff)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeXzoomMinDif"/>
    <DisplayName("x zoom min diff"), Category("zoom x axis"), [Description]("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> Public Overridable Property RangeXzoomMinDif() As Integer
        Get
            Return _ZoomControl.RangeXzoomMinDif
        End Get
        Set(ByVal Value As Integer)
            ' The minimum zoom distance is an Integer passed on unchanged, with no lower bound
            ' enforced here.
            _ZoomControl.SetRangeXzoomMinDif(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region


#Region "Category(zoom y axis), DisplayName(y timeSpan)"
    ''' <inheritdoc cref="INTERFACEs.IRangeTimeSpan.RangeYtimeSpan"/>
    <Category("zoom y axis"), DisplayName("y timeSpan"), [Description]("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> Public Overridable Property RangeYtimeSpan() As TimeSpan
        Get
            ' The y zoom properties mirror the x ones, calling the Y variants of the same control
            ' methods.
            Return _ZoomControl.RangeYtimeSpan
        End Get
        Set(ByVal Value As TimeSpan)
            _ZoomControl.SetRangeYtimeSpan(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region


#Region "Category(zoom y axis), DisplayName(y zoom range)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeYzoom"/>
    <Category("zoom y axis"), DisplayName("y zoom range"), [Description]("Ruft einen Wert ab, der den Zoombereich angibt, oder liegt diesen fest.")> Public Overridable Property RangeYzoom() As RangeF
        Get
            Return _ZoomControl.RangeYzoom
        End Get
        Set(ByVal Value As RangeF)
            ' As on x, this writes only the y zoom range and leaves the base RangeY alone.
            _ZoomControl.SetRangeYzoom(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region

#Region "Category(zoom y axis), DisplayName(y zoomable)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeYzoomEnabled"/>
    <Category("zoom y axis"), DisplayName("y zoomable"), [Description]("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> Public Overridable Property RangeYzoomEnabled() As Boolean
        Get
            Return _ZoomControl.RangeYzoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ZoomControl.SetRangeYzoomEnabled(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region

#Region "Category(zoom y axis), DisplayName(y zoom min diff)"
    ''' <inheritdoc cref="INTERFACEs.IZoomControl.RangeYzoomMinDif"/>
    <DisplayName("y zoom min diff"), Category("zoom y axis"), [Description]("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> Public Overridable Property RangeYzoomMinDif() As Integer
        Get
            Return _ZoomControl.RangeYzoomMinDif
        End Get
        Set(ByVal Value As Integer)
            ' As on x, no bound is checked before the y minimum distance goes to the control.
            _ZoomControl.SetRangeYzoomMinDif(Value)
            _ZoomControl.Refresh()
        End Set
    End Property
#End Region


    Public Overrides Function ToString() As String
        ' Shows the zoom control's text in the grid and debugger. The nested properties show the
        ' same text because they call ToString on the same object.
        Return Me._ZoomControl.ToString
    End Function

End Class
