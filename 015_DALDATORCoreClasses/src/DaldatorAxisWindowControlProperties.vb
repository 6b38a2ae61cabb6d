Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' Wrappt die Eigenschaften und Methoden eines Kanals
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class OsiChannelProperties

    ''' <summary>
    ''' Wraps one IOsiChannel for a property grid. Every channel value shown here is read from
    ''' the channel on each get, and every setter writes straight through to it.
    ''' DebuggerNonUserCode makes the debugger step over these members, so breakpoints belong in
    ''' the channel, not here.
    ''' </summary>
    Friend _OsiChannel As IOsiChannel
    Friend _CarProperties As DaldatorCarSystemProperties
    Friend _ZoomProperties As DaldatorZoomProperties

    ''' <summary>
    ''' Both child wrappers are built once here over the same channel that is passed in. The
    ''' setters below can later replace them.
    ''' </summary>
    Sub New(ByVal vOsiChannel As IOsiChannel)
        _OsiChannel = vOsiChannel
        _CarProperties = New DaldatorCarSystemProperties(vOsiChannel)
        _ZoomProperties = New DaldatorZoomProperties(vOsiChannel)
    End Sub

    ''' <summary>
    ''' The setter only swaps the wrapper object and never touches the channel. Both wrappers
    ''' use the DisplayName "_properties", so the separate Category is what keeps them apart in
    ''' the grid.
    ''' </summary>
    <System.ComponentModel.DisplayName("_properties")> _
    <System.ComponentModel.Category("_core carsys")> _
    <System.ComponentModel.Description("Level 0")> _
    Public Property CarSysProperties() As DaldatorCarSystemProperties
        Get
            Return Me._CarProperties
        End Get
        Set(ByVal value As DaldatorCarSystemProperties)
            Me._CarProperties = value
        End Set
    End Property

    ''' <summary>
    ''' As with CarSysProperties, the setter replaces the wrapper only.
    ''' </summary>
    <System.ComponentModel.DisplayName("_properties")> _
    <System.ComponentModel.Description("Level 1")> _
    <System.ComponentModel.Category("_core zoom")> _
    Public Property ZoomProperties() As DaldatorZoomProperties
        Get
            Return Me._ZoomProperties
        End Get
        Set(ByVal value As DaldatorZoomProperties)
            Me._ZoomProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Ruft ein Array von Samples ab.
    ''' </summary>
    <System.ComponentModel.DisplayName("samples")> _
    <System.ComponentModel.Category("channel common")> _
    <System.ComponentModel.Description("Ruft ein Array von Samples ab.")> _
    Public Overridable ReadOnly Property PointArray() As DALDATOR.Core.Structures.OsiPointF()
        Get
            ' The array comes from the channel as it is; this wrapper makes no copy of its
            ' own.
            Return Me._OsiChannel.PointArray
        End Get
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob PointArray() beim Draw() als Treppen 
    ''' dargestellt werden soll, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("stepped")> _
    <System.ComponentModel.Category("channel common")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob PointArray() beim Draw() als Treppen dargestellt werden soll, oder liegt diesen fest.")> _
    Public Overridable Property RangeXstepped() As Boolean
        Get
            Return Me._OsiChannel.RangeXstepped
        End Get
        Set(ByVal Value As Boolean)
            ' Every setter in this class calls the channel's Set method first and Refresh
            ' second, so Refresh runs after the new value has been handed over.
            Me._OsiChannel.SetRangeXstepped(Value)
            Me._OsiChannel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft die Farbe ab, mit der dieser Pen zeichnet oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("color")> _
    <System.ComponentModel.Category("channel common")> _
    <System.ComponentModel.Description("Ruft die Farbe dieses Pen ab oder liegt diese fest.")> _
    Public Overridable Property Color() As System.Drawing.Color
        Get
            Return Me._OsiChannel.Pen.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The colour is changed on the object that Pen returns, and that same object is
            ' then passed to SetPen. This way the change goes through the channel's setter,
            ' like the other properties, before Refresh.
            Me._OsiChannel.Pen.Color = Value
            Me._OsiChannel.SetPen(Me._OsiChannel.Pen)
            Me._OsiChannel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der den Titel für die Kanal angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("text")> _
    <System.ComponentModel.Category("channel common")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der den Titel für die Kanal angibt, oder liegt diesen fest.")> _
    Public Overridable Property Text() As String
        Get
            Return Me._OsiChannel.Text
        End Get
        Set(ByVal Value As String)
            Me._OsiChannel.SetText(Value)
            Me._OsiChannel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim 
    ''' Überlauf noch angezeigt werden sollen, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("x history board grid count")> _
    <System.ComponentModel.Category("channel x axis")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim Überlauf noch angezeigt werden sollen, oder liegt diesen fest.")> _
    Public Overridable Property RangeXgridHistoryBoardCount() As Integer
        Get
            Return Me._OsiChannel.RangeXgridHistoryBoardCount
        End Get
        Set(ByVal Value As Integer)
            ' A value that is zero, negative or very large is passed on unchecked; any limit
            ' is up to the channel.
            Me._OsiChannel.SetRangeXgridHistoryBoardCount(Value)
            Me._OsiChannel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Achsenverschiebung angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("x shift")> _
    <System.ComponentModel.Category("channel x axis")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Achsenverschiebung angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeXshift() As Integer
        Get
            Return Me._OsiChannel.RangeXshift
        End Get
        Set(ByVal Value As Integer)
            Me._OsiChannel.SetRangeXshift(Value)
            Me._OsiChannel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die xAchse angibt.
    ''' </summary>
    <System.ComponentModel.DisplayName("xCur")> _
    <System.ComponentModel.Category("channel x axis")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die xAchse angibt.")> _
    Public Overridable ReadOnly Property xCur() As Integer
        Get
            Return Me._OsiChannel.xCur
        End Get
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die yAchse angibt.
    ''' </summary>
    <System.ComponentModel.DisplayName("yCur")> _
    <System.ComponentModel.Category("channel y axis")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die yAchse angibt.")> _
    Public Overridable ReadOnly Property yCur() As Integer
        Get
            Return Me._OsiChannel.yCur
        End Get
    End Property

    ''' <summary>
    ''' Liefert die Zeichenfolge mit dem Namen der Componente.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Shows the channel's own text, used by DebuggerDisplay and as the value on the
        ' collapsed grid row of this expandable object.
        Return Me._OsiChannel.ToString()
    End Function

End Class

''' <summary>
''' Wrappt die Eigenschaften und Methoden eines AxisWindow
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class DaldatorOsiProperties

    ''' <summary>
    ''' Wraps the whole control. Values that exist per channel are read from channel 0 only, but
    ''' the setters go to the control. If channels differ, the grid shows channel 0's value
    ''' after a set.
    ''' </summary>
    Friend _OsiControl As IOsiControl
    ''' <summary>
    ''' Filled only in the constructor. Channels added to or removed from the control afterwards
    ''' do not show up here until a new DaldatorOsiProperties is created.
    ''' </summary>
    Friend _OsiChannelProperties As New List(Of OsiChannelProperties)
    Friend _CarProperties As DaldatorCarSystemProperties
    Friend _ZoomProperties As DaldatorZoomProperties

    Sub New(ByVal vOsiControl As IOsiControl)
        _OsiControl = vOsiControl
        ' One wrapper per channel, in the control's order at construction time. Index i here
        ' matches channel i of the control as it was then.
        For Each _ch As IOsiChannel In vOsiControl.OsiChannels
            _OsiChannelProperties.Add(New OsiChannelProperties(_ch))
        Next
        _CarProperties = New DaldatorCarSystemProperties(vOsiControl)
        _ZoomProperties = New DaldatorZoomProperties(vOsiControl)
    End Sub

    ''' <summary>
    ''' Ruft eine Auflistung ab, die IOsiChannel-Objekten enthält.
    ''' </summary>
    <System.ComponentModel.Category("osi channels")> _
    <System.ComponentModel.Description("Ruft eine Auflistung ab, die IOsiChannel-Objekten enthält.")> _
    Public ReadOnly Property OsiChannels() As OsiChannelProperties()
        Get
            ' ToArray builds a new array on every get. Replacing an element of that array does
            ' not change the wrapped list.
            Return Me._OsiChannelProperties.ToArray
        End Get
    End Property

    ''' <summary>
    ''' As in OsiChannelProperties, the setter only replaces the wrapper object and leaves the
    ''' control as it is.
    ''' </summary>
    <System.ComponentModel.Category("_core carsys")> _
    <System.ComponentModel.DisplayName("_properties")> _
    <System.ComponentModel.Description("Ruft die untergeordneten Zoom-Eigenschaften ab.")> _
    Public Property CarSysProperties() As DaldatorCarSystemProperties
        Get
            Return Me._CarProperties
        End Get
        Set(ByVal value As DaldatorCarSystemProperties)
            Me._CarProperties = value
        End Set
    End Property

    <System.ComponentModel.Category("_core zoom")> _
    <System.ComponentModel.DisplayName("_properties")> _
    <System.ComponentModel.Description("Ruft die untergeordneten Zoom-Eigenschaften ab.")> _
    Public Property ZoomProperties() As DaldatorZoomProperties
        Get
            Return Me._ZoomProperties
        End Get
        Set(ByVal value As DaldatorZoomProperties)
            Me._ZoomProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob Zoomfunktion aktiv ist, oder liegt diesen fest.
    ''' Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.
    ''' </summary>
    <System.ComponentModel.Category("osi common")> _
    <System.ComponentModel.DisplayName("Zoomable")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> _
    Public Overridable Property ZoomEnabled() As Boolean
        Get
            ' Control-level flags are read from the control itself, with no channel check.
            Return Me._OsiControl.ZoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetZoomEnabled(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob die Achsen gezoomt sind.
    ''' </summary>
    <System.ComponentModel.Category("osi common")> _
    <System.ComponentModel.DisplayName("zoomed")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob die Achsen gezoomt sind.")> _
    Public Overridable ReadOnly Property Zoomed() As Boolean
        Get
            Return Me._OsiControl.Zoomed
        End Get
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim Überlauf noch angezeigt werden sollen, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x history board grid count")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim Überlauf noch angezeigt werden sollen, oder liegt diesen fest.")> _
    Public Overridable Property RangeXgridHistoryBoardCount() As Integer
        Get
            ' With no channels, the guarded getters return the type's default instead of
            ' indexing channel 0: 0 for numbers, False for flags and Nothing for strings. This
            ' one reads channel 0 directly, without an interface cast.
            Return If(Me._OsiControl.OsiChannels.Count = 0, 0, Me._OsiControl.OsiChannel(0).RangeXgridHistoryBoardCount)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeXgridHistoryBoardCount(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x zoomed")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist, oder liegt diesen fest.")> _
    Public Overridable ReadOnly Property RangeXzoomed() As Boolean
        Get
            Return Me._OsiControl.RangeXzoomed
        End Get
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden
    ''' Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, 
    ''' dann soll man auch die Eigenschaft RangeXgridUserStep auf 0 festlegen.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x grid count")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridUserStep auf 0 festlegen.")> _
    Public Overridable Property RangeXgridCount() As Integer
        Get
            ' Channel 0 is cast to ICarSystem. CType throws InvalidCastException if that
            ' channel does not implement the interface, because the empty check guards only
            ' the index, not the cast.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       0, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeXgridCount)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeXgridCount(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest.
    ''' Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, 
    ''' dann soll man auch die Eigenschaft RangeXgridCount auf 0 festlegen.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x grid user step")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridCount auf 0 festlegen.")> _
    Public Overridable Property RangeXgridUserStep() As Integer
        Get
            ' Same pattern as RangeXgridCount: 0 when there are no channels, otherwise channel
            ' 0 cast to ICarSystem.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       0, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeXgridUserStep)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeXgridUserStep(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob der Achsenbereich 
    ''' invertiert ist, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x reversed")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> _
    Public Overridable Property RangeXreversed() As Boolean
        Get
            ' Here the empty case yields False, so an empty control always shows the axis as
            ' not reversed.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       False, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeXreversed)
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetRangeXreversed(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte
    ''' summiert werden, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.DisplayName("x start date")> _
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> _
    Public Overridable Property RangeXstartDate() As Date
        Get
            ' For a Date, Nothing is Date.MinValue, so an empty control shows the earliest
            ' Date rather than a blank. The cast here is to IScaling, not ICarSystem.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), IScaling).RangeXstartDate)
        End Get
        Set(ByVal Value As Date)
            Me._OsiControl.SetRangeXstartDate(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob alle Kanäle auf diese Achse synchronisiert sind, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x synchronized")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob alle Kanäle auf diese Achse synchronisiert sind, oder liegt diesen fest.")> _
    Public Overridable Property RangeXsynchronized() As Boolean
        Get
            ' Read from the control, not from channel 0, so it does not depend on any channel
            ' existing.
            Return Me._OsiControl.RangeXsynchronized
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetRangeXsynchronized(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x time span [T.M:H:M:S]")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeXtimeSpan() As TimeSpan
        Get
            ' For a TimeSpan, Nothing is TimeSpan.Zero. Channel 0 must implement IZoomControl,
            ' or the cast throws.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), IZoomControl).RangeXtimeSpan)
        End Get
        Set(ByVal Value As TimeSpan)
            Me._OsiControl.SetRangeXtimeSpan(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x time span [ms]")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> _
    Public Property TimeSpanTotalMilliseconds() As Integer
        Get
            ' TotalMilliseconds is a Double and is converted to Integer on return, rounding to
            ' the nearest whole millisecond. For example, 1 min 30 s gives 90000. A span above
            ' Int32.MaxValue milliseconds (about 24.8 days) throws OverflowException in this
            ' getter.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       0, _
                       CType(Me._OsiControl.OsiChannel(0), IZoomControl).RangeXtimeSpan.TotalMilliseconds)
        End Get
        Set(ByVal Value As Integer)
            ' This and RangeXtimeSpan both write through SetRangeXtimeSpan. This one hands
            ' over the Integer unchanged.
            Me._OsiControl.SetRangeXtimeSpan(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x unit")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeXunit() As String
        Get
            ' Returns Nothing, not an empty string, when there are no channels, so code using
            ' this getter must allow Nothing.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeXunit)
        End Get
        Set(ByVal Value As String)
            Me._OsiControl.SetRangeXunit(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest.
    ''' Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x zoomable")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> _
    Public Overridable Property RangeXzoomEnabled() As Boolean
        Get
            ' IIf evaluates both branches, so RangeXzoomEnabled is read from the control even
            ' when there are no channels. The Object result is then converted back to Boolean.
            ' Unlike the cast-based getters, the value comes from the control, and the empty
            ' check only forces it to False.
            Return IIf(Me._OsiControl.OsiChannels.Count = 0, _
                       False, _
                       Me._OsiControl.RangeXzoomEnabled)
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetRangeXzoomEnabled(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi x axis")> _
    <System.ComponentModel.DisplayName("x min dif")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeXzoomMinDif() As Integer
        Get
            ' Returns 0 when there are no channels. Otherwise channel 0 must implement
            ' IZoomControl.
            Return If(Me._OsiControl.OsiChannels.Count = 0, 0, CType(Me._OsiControl.OsiChannel(0), IZoomControl).RangeXzoomMinDif)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeXzoomMinDif(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y zoomed")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob die Achse gezoomt ist.")> _
    Public Overridable ReadOnly Property RangeYzoomed() As Boolean
        Get
            ' Read-only and taken from the control with no channel check. It can be True even
            ' when there are no channels.
            Return Me._OsiControl.RangeYzoomed
        End Get
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden
    ''' Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, 
    ''' dann soll man auch die Eigenschaft RangeYgridUserStep auf 0 festlegen.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y grid count")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridUserStep auf 0 festlegen.")> _
    Public Overridable Property RangeYgridCount() As Integer
        Get
            ' The Y-axis getters mirror the X ones: the same defaults for an empty control and
            ' the same casts on channel 0.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       0, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeYgridCount)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeYgridCount(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest.
    ''' Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, 
    ''' dann soll man auch die Eigenschaft RangeYgridCount auf 0 festlegen.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y grid user step")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridCount auf 0 festlegen.")> _
    Public Overridable Property RangeYgridUserStep() As Integer
        Get
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       0, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeYgridUserStep)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeYgridUserStep(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob der Achsenbereich 
    ''' invertiert ist, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y reversed")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> _
    Public Overridable Property RangeYreversed() As Boolean
        Get
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       False, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeYreversed)
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetRangeYreversed(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte
    ''' summiert werden, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y start date")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> _
    Public Overridable Property RangeYstartDate() As Date
        Get
            ' As with RangeXstartDate, an empty control shows Date.MinValue.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), IScaling).RangeYstartDate)
        End Get
        Set(ByVal Value As Date)
            Me._OsiControl.SetRangeYstartDate(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y time span")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Fensterbreite angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeYtimeSpan() As TimeSpan
        Get
            ' As with RangeXtimeSpan, an empty control shows TimeSpan.Zero.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), IZoomControl).RangeYtimeSpan)
        End Get
        Set(ByVal Value As TimeSpan)
            Me._OsiControl.SetRangeYtimeSpan(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y unit")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeYunit() As String
        Get
            ' Nothing when there are no channels, as with RangeXunit.
            Return If(Me._OsiControl.OsiChannels.Count = 0, _
                       Nothing, _
                       CType(Me._OsiControl.OsiChannel(0), ICarSystem).RangeYunit)
        End Get
        Set(ByVal Value As String)
            Me._OsiControl.SetRangeYunit(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest.
    ''' Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y zoomable")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der angibt, ob Zoomfunktion für diese Achse aktiv ist, oder liegt diesen fest. Wenn True, dann werden Mouseereignisse (Down, Move und Up) im Control ausgelöst.")> _
    Public Overridable Property RangeYzoomEnabled() As Boolean
        Get
            ' IIf again evaluates RangeYzoomEnabled on the control before the empty check
            ' picks False.
            Return IIf(Me._OsiControl.OsiChannels.Count = 0, _
                       False, _
                       Me._OsiControl.RangeYzoomEnabled)
        End Get
        Set(ByVal Value As Boolean)
            Me._OsiControl.SetRangeYzoomEnabled(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.
    ''' </summary>
    <System.ComponentModel.Category("osi y axis")> _
    <System.ComponentModel.DisplayName("y zoom min dif")> _
    <System.ComponentModel.Description("Ruft einen Wert ab, der die minimalste Zoomstrecke angibt, oder liegt diesen fest.")> _
    Public Overridable Property RangeYzoomMinDif() As Integer
        Get
            ' Returns 0 when there are no channels. Otherwise channel 0 must implement
            ' IZoomControl.
            Return If(Me._OsiControl.OsiChannels.Count = 0, 0, CType(Me._OsiControl.OsiChannel(0), IZoomControl).RangeYzoomMinDif)
        End Get
        Set(ByVal Value As Integer)
            Me._OsiControl.SetRangeYzoomMinDif(Value)
            Me._OsiControl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Liefert die Zeichenfolge mit dem Namen der Componente.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Shows the control's own text, used as for the channel wrapper.
        Return Me._OsiControl.ToString()
    End Function

End Class
