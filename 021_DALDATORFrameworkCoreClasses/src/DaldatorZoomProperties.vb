' Adds the zoom settings of an IZoomControl to a property grid, next to the general chart
' settings. The constructor wraps the same control twice: once directly for the zoom members and
' once inside a nested DaldatorCarSystemProperties for axis and common settings. Both therefore
' read and write one object. Setters follow the same pattern of forwarding to a Set method and
' then calling Refresh. The Image property is the one exception: it keeps a bitmap locally and
' turns its size into axis ranges.
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' Property-grid view of one IZoomControl. Zoom settings are exposed directly, and the general
    ''' chart settings through a nested DaldatorCarSystemProperties built over the same control.
    ''' </summary>
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class DaldatorZoomProperties
        ''' <summary>
        ''' The control that every zoom property and ToString delegate to; it is set only in the
        ''' constructor here.
        ''' </summary>
        Friend _ZoomControl As IZoomControl
        ''' <summary>
        ''' Holds the nested wrapper for axis and common settings, so that a grid can expand them
        ''' under this object.
        ''' </summary>
        Friend _DaldatorCarSystemProperties As DaldatorCarSystemProperties

        Sub New(ByVal vZoomControl As IZoomControl)
            _ZoomControl = vZoomControl
            ' The same object is passed on, so an IZoomControl must also be accepted as an
            ' ICarSystemControl; changes made through either wrapper appear in both.
            _DaldatorCarSystemProperties = New DaldatorCarSystemProperties(vZoomControl)
        End Sub

        <Category("_core carsys")> _
         <DisplayName("_properties")> _
         <Description("Level 0")> _
        Public Property CarSysProperties() As DaldatorCarSystemProperties
            Get
                Return _DaldatorCarSystemProperties
            End Get
            Set(ByVal Value As DaldatorCarSystemProperties)
                ' The replacement is stored without a Refresh or a check and may wrap a different
                ' control than _ZoomControl, in which case the nested settings and the zoom
                ' settings no longer describe the same object.
                _DaldatorCarSystemProperties = Value
            End Set
        End Property

        <Category("zoom common")> _
         <DisplayName("zoomable")> _
         <Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control " & _
        "ausgelöst.")> _
        Overridable Property ZoomEnabled() As Boolean
            Get
                Return _ZoomControl.ZoomEnabled
            End Get
            Set(ByVal Value As Boolean)
                ' By the attribute text, this flag decides whether the control raises its mouse
                ' down, move and up events for zooming; here it is only forwarded.
                _ZoomControl.SetZoomEnabled(Value)
                _ZoomControl.Refresh()
            End Set
        End Property


        <Category("zoom common")> _
            <Description("Ruft einen Wert ab, der den Test-Image angibt, oder liegt diesen fest.")> _
        Property Image() As Bitmap
            Get
                Return _Image
            End Get
            Set(ByVal Value As Bitmap)
                ' The bitmap must not be Nothing, because its Width and Height are read. The x
                ' range runs from 0 to Width-1, and the y range is given in the opposite order,
                ' from Height-1 to 0; for a 640 by 480 image, that gives x 0 to 639 and y 479 to
                ' 0.
                _Image = Value
                _ZoomControl.SetRangeX(New RangeF(0, Value.Width - 1))
                _ZoomControl.SetRangeY(New RangeF(Value.Height - 1, 0))
                ' Both ranges go straight to the control and are followed by one Refresh, instead
                ' of setting them through the nested RangeX and RangeY properties, which would
                ' refresh twice.
                _ZoomControl.Refresh()
            End Set
        End Property


        <Category("zoom x axis")> _
         <DisplayName("x timeSpan")> _
         <Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> _
        Overridable Property RangeXtimeSpan() As TimeSpan
            Get
                Return _ZoomControl.RangeXtimeSpan
            End Get
            Set(ByVal Value As TimeSpan)
                ' The TimeSpan is forwarded unchanged; any conversion to axis units happens in the
                ' control.
                _ZoomControl.SetRangeXtimeSpan(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom x axis")> _
           <DisplayName("x zoom range")> _
           <Description("Ruft einen Wert ab, der den Zoombereich angibt, oder liegt diesen fest.")> _
          Overridable Property RangeXzoom() As RangeF
            Get
                Return _ZoomControl.RangeXzoom
            End Get
            Set(ByVal Value As RangeF)
                ' The zoom range is separate from the full RangeX of the nested settings; this
                ' wrapper keeps no relation between the two.
                _ZoomControl.SetRangeXzoom(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom x axis")> _
        <DisplayName("x zoomable")> _
        <Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move " & _
        "und Up) im Control ausgelöst.")> _
        Overridable Property RangeXzoomEnabled() As Boolean
            Get
                Return _ZoomControl.RangeXzoomEnabled
            End Get
            Set(ByVal Value As Boolean)
                ' This is a per-axis flag, set independently of the overall ZoomEnabled.
                _ZoomControl.SetRangeXzoomEnabled(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom x axis")> _
        <DisplayName("x zoom min diff")> _
        <Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> _
          Overridable Property RangeXzoomMinDif() As Integer
            Get
                Return _ZoomControl.RangeXzoomMinDif
            End Get
            Set(ByVal Value As Integer)
                ' Any integer, including 0 or a negative value, is passed on; any enforcement of a
                ' minimum happens in the control.
                _ZoomControl.SetRangeXzoomMinDif(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom y axis")> _
         <DisplayName("y timeSpan")> _
         <Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> _
        Overridable Property RangeYtimeSpan() As TimeSpan
            Get
                Return _ZoomControl.RangeYtimeSpan
            End Get
            Set(ByVal Value As TimeSpan)
                ' The y-axis zoom members mirror the x-axis ones, using the Y-named members of the
                ' same interface.
                _ZoomControl.SetRangeYtimeSpan(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom y axis")> _
   <DisplayName("y zoom range")> _
             <Description("Ruft einen Wert ab, der den Zoombereich angibt, oder liegt diesen fest.")> _
      Overridable Property RangeYzoom() As RangeF
            Get
                Return _ZoomControl.RangeYzoom
            End Get
            Set(ByVal Value As RangeF)
                _ZoomControl.SetRangeYzoom(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom y axis")> _
         <DisplayName("y zoomable")> _
         <Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move " & _
        "und Up) im Control ausgelöst.")> _
       Overridable Property RangeYzoomEnabled() As Boolean
            Get
                Return _ZoomControl.RangeYzoomEnabled
            End Get
            Set(ByVal Value As Boolean)
                _ZoomControl.SetRangeYzoomEnabled(Value)
                _ZoomControl.Refresh()
            End Set
        End Property

        <Category("zoom y axis")> _
         <DisplayName("y zoom min diff")> _
         <Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> _
        Overridable Property RangeYzoomMinDif() As Integer
            Get
                Return _ZoomControl.RangeYzoomMinDif
            End Get
            Set(ByVal Value As Integer)
                _ZoomControl.SetRangeYzoomMinDif(Value)
                _ZoomControl.Refresh()
            End Set
        End Property


        ''' <summary>
        ''' Used only by the Image property; the control receives only the bitmap's dimensions,
        ''' never the bitmap itself.
        ''' </summary>
        Private _Image As Bitmap

        '================================================================================================================================================================

        Overrides Function ToString() As String
            ' The grid and the debugger show the control's text for this wrapper.
            Return _ZoomControl.ToString
        End Function

    End Class
End Namespace
