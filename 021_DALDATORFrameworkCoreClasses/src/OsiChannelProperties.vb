' Puts the settings of one oscilloscope-style channel (IOsiChannel) into a property grid. It
' combines three views of the same channel object: a nested wrapper for chart system settings, a
' nested wrapper for zoom settings, and the channel's own samples, pen color, title, x shift,
' history grid count and latest x and y values. Editable members forward to the channel's Set
' methods and then call Refresh. Read-only members simply return the channel's current values.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class OsiChannelProperties
        ''' <summary>
        ''' The channel behind every member here; it is also the object both nested wrappers are
        ''' built over.
        ''' </summary>
        Friend _OsiChannel As IOsiChannel
        Friend _CarProperties As DaldatorCarSystemProperties
        Friend _ZoomProperties As DaldatorZoomProperties

        Sub New(ByVal vOsiChannel As IOsiChannel)
            _OsiChannel = vOsiChannel
            ' Passing the channel to both wrapper types requires IOsiChannel to be accepted as
            ' both ICarSystemControl and IZoomControl.
            _CarProperties = New DaldatorCarSystemProperties(vOsiChannel)
            ' The zoom wrapper builds its own DaldatorCarSystemProperties over this same channel,
            ' so the grid shows two chart system wrappers for one object, and both read and write
            ' the same values.
            _ZoomProperties = New DaldatorZoomProperties(vOsiChannel)
        End Sub

        <Category("_core carsys")> _
           <DisplayName("_properties")> _
           <Description("Level 0")> _
           Public Property CarSysProperties() As DaldatorCarSystemProperties
            Get
                Return _CarProperties
            End Get
            Set(ByVal Value As DaldatorCarSystemProperties)
                ' Replacing a wrapper stores it without a Refresh and does not update the one
                ' nested inside ZoomProperties.
                _CarProperties = Value
            End Set
        End Property

        <Category("_core zoom")> _
           <DisplayName("_properties")> _
           <Description("Level 1")> _
           Public Property ZoomProperties() As DaldatorZoomProperties
            Get
                Return _ZoomProperties
            End Get
            Set(ByVal Value As DaldatorZoomProperties)
                ' The new zoom wrapper is stored as given and may wrap a different control than
                ' _OsiChannel.
                _ZoomProperties = Value
            End Set
        End Property

        <Category("channel common")> _
           <DisplayName("samples")> _
           <Description("Ruft ein Array von Samples ab.")> _
        Overridable ReadOnly Property PointArray() As OsiPointF()
            Get
                ' Read-only, with no Refresh; the grid shows whatever array the channel returns at
                ' the moment it is read.
                Return _OsiChannel.PointArray
            End Get
        End Property

        <Category("channel common")> _
           <DisplayName("stepped")> _
           <Description("Ruft einen Wert ab, der angibt, ob PointArray() beim Draw() als Treppen dargestellt werden soll, oder liegt diesen fest.")> _
        Overridable Property RangeXstepped() As Boolean
            Get
                Return _OsiChannel.RangeXstepped
            End Get
            Set(ByVal Value As Boolean)
                _OsiChannel.SetRangeXstepped(Value)
                _OsiChannel.Refresh()
            End Set
        End Property

        <Category("channel common")> _
           <DisplayName("color")> _
           <Description("Ruft die Farbe dieses Pen ab oder liegt diese fest.")> _
        Overridable Property Color() As Color
            Get
                ' Color is not a value of its own; it is read from the channel's Pen.
                Return _OsiChannel.Pen.Color
            End Get
            Set(ByVal Value As Color)
                ' The color is set on the Pen object the channel returns, and that object is then
                ' handed back through SetPen, so the change also goes through the channel's setter
                ' before the redraw.
                _OsiChannel.Pen.Color = Value
                _OsiChannel.SetPen(_OsiChannel.Pen)
                _OsiChannel.Refresh()
            End Set
        End Property

        <Category("channel common")> _
        <DisplayName("text")> _
        <Description("Ruft einen Wert ab, der den Titel für die Kanal angibt, oder liegt diesen fest.")> _
        Overridable Property Text() As String
            Get
                Return _OsiChannel.Text
            End Get
            Set(ByVal Value As String)
                _OsiChannel.SetText(Value)
                _OsiChannel.Refresh()
            End Set
        End Property
        '- - - - - - -- - - - - - -- - - -

        <Category("channel x axis")> _
           <DisplayName("x history board grid count")> _
           <Description("Ruft einen Wert ab, der Anzahl der zuspeichernden Grids angibt, die beim Überlauf noch angezeigt werden sollen, oder liegt diesen fest.")> _
          Overridable Property RangeXgridHistoryBoardCount() As Integer
            Get
                Return _OsiChannel.RangeXgridHistoryBoardCount
            End Get
            Set(ByVal Value As Integer)
                ' By the attribute text, this is the number of stored grids kept visible on
                ' overflow; the value is forwarded without limits.
                _OsiChannel.SetRangeXgridHistoryBoardCount(Value)
                _OsiChannel.Refresh()
            End Set
        End Property


        <Category("channel x axis")> _
          <DisplayName("x shift")> _
          <Description("Ruft einen Wert ab, der die Achsenverschiebung angibt, oder liegt diesen fest.")> _
         Overridable Property RangeXshift() As Integer
            Get
                Return _OsiChannel.RangeXshift
            End Get
            Set(ByVal Value As Integer)
                ' The shift is forwarded as an integer in whatever units the channel uses.
                _OsiChannel.SetRangeXshift(Value)
                _OsiChannel.Refresh()
            End Set
        End Property

        <Category("channel x axis")> _
           <DisplayName("xCur")> _
           <Description("Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die xAchse angibt.")> _
         Overridable ReadOnly Property xCur() As Integer
            Get
                ' xCur and yCur have no setter and do not refresh; a grid shows their values from
                ' when they were last read.
                Return _OsiChannel.xCur
            End Get
        End Property

        <Category("channel y axis")> _
           <DisplayName("yCur")> _
           <Description("Ruft einen Wert ab, der den zuletzt aufgenommenen Wert für die yAchse angibt.")> _
        Overridable ReadOnly Property yCur() As Integer
            Get
                Return _OsiChannel.yCur
            End Get
        End Property

        Overrides Function ToString() As String
            ' Delegating to the channel makes the grid entry and the debugger display show the
            ' channel's own text.
            Return _OsiChannel.ToString
        End Function

    End Class
End Namespace
