' Exposes the axis, scaling and general appearance settings of a coordinate-system control as
' categorized, expandable properties for a property grid. Nothing is stored here. Every getter
' reads the value straight from the wrapped ICarSystemControl, and every setter calls the matching
' Set method on it and then Refresh. Label colours, start dates, text alignment and tick options
' are reached by casting the control to IScaling, so the control must implement that interface
' too. Because state lives only on the control, several wrappers over one control read the same
' values, and DaldatorZoomProperties nests one of these over its zoom control.
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

''' <summary>
''' Every property is Overridable, so a derived class can change how one setting is read or written
''' while the rest still pass through. The converter and debugger attributes work as in
''' DaldatorCarSystemFunctions.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter)), DebuggerNonUserCodeAttribute(), DebuggerDisplayAttribute("{ToString}")> Public Class DaldatorCarSystemProperties
    ''' <summary>
    ''' This is the only state of the class. Each property reads from and writes to this control,
    ''' and no setting is cached here.
    ''' </summary>
    Friend _CarSys As ICarSystemControl

    ''' <summary>
    ''' The constructor only keeps the reference and does not read or refresh the control. A Nothing
    ''' argument is not rejected here and fails with NullReferenceException when a property is first
    ''' read or written.
    ''' </summary>
    Sub New(ByVal vCarSys As ICarSystemControl)
        MyBase.New()
        Me._CarSys = vCarSys
    End Sub

#Region "CarSys -> ICarSystem, ICarSystem"


#Region "Category(x axis), DisplayName(x range)"
    ''' <inheritdoc cref="ICarSystem.RangeX"/>
    <DisplayName("x range"), Category("x axis"), [Description]("Ruft einen Wert ab, der den Achsenbereich angibt, oder liegt diesen fest.")> Public Overridable Property RangeX() As RangeF
        Get
            ' The range is read from the control on every call rather than cached, so it also
            ' reflects ranges set elsewhere, such as by assigning Image in
            ' DaldatorCarSystemFunctions or DaldatorZoomProperties.
            Return _CarSys.RangeX
        End Get
        Set(ByVal Value As RangeF)
            ' The value goes through the control's Set method first and is refreshed afterwards,
            ' so the redraw uses the new range. Every setter in this class keeps this
            ' write-then-refresh order.
            _CarSys.SetRangeX(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(x axis), DisplayName(x grid user step)"
    ''' <inheritdoc cref="ICarSystem.RangeXgridUserStep"/>
    <DisplayName("x grid user step"), Category("x axis"), [Description]("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridCount auf 0 festlegen.")> Public Overridable Property RangeXgridUserStep() As Integer
        Get
            ' CInt converts whatever type the control exposes for the step into Integer. If that
            ' value is fractional, CInt rounds to the nearest whole number, with halves going to
            ' the even neighbour, so 2.5 reads back as 2. A value outside the Integer range throws
            ' OverflowException.
            Return CInt(_CarSys.RangeXgridUserStep)
        End Get
        Set(ByVal Value As Integer)
            ' Only the step is written, and RangeXgridCount keeps its value, so changing both
            ' takes two assignments and two refreshes.
            _CarSys.SetRangeXgridUserStep(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(x axis), DisplayName(x grid count)"
    ''' <inheritdoc cref="ICarSystem.RangeXgridCount"/>
    <DisplayName("x grid count"), Category("x axis"), [Description]("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridUserStep auf 0 festlegen.")> Public Overridable Property RangeXgridCount() As Integer
        Get
            ' Unlike the step getter, the count is returned without conversion.
            Return _CarSys.RangeXgridCount
        End Get
        Set(ByVal Value As Integer)
            _CarSys.SetRangeXgridCount(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > IScaling , IScaling"
#Region "Category(x axis), DisplayName(x back color)"
    ''' <inheritdoc cref="IScaling.RangeXbackColor"/>
    <DisplayName("x back color"), Category("x axis"), [Description]("Ruft Skalierungshintergrundfarbe für Labels ab, oder liegt diesen fest.")> Public Overridable Property RangeXbackColor() As Color
        Get
            ' CType throws InvalidCastException if the control does not implement IScaling. This
            ' applies to every IScaling-based property in this class, on read as well as on write.
            Return CType(_CarSys, IScaling).RangeXbackColor
        End Get
        Set(ByVal Value As Color)
            ' The cast is repeated in the setter. The refresh still goes through the
            ' ICarSystemControl reference, which is the same object.
            CType(_CarSys, IScaling).SetRangeXbackColor(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(x axis), DisplayName(x start date)"
    ''' <inheritdoc cref="IScaling.RangeXstartDate"/>
    <DisplayName("x start date"), Category("x axis"), [Description]("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> Public Overridable Property RangeXstartDate() As Date
        Get
            Return CType(_CarSys, IScaling).RangeXstartDate
        End Get
        Set(ByVal Value As Date)
            ' The date is handed to the control unchanged. A PropertyGrid edits Date values with
            ' its standard date editor, and this setter adds no validation.
            CType(_CarSys, IScaling).SetRangeXstartDate(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > ICarSystem, ICarSystem "

#Region "Category(x axis), DisplayName(x text)"
    ''' <inheritdoc cref="ICarSystem.RangeXtext"/>
    <DisplayName("x text"), Category("x axis"), [Description]("Ruft einen Wert ab, der den Achsentitel angibt, oder liegt diesen fest.")> Public Overridable Property RangeXtext() As String
        Get
            ' The axis title is read back from the control, so it shows whatever the control
            ' holds, not necessarily the last string assigned through this grid.
            Return _CarSys.RangeXtext
        End Get
        Set(ByVal Value As String)
            ' The string goes to the control exactly as the grid supplies it, Nothing included,
            ' with no trimming or checking here.
            _CarSys.SetRangeXtext(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > IScaling , IScaling"
#Region "Category(x axis), DisplayName(x text align)"
    ''' <inheritdoc cref="IScaling.RangeXtextAlign"/>
    <DisplayName("x text align"), Category("x axis"), [Description]("Ruft einen Wert ab, der die Beschriftungsposition auf der Achsenskalierung angibt, oder liegt diesen fest.")> Public Overridable Property RangeXtextAlign() As ContentAlignment
        Get
            ' ContentAlignment is the System.Drawing enumeration, so the grid offers its nine
            ' positions as a drop-down.
            Return CType(_CarSys, IScaling).RangeXtextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            CType(_CarSys, IScaling).SetRangeXtextAlign(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > IScaling , IScaling"
#Region "Category(x axis), DisplayName(x ticks option)"
    ''' <inheritdoc cref="IScaling.RangeXticksOption"/>
    <Category("x axis"), DisplayName("x ticks option"), [Description]("Ruft einen Wert ab, der angibt, welche Achsenticks angezeigt werden, oder liegt diesen fest.")> Public Overridable Property RangeXticksOption() As ScalingTickOption
        Get
            ' ScalingTickOption is shown by the grid as a drop-down of its enum members, and the
            ' chosen member is passed on as it is.
            Return CType(_CarSys, IScaling).RangeXticksOption
        End Get
        Set(ByVal Value As ScalingTickOption)
            CType(_CarSys, IScaling).SetRangeXticksOption(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > ICarSystem, ICarSystem "

#Region "Category(x axis), DisplayName(x unit)"
    ''' <inheritdoc cref="ICarSystem.RangeXunit"/>
    <DisplayName("x unit"), Category("x axis"), [Description]("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> Public Overridable Property RangeXunit() As String
        Get
            ' The unit string passes through unchanged and is kept apart from the title in
            ' RangeXtext, which has its own Set method.
            Return _CarSys.RangeXunit
        End Get
        Set(ByVal Value As String)
            _CarSys.SetRangeXunit(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(x axis), DisplayName(x reverse)"
    ''' <inheritdoc cref="ICarSystem.RangeXreversed"/>
    <DisplayName("x reverse"), Category("x axis"), [Description]("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> Public Overridable Property RangeXreversed() As Boolean
        Get
            Return _CarSys.RangeXreversed
        End Get
        Set(ByVal Value As Boolean)
            ' Only the reversed flag is sent, and RangeX is not touched here, so any effect of
            ' reversal on the visible range comes from the control.
            _CarSys.SetRangeXreversed(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region


    ''' <inheritdoc cref="ICarSystem.RangeY"/>
#Region "Category(y axis), DisplayName(y range)"
    ''' <summary>
    ''' The y properties from here on mirror the x properties one for one, calling the Y variants of
    ''' the same control methods in the same write-then-refresh order.
    ''' </summary>
    <DisplayName("y range"), Category("y axis"), [Description]("Ruft einen Wert ab, der den Achsenbereich angibt, oder liegt diesen fest.")> Public Overridable Property RangeY() As RangeF
        Get
            Return _CarSys.RangeY
        End Get
        Set(ByVal Value As RangeF)
            _CarSys.SetRangeY(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(y axis), DisplayName(y grid user step)"
    ''' <inheritdoc cref="ICarSystem.RangeYgridUserStep"/>
    <Category("y axis"), DisplayName("y grid user step"), [Description]("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridCount auf 0 festlegen.")> Public Overridable Property RangeYgridUserStep() As Integer
        Get
            ' Uses the same CInt conversion as the x step, so a fractional y step also reads back
            ' rounded.
            Return CInt(_CarSys.RangeYgridUserStep)
        End Get
        Set(ByVal Value As Integer)
            ' As on the x axis, the step and RangeYgridCount are set independently, each with its
            ' own refresh.
            _CarSys.SetRangeYgridUserStep(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(y axis), DisplayName(y grid count)"
    ''' <inheritdoc cref="ICarSystem.RangeYgridCount"/>
    <DisplayName("y grid count"), Category("y axis"), [Description]("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridUserStep auf 0 festlegen.")> Public Overridable Property RangeYgridCount() As Integer
        Get
            Return _CarSys.RangeYgridCount
        End Get
        Set(ByVal Value As Integer)
            _CarSys.SetRangeYgridCount(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#End Region

#Region "CarSys - > IScaling , IScaling"

#Region "Category(y axis), DisplayName(y back color)"
    ''' <inheritdoc cref="IScaling.RangeYbackColor"/>
    <DisplayName("y back color"), Category("y axis"), [Description]("Ruft Skalierungshintergrundfarbe für Labels ab, oder liegt diesen fest.")> Public Overridable Property RangeYbackColor() As Color
        Get
            ' Uses the same IScaling cast as the x colour, with the same InvalidCastException if
            ' the control lacks that interface.
            Return CType(_CarSys, IScaling).RangeYbackColor
        End Get
        Set(ByVal Value As Color)
            CType(_CarSys, IScaling).SetRangeYbackColor(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(y axis), DisplayName(y start date)"
    ''' <inheritdoc cref="IScaling.RangeYstartDate"/>
    <Category("y axis"), DisplayName("y start date"), [Description]("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> Public Overridable Property RangeYStartDate() As Date
        Get
            ' The property is spelled RangeYStartDate with a capital S, unlike RangeXstartDate and
            ' the control member. VB ignores the difference, but reflection-based lookups such as
            ' the grid's are case-sensitive and must use this spelling.
            Return CType(_CarSys, IScaling).RangeYstartDate
        End Get
        Set(ByVal Value As Date)
            CType(_CarSys, IScaling).SetRangeYstartDate(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region


#Region "CarSys - > ICarSystem, ICarSystem "

#End Region

#Region "Category(y axis), DisplayName(y text)"
    ''' <inheritdoc cref="ICarSystem.RangeYtext"/>
    <Category("y axis"), DisplayName("y text"), [Description]("Ruft einen Wert ab, der den Achsentitel angibt, oder liegt diesen fest.")> Public Overridable Property RangeYtext() As String
        Get
            Return _CarSys.RangeYtext
        End Get
        Set(ByVal Value As String)
            _CarSys.SetRangeYtext(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys - > IScaling , IScaling"
    ''' <inheritdoc cref="IScaling.RangeYtextAlign"/>
#Region "Category(y axis), DisplayName(y text align)"
    ''' <summary>
    ''' This declaration is the y twin of RangeXtextAlign and uses the same IScaling cast and
    ''' enumeration drop-down.
    ''' </summary>
    <DisplayName("y text align"), Category("y axis"), [Description]("Ruft einen Wert ab, der die Beschriftungsposition auf der Achsenskalierung angibt, oder liegt diesen fest.")> Public Overridable Property RangeYtextAlign() As ContentAlignment
        Get
            Return CType(_CarSys, IScaling).RangeYtextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            CType(_CarSys, IScaling).SetRangeYtextAlign(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(y axis), DisplayName(y ticks option)"
    ''' <inheritdoc cref="IScaling.RangeYticksOption"/>
    <Category("y axis"), DisplayName("y ticks option"), [Description]("Ruft einen Wert ab, der angibt, welche Achsenticks angezeigt werden, oder liegt diesen fest.")> Public Overridable Property RangeYticksOption() As ScalingTickOption
        Get
            Return CType(_CarSys, IScaling).RangeYticksOption
        End Get
        Set(ByVal Value As ScalingTickOption)
            CType(_CarSys, IScaling).SetRangeYticksOption(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#End Region

#Region "CarSys - > ICarSystem, ICarSystem "

    ''' <inheritdoc cref="ICarSystem.RangeYunit"/>
#Region "Category(y axis), DisplayName(y unit)"

    ''' <summary>
    ''' The y unit passes through unchanged, like the x unit.
    ''' </summary>
    <Category("y axis"), DisplayName("y unit"), [Description]("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> Public Overridable Property RangeYunit() As String
        Get
            Return _CarSys.RangeYunit
        End Get
        Set(ByVal Value As String)
            _CarSys.SetRangeYunit(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(y axis), DisplayName(y reverse)"
    ''' <inheritdoc cref="ICarSystem.RangeYreversed"/>
    <DisplayName("y reverse"), Category("y axis"), [Description]("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> Public Overridable Property RangeYreversed() As Boolean
        Get
            Return _CarSys.RangeYreversed
        End Get
        Set(ByVal Value As Boolean)
            ' As with x, only the flag is sent and RangeY is left as it is.
            _CarSys.SetRangeYreversed(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

#Region "CarSys -> CarSys, CarSys"
#Region "Category(common), DisplayName(Padding)"
    ''' <inheritdoc cref="CarSys.CarSysPadding"/>
    <DisplayName("Padding"), Category("common"), [Description]("Ruft die Abstände vom CarSystem im Bezug zum ClipBoard ab, oder liegt diesen fest.")> Public Overridable Property Padding() As Padding
        Get
            ' The grid name differs from the control member it maps to: Padding reads
            ' CarSysPadding. The same renaming holds for BackColor, ForeColor, Bounds and
            ' ClipBoardBackColor below.
            Return _CarSys.CarSysPadding
        End Get
        Set(ByVal Value As Padding)
            _CarSys.SetCarSysPadding(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(common), DisplayName(AutoSize)"
    ''' <inheritdoc cref="CarSys.AutoSize"/>
    <DisplayName("AutoSize"), Category("common"), [Description]("Ruft einen Wert ab, der angibt, ob CarSysBounds durch ClipRectangle ersetzt wird, oder liegt diesen fest.")> Public Overridable Property AutoSize() As Boolean
        Get
            ' AutoSize and Bounds are written independently through separate Set methods. This
            ' wrapper does not coordinate them, so any interplay between the two is left to the
            ' control.
            Return _CarSys.AutoSize
        End Get
        Set(ByVal Value As Boolean)
            _CarSys.SetAutoSize(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(common), DisplayName(Font)"
    ''' <inheritdoc cref="CarSys.Font"/>
    <DisplayName("Font"), Category("common"), [Description]("Ruft die Schriftart für die Anzeige von Text im CarSystem ab, oder liegt diesen fest.")> Public Overridable Property Font() As Font
        Get
            ' The Font is passed on as the same object the grid supplies. This class neither
            ' copies nor disposes it.
            Return _CarSys.Font
        End Get
        Set(ByVal Value As Font)
            _CarSys.SetFont(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(common), DisplayName(BackColor)"
    ''' <inheritdoc cref="CarSys.BackColor"/>
    <DisplayName("BackColor"), Category("common"), [Description]("Ruft die Hintergrundfarbe vom CarSystem ab, oder liegt diesen fest.")> Public Overridable Overloads Property BackColor() As Color
        Get
            ' This reads CarSysBackColor, the coordinate-system background. The clip-area
            ' background is a separate value, ClipBackColor.
            Return _CarSys.CarSysBackColor
        End Get
        Set(ByVal Value As Color)
            _CarSys.SetCarSysBackColor(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(common), DisplayName(ForeColor)"
    ''' <inheritdoc cref="CarSys.ForeColor"/>
    <DisplayName("ForeColor"), Category("common"), [Description]("Ruft die Vorderdfarbe vom CarSystem ab, oder liegt diesen fest.")> Public Overridable Shadows Property ForeColor() As Color
        Get
            Return _CarSys.CarSysForeColor
        End Get
        Set(ByVal Value As Color)
            _CarSys.SetCarSysForeColor(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region


    ''' <inheritdoc cref="CarSys.CarSysBounds"/>
#Region "Category(common), DisplayName(Bounds)"
    ''' <summary>
    ''' Rectangle is a value type, so when a sub-value is edited in the grid, a whole new rectangle
    ''' reaches the control through this setter.
    ''' </summary>
    <Category("common"), DisplayName("Bounds"), [Description]("Ruft die Größe und die Position des Steuerelements, einschließlich seiner Nicht-Clientelemente, in Pixel relativ zum übergeordneten Steuerelement ab, oder liegt diesen fest.")> Public Overridable Property Bounds() As Rectangle
        Get
            Return _CarSys.CarSysBounds
        End Get
        Set(ByVal Value As Rectangle)
            _CarSys.SetCarSysBounds(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#Region "Category(common), DisplayName(Clip)"
    ''' <inheritdoc cref="CarSys.ClipBackColor"/>
    <DisplayName("Clip"), Category("common"), [Description]("Ruft die Grafik Hintergrund ab, oder liegt diesen fest.")> Public Overridable Property ClipBoardBackColor() As Color
        Get
            ' The grid label "Clip", the property name ClipBoardBackColor and the control member
            ' ClipBackColor all name the same colour.
            Return _CarSys.ClipBackColor
        End Get
        Set(ByVal Value As Color)
            _CarSys.SetClipBackColor(Value)
            _CarSys.Refresh()
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Gives the grid and the debugger the wrapped control's text, the same text
    ''' DaldatorCarSystemFunctions shows for that control.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me._CarSys.ToString
    End Function

End Class
