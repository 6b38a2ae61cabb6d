' Wraps an IOsiControl so it can be edited in a property grid, where ExpandableObjectConverter
' lets the object expand and the Category, DisplayName and Description attributes group and label
' each entry. The constructor snapshots one OsiChannelProperties per channel present at that
' moment, plus car-system and zoom sub-objects built from the same control. Most axis getters read
' channel 0 as the representative value and return a type default (0, False or Nothing) when the
' control has no channels. Other getters ask the control directly. Apart from the two sub-object
' properties, every setter goes through the control's matching Set method and then calls Refresh
' so the change shows at once.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace DALDATOR.Framework.Core.Classes
<System.Diagnostics.DebuggerDisplay("{ToString}"), System.Diagnostics.DebuggerNonUserCode(),
 TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class DaldatorOsiProperties
    ''' <summary>
    ''' Set only in the constructor; every property except the two sub-object properties reads or
    ''' writes through it.
    ''' </summary>
    Friend _OsiControl As IOsiControl
    ''' <summary>
    ''' Filled only in the constructor, so channels added to the control later do not appear in
    ''' OsiChannels.
    ''' </summary>
    Friend _OsiChannelProperties As New List(Of OsiChannelProperties)
    Friend _CarProperties As DaldatorCarSystemProperties
    Friend _ZoomProperties As DaldatorZoomProperties

    Sub New(vOsiControl As IOsiControl)
        _OsiControl = vOsiControl
        ' A Nothing control is not accepted, because its OsiChannels is read here.
        For Each vOsiChannel As IOsiChannel In vOsiControl.OsiChannels
            _OsiChannelProperties.Add(New OsiChannelProperties(vOsiChannel))
        Next
        ' Both sub-objects are built from the same control as this wrapper.
        _CarProperties = New DaldatorCarSystemProperties(vOsiControl)
        _ZoomProperties = New DaldatorZoomProperties(vOsiControl)

    End Sub


    <Category("osi channels"),
     Description("Ruft eine Auflistung ab, die IOsiChannel-Objekten enthält.")>
    Public ReadOnly Property OsiChannels() As OsiChannelProperties()
        Get
            ' ToArray returns a new array on each call, so replacing its slots leaves the list
            ' unchanged, while the element objects themselves are shared.
            Return _OsiChannelProperties.ToArray
        End Get
    End Property

    <Category("_core carsys"), DisplayName("_properties"),
     Description("Ruft die untergeordneten Zoom-Eigenschaften ab.")>
    Public Property CarSysProperties As DaldatorCarSystemProperties
        Get
            Return _CarProperties
        End Get
        Set(value As DaldatorCarSystemProperties)
            ' Both sub-object setters only replace the stored object and do not touch the control
            ' or call Refresh.
            _CarProperties = value
        End Set
    End Property

    <Category("_core zoom"), DisplayName("_properties"),
    Description("Ruft die untergeordneten Zoom-Eigenschaften ab.")>
    Public Property ZoomProperties As DaldatorZoomProperties
        Get
            Return _ZoomProperties
        End Get
        Set(value As DaldatorZoomProperties)
            _ZoomProperties = value
        End Set
    End Property


    <Category("osi common"), DisplayName("Zoomable"),
     Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")>
    Public Overridable Property ZoomEnabled() As Boolean
        Get
            Return _OsiControl.ZoomEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The getter reads the control's live state rather than a cached field, so the value
            ' set here is what the grid shows after Refresh.
            _OsiControl.SetZoomEnabled(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi common"), DisplayName("zoomed"),
    Description("Ruft einen Wert ab, der angibt, ob die Achsen gezoomt sind.")>
    Public Overridable ReadOnly Property Zoomed() As Boolean
        Get
            Return _OsiControl.Zoomed
        End Get
    End Property

    <Category("osi x axis"), DisplayName("x history board grid count"),
     Description("Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim Überlauf noch angezeigt werden sollen, oder liegt diesen fest.")>
    Public Overridable Property RangeXgridHistoryBoardCount() As Integer
        Get
            ' The guard avoids indexing OsiChannel(0) on an empty control. With several channels,
            ' only the first one's value is shown, while the setter hands the value to the
            ' control.
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            Return _OsiControl.OsiChannel(0).RangeXgridHistoryBoardCount
        End Get
        Set(ByVal value As Integer)
            ' The control's Set method applies the value, and Refresh redraws it; the same pair is
            ' used by every axis setter below.
            _OsiControl.SetRangeXgridHistoryBoardCount(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x zoomed"),
     Description("Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist, oder liegt diesen fest.")>
    Public Overridable ReadOnly Property RangeXzoomed() As Boolean
        Get
            Return _OsiControl.RangeXzoomed
        End Get
    End Property

    <Category("osi x axis"), DisplayName("x grid count"),
     Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " &
     "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridUserStep auf 0 festlegen.")>
    Public Overridable Property RangeXgridCount() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            Return _OsiControl.OsiChannel(0).RangeXgridCount
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeXgridCount(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x grid user step"),
     Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " &
                 "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridCount auf 0 festlegen.")>
    Public Overridable Property RangeXgridUserStep() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            ' The value is read through IOsiChannel and converted with CInt. If the stored step is
            ' fractional, CInt rounds half to even, so 2.5 gives 2 and 3.5 gives 4.
            Return CInt(CType(_OsiControl.OsiChannel(0), IOsiChannel).RangeXgridUserStep)
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeXgridUserStep(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x reversed"),
     Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")>
    Public Overridable Property RangeXreversed() As Boolean
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return False
            End If
            Return _OsiControl.OsiChannel(0).RangeXreversed
        End Get
        Set(ByVal value As Boolean)
            _OsiControl.SetRangeXreversed(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x start date"),
     Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")>
    Public Overridable Property RangeXstartDate() As Date
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                ' Nothing in a Date property yields the default Date value, not a null reference.
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeXstartDate
        End Get
        Set(ByVal value As Date)
            _OsiControl.SetRangeXstartDate(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x synchronized"),
     Description("Ruft einen Wert ab, der angibt, ob alle Kanäle auf diese Achse synchronisiert sind, oder liegt diesen fest.")>
    Public Overridable Property RangeXsynchronized() As Boolean
        Get
            ' This reads the control's own flag, so there is no channel-count guard.
            Return _OsiControl.RangeXsynchronized
        End Get
        Set(ByVal value As Boolean)
            _OsiControl.SetRangeXsynchronized(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x time span [T.M:H:M:S]"),
     Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeXtimeSpan() As TimeSpan
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                ' Nothing here yields TimeSpan.Zero.
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeXtimeSpan
        End Get
        Set(ByVal value As TimeSpan)
            _OsiControl.SetRangeXtimeSpan(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x time span [ms]"),
     Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")>
    Public Property TimeSpanTotalMilliseconds() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                ' Nothing in an Integer property yields 0.
                Return Nothing
            End If
            ' TotalMilliseconds is a Double, and CInt rounds it: 1500.6 ms gives 1501. A span
            ' beyond Int32.MaxValue milliseconds, about 24.8 days, makes CInt throw
            ' OverflowException.
            Return CInt(_OsiControl.OsiChannel(0).RangeXtimeSpan.TotalMilliseconds)
        End Get
        Set(ByVal value As Integer)
            ' The integer millisecond count is passed straight to SetRangeXtimeSpan, the same
            ' method name the TimeSpan property uses.
            _OsiControl.SetRangeXtimeSpan(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi x axis"), DisplayName("x unit"),
     Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeXunit() As String
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                ' With no channels, a Nothing string is returned rather than an empty one.
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeXunit
        End Get
        Set(ByVal value As String)
            _OsiControl.SetRangeXunit(value)
            _OsiControl.Refresh()

        End Set
    End Property
    <Category("osi x axis"), DisplayName("x zoomable"),
    Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")>
    Public Overridable Property RangeXzoomEnabled() As Boolean
        Get
            ' The channel count is checked, but the value comes from the control, not from channel
            ' 0. So an empty control always reports False here, whatever its own flag says.
            If _OsiControl.OsiChannels.Count = 0 Then
                Return False
            End If
            Return _OsiControl.RangeXzoomEnabled
        End Get
        Set(ByVal value As Boolean)
            _OsiControl.SetRangeXzoomEnabled(value)
            _OsiControl.Refresh()

        End Set
    End Property
    <Category("osi x axis"), DisplayName("x min dif"),
    Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeXzoomMinDif() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            ' With several channels, only the first channel's minimum is reported.
            Return _OsiControl.OsiChannel(0).RangeXzoomMinDif
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeXzoomMinDif(value)
            _OsiControl.Refresh()

        End Set
    End Property
    ''' <summary>
    ''' The y-axis properties mirror the x-axis ones and follow the same channel-0 and empty-control
    ''' rules.
    ''' </summary>
    <Category("osi y axis"), DisplayName("y zoomed"),
     Description("Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist.")>
    Public Overridable ReadOnly Property RangeYzoomed() As Boolean
        Get
            Return _OsiControl.RangeYzoomed
        End Get
    End Property

    <Category("osi y axis"), DisplayName("y grid count"),
     Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " &
     "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridUserStep auf 0 festlegen.")>
    Public Overridable Property RangeYgridCount() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            Return _OsiControl.OsiChannel(0).RangeYgridCount
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeYgridCount(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi y axis"), DisplayName("y grid user step"),
    Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " &
                 "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridCount auf 0 festlegen.")>
    Public Overridable Property RangeYgridUserStep() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            ' This uses the same IOsiChannel cast and CInt rounding as RangeXgridUserStep.
            Return CInt(CType(_OsiControl.OsiChannel(0), IOsiChannel).RangeYgridUserStep)
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeYgridUserStep(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi y axis"), DisplayName("y reversed"),
     Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")>
    Public Overridable Property RangeYreversed() As Boolean
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return False
            End If
            Return _OsiControl.OsiChannel(0).RangeYreversed
        End Get
        Set(ByVal value As Boolean)
            _OsiControl.SetRangeYreversed(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi y axis"), DisplayName("y start date"),
     Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")>
    Public Overridable Property RangeYstartDate() As Date
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeYstartDate
        End Get
        Set(ByVal value As Date)
            _OsiControl.SetRangeYstartDate(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi y axis"), DisplayName("y time span"),
     Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeYtimeSpan() As TimeSpan
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                ' Nothing here yields TimeSpan.Zero when there are no channels.
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeYtimeSpan
        End Get
        Set(ByVal value As TimeSpan)
            _OsiControl.SetRangeYtimeSpan(value)
            _OsiControl.Refresh()
        End Set
    End Property

    <Category("osi y axis"), DisplayName("y unit"),
     Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeYunit() As String
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return Nothing
            End If
            Return _OsiControl.OsiChannel(0).RangeYunit
        End Get
        Set(ByVal value As String)
            _OsiControl.SetRangeYunit(value)
            _OsiControl.Refresh()

        End Set
    End Property
    <Category("osi y axis"), DisplayName("y zoomable"),
    Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")>
    Public Overridable Property RangeYzoomEnabled() As Boolean
        Get
            ' As with RangeXzoomEnabled, the guard uses the channel count while the value comes
            ' from the control itself.
            If _OsiControl.OsiChannels.Count = 0 Then
                Return False
            End If
            Return _OsiControl.RangeYzoomEnabled
        End Get
        Set(ByVal value As Boolean)
            _OsiControl.SetRangeYzoomEnabled(value)
            _OsiControl.Refresh()

        End Set
    End Property
    <Category("osi y axis"), DisplayName("y zoom min dif"),
    Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")>
    Public Overridable Property RangeYzoomMinDif() As Integer
        Get
            If _OsiControl.OsiChannels.Count = 0 Then
                Return 0
            End If
            Return _OsiControl.OsiChannel(0).RangeYzoomMinDif
        End Get
        Set(ByVal value As Integer)
            _OsiControl.SetRangeYzoomMinDif(value)
            _OsiControl.Refresh()
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' DebuggerDisplay calls ToString, so the debugger shows the wrapped control's text for
        ' this object.
        Return _OsiControl.ToString
    End Function
End Class
End Namespace
