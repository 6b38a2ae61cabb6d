' Presents a chart control's axis and general display settings as editable entries in a property
' grid, without storing any of them itself. Every getter reads the live value from the wrapped
' ICarSystemControl, and every setter hands the new value to the matching Set method on that
' control and then calls Refresh so the change is drawn at once. The x-axis and y-axis blocks
' mirror each other member for member, and the "common" block covers padding, sizing, font, colors
' and bounds. Because nothing is cached, several wrappers built over the same control always show
' the same state.
Imports DALDATOR.Framework.Core.Enums
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over these one-line pass-throughs,
    ''' DebuggerDisplay shows the control's ToString text in watch windows, and
    ''' ExpandableObjectConverter lets a property grid unfold an instance nested inside another
    ''' wrapper.
    ''' </summary>
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class DaldatorCarSystemProperties
        ''' <summary>
        ''' The single source of every value shown by this class; it is assigned only in the
        ''' constructor here, and Friend access lets other classes in the same assembly reach it.
        ''' </summary>
        Friend _CarSys As INTERFACEs.ICarSystemControl

        ''' <summary>
        ''' The argument is stored without a check, so if Nothing is passed, the first property
        ''' access or ToString call throws a NullReferenceException.
        ''' </summary>
        Sub New(ByVal vCarSys As INTERFACEs.ICarSystemControl)
            _CarSys = vCarSys
        End Sub

        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

        <Category("x axis")> _
          <DisplayName("x range")> _
          <Description("Ruft einen Wert ab, der den Achsenbereich angibt, oder liegt diesen fest.")> _
        Overridable Property RangeX() As Structures.RangeF
            Get
                ' Read through on every call with no local copy, so the grid sees changes made to
                ' the control by any other code the next time it refreshes.
                Return _CarSys.RangeX
            End Get
            Set(ByVal Value As Structures.RangeF)
                ' The value is written before Refresh is called, so the redraw uses it; with the
                ' two calls swapped, the control would repaint with the old range. Every setter in
                ' this class follows the same order.
                _CarSys.SetRangeX(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
            <DisplayName("x grid user step")> _
            <Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom " & _
        "Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridCount auf 0 festlegen.")> _
        Overridable Property RangeXgridUserStep() As Integer
            Get
                ' By the attribute text, 0 here means the control computes grid spacing itself;
                ' the getter returns whatever the control holds, including 0.
                Return _CarSys.RangeXgridUserStep
            End Get
            Set(ByVal Value As Integer)
                ' Only the step is changed; RangeXgridCount is not touched, so switching to
                ' automatic grids takes two assignments (step 0 and count 0), each of which
                ' triggers its own Refresh.
                _CarSys.SetRangeXgridUserStep(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
           <DisplayName("x grid count")> _
           <Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " & _
        "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeXgridUserStep auf 0 festlegen.")> _
        Overridable Property RangeXgridCount() As Integer
            Get
                Return _CarSys.RangeXgridCount
            End Get
            Set(ByVal Value As Integer)
                ' Like the step setter, this changes the count alone and leaves RangeXgridUserStep
                ' as it was.
                _CarSys.SetRangeXgridCount(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
          <DisplayName("x back color")> _
          <Description("Ruft Skalierungshintergrundfarbe für Labels ab, oder liegt diesen fest.")> _
        Overridable Property RangeXbackColor() As Color
            Get
                Return _CarSys.RangeXbackColor
            End Get
            Set(ByVal Value As Color)
                ' No setter in this class validates or adjusts its value; ranges, colors and
                ' counts go to the control unchanged, and any limits are up to the control.
                _CarSys.SetRangeXbackColor(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
          <DisplayName("x start date")> _
          <Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> _
        Overridable Property RangeXstartDate() As Date
            Get
                Return _CarSys.RangeXstartDate
            End Get
            Set(ByVal Value As Date)
                _CarSys.SetRangeXstartDate(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
          <DisplayName("x text")> _
          <Description("Ruft einen Wert ab, der den Achsentitel angibt, oder liegt diesen fest.")> _
          Overridable Property RangeXtext() As String
            Get
                Return _CarSys.RangeXtext
            End Get
            Set(ByVal Value As String)
                ' A Nothing string is passed on as it is; this wrapper does not replace it with an
                ' empty string.
                _CarSys.SetRangeXtext(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
            <DisplayName("x text align")> _
            <Description("Ruft einen Wert ab, der die Beschriftungsposition auf der Achsenskalierung angibt, oder liegt diesen fest.")> _
          Overridable Property RangeXtextAlign() As ContentAlignment
            Get
                Return _CarSys.RangeXtextAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                ' Any ContentAlignment value, including one cast from an undefined integer,
                ' reaches the control unfiltered.
                _CarSys.SetRangeXtextAlign(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
           <DisplayName("x ticks option")> _
           <Description("Ruft einen Wert ab, der angibt, welche Achsenticks angezeigt werden, oder liegt diesen fest.")> _
          Overridable Property RangeXticksOption() As ScalingTickOption
            Get
                Return _CarSys.RangeXticksOption
            End Get
            Set(ByVal Value As ScalingTickOption)
                ' The ScalingTickOption value is forwarded as is; which ticks each option shows is
                ' decided by the control.
                _CarSys.SetRangeXticksOption(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
          <DisplayName("x unit")> _
          <Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> _
          Overridable Property RangeXunit() As String
            Get
                Return _CarSys.RangeXunit
            End Get
            Set(ByVal Value As String)
                _CarSys.SetRangeXunit(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("x axis")> _
           <DisplayName("x reverse")> _
           <Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> _
          Overridable Property RangeXreversed() As Boolean
            Get
                Return _CarSys.RangeXreversed
            End Get
            Set(ByVal Value As Boolean)
                ' Only the reversed flag changes here; the stored RangeX value is left unchanged
                ' by this wrapper.
                _CarSys.SetRangeXreversed(Value)
                _CarSys.Refresh()
            End Set
        End Property

        '--------------------------------------------------------------------

        <Category("y axis")> _
          <DisplayName("y range")> _
          <Description("Ruft einen Wert ab, der den Achsenbereich angibt, oder liegt diesen fest.")> _
        Overridable Property RangeY() As Structures.RangeF
            Get
                ' The y-axis block repeats the x-axis block with the Y-named members of the same
                ' interface, so a change to one block usually has to be mirrored in the other.
                Return _CarSys.RangeY
            End Get
            Set(ByVal Value As Structures.RangeF)
                _CarSys.SetRangeY(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
            <DisplayName("y grid user step")> _
            <Description("Ruft einen Wert ab, der durch den Anwender eingestellte Grids-Abstände angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom " & _
        "Programm berechnet. Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridCount auf 0 festlegen.")> _
        Overridable Property RangeYgridUserStep() As Integer
            Get
                Return _CarSys.RangeYgridUserStep
            End Get
            Set(ByVal Value As Integer)
                ' As on the x axis, automatic y grids need both this step and RangeYgridCount set
                ' to 0 in separate assignments.
                _CarSys.SetRangeYgridUserStep(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
           <DisplayName("y grid count")> _
           <Description("Ruft einen Wert ab, der die Anzahl der fixierten Grids angibt, oder liegt diesen fest. Wenn 0, dann werden Grids automatisch vom Programm berechnet. " & _
        "Sollten Grids automatisch vom Programm berechnet werden, dann soll man auch die Eigenschaft RangeYgridUserStep auf 0 festlegen.")> _
        Overridable Property RangeYgridCount() As Integer
            Get
                Return _CarSys.RangeYgridCount
            End Get
            Set(ByVal Value As Integer)
                _CarSys.SetRangeYgridCount(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
         <DisplayName("y back color")> _
         <Description("Ruft Skalierungshintergrundfarbe für Labels ab, oder liegt diesen fest.")> _
        Overridable Property RangeYbackColor() As Color
            Get
                Return _CarSys.RangeYbackColor
            End Get
            Set(ByVal Value As Color)
                _CarSys.SetRangeYbackColor(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
          <DisplayName("y start date")> _
          <Description("Ruft einen Wert ab, der das Startdatum angibt, mit dem die Achsenwerte summiert werden, oder liegt diesen fest.")> _
        Overridable Property RangeYStartDate() As Date
            Get
                ' The property is spelled RangeYStartDate but reads RangeYstartDate; Visual Basic
                ' names are not case-sensitive, and the grid shows the DisplayName anyway.
                Return _CarSys.RangeYstartDate
            End Get
            Set(ByVal Value As Date)
                _CarSys.SetRangeYstartDate(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
         <DisplayName("y text")> _
         <Description("Ruft einen Wert ab, der den Achsentitel angibt, oder liegt diesen fest.")> _
          Overridable Property RangeYtext() As String
            Get
                Return _CarSys.RangeYtext
            End Get
            Set(ByVal Value As String)
                _CarSys.SetRangeYtext(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
            <DisplayName("y text align")> _
            <Description("Ruft einen Wert ab, der die Beschriftungsposition auf der Achsenskalierung angibt, oder liegt diesen fest.")> _
          Overridable Property RangeYtextAlign() As ContentAlignment
            Get
                Return _CarSys.RangeYtextAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                _CarSys.SetRangeYtextAlign(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
           <DisplayName("y ticks option")> _
           <Description("Ruft einen Wert ab, der angibt, welche Achsenticks angezeigt werden, oder liegt diesen fest.")> _
          Overridable Property RangeYticksOption() As ScalingTickOption
            Get
                Return _CarSys.RangeYticksOption
            End Get
            Set(ByVal Value As ScalingTickOption)
                _CarSys.SetRangeYticksOption(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
          <DisplayName("y unit")> _
        <Description("Ruft einen Wert ab, der die Achseneinheit angibt, oder liegt diesen fest.")> _
          Overridable Property RangeYunit() As String
            Get
                Return _CarSys.RangeYunit
            End Get
            Set(ByVal Value As String)
                _CarSys.SetRangeYunit(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("y axis")> _
           <DisplayName("y reverse")> _
           <Description("Ruft einen Wert ab, der angibt, ob der Achsenbereich  invertiert ist, oder liegt diesen fest.")> _
          Overridable Property RangeYreversed() As Boolean
            Get
                Return _CarSys.RangeYreversed
            End Get
            Set(ByVal Value As Boolean)
                _CarSys.SetRangeYreversed(Value)
                _CarSys.Refresh()
            End Set
        End Property


        '----------------------------------------------------
        <Category("common")> _
          <DisplayName("Padding")> _
          <Description("Ruft die Abstände vom CarSystem im Bezug zum ClipBoard ab, oder liegt diesen fest.")> _
        Overridable Property Padding() As Windows.Forms.Padding
            Get
                ' From here on, wrapper names differ from the interface members (Padding maps to
                ' CarSysPadding, BackColor to CarSysBackColor, Bounds to CarSysBounds,
                ' ClipBoardBackColor to ClipBackColor), so renaming either side means updating
                ' this mapping.
                Return _CarSys.CarSysPadding
            End Get
            Set(ByVal Value As Windows.Forms.Padding)
                _CarSys.SetCarSysPadding(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
          <DisplayName("AutoSize")> _
          <Description("Ruft einen Wert ab, der angibt, ob CarSysBounds durch ClipRectangle ersetzt wird, oder liegt diesen fest.")> _
          Overridable Property AutoSize() As Boolean
            Get
                ' AutoSize and Bounds are set independently here; any effect one has on the other
                ' happens inside the control.
                Return _CarSys.AutoSize
            End Get
            Set(ByVal Value As Boolean)
                _CarSys.SetAutoSize(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
          <DisplayName("Font")> _
          <Description("Ruft die Schriftart für die Anzeige von Text im CarSystem ab, oder liegt diesen fest.")> _
          Overridable Property Font() As Font
            Get
                Return _CarSys.Font
            End Get
            Set(ByVal value As Font)
                ' The Font reference is forwarded without cloning or disposing; this wrapper does
                ' not manage the font's lifetime.
                _CarSys.SetFont(value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
         <DisplayName("BackColor")> _
         <Description("Ruft die Hintergrundfarbe vom CarSystem ab, oder liegt diesen fest.")> _
        Overridable Property BackColor() As Color
            Get
                Return _CarSys.CarSysBackColor
            End Get
            Set(ByVal Value As Color)
                ' This is the chart system's own background; the clip-board background is a
                ' separate value set through ClipBoardBackColor below.
                _CarSys.SetCarSysBackColor(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
            <DisplayName("ForeColor")> _
            <Description("Ruft die Vorderdfarbe vom CarSystem ab, oder liegt diesen fest.")> _
        Overridable Property ForeColor() As Color
            Get
                Return _CarSys.CarSysForeColor
            End Get
            Set(ByVal Value As Color)
                _CarSys.SetCarSysForeColor(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
          <DisplayName("Bounds")> _
          <Description("Ruft die Größe und die Position des Steuerelements, einschließlich seiner Nicht-Clientelemente, in Pixel relativ zum übergeordneten Steuerelement " & _
        "ab, oder liegt diesen fest.")> _
        Overridable Property Bounds() As Rectangle
            Get
                Return _CarSys.CarSysBounds
            End Get
            Set(ByVal Value As Rectangle)
                ' Bounds is written as given, without adjusting for AutoSize or Padding.
                _CarSys.SetCarSysBounds(Value)
                _CarSys.Refresh()
            End Set
        End Property

        <Category("common")> _
         <DisplayName("Clip")> _
         <Description("Ruft die Grafik Hintergrund ab, oder liegt diesen fest.")> _
         Overridable Property ClipBoardBackColor() As Color
            Get
                ' Shown in the grid under the name "Clip" and backed by the control's
                ' ClipBackColor.
                Return _CarSys.ClipBackColor
            End Get
            Set(ByVal Value As Color)
                _CarSys.SetClipBackColor(Value)
                _CarSys.Refresh()
            End Set
        End Property

        Overrides Function ToString() As String
            ' Delegating to the control makes the collapsed grid entry and the debugger display
            ' show the control's own text rather than this wrapper's type name.
            Return _CarSys.ToString
        End Function
    End Class
End Namespace
