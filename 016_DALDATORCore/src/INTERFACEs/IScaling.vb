' Declares axis scaling for X and Y: tick options, label alignment and colours, scaling data,
' start dates, and methods that compute tick and label rectangles or draw scaling and ticks. The
' getters and Draw methods come as overload chains that add grid arrays, colours, alignment and
' tick options step by step. ICarSystem inherits this whole interface.
Namespace INTERFACEs
Public Interface IScaling

    Sub SetRangeXticksOption(ByVal value As Enums.ScalingTickOption)
    ReadOnly Property RangeXticksOption() As Enums.ScalingTickOption

    Sub SetRangeYticksOption(ByVal value As Enums.ScalingTickOption)
    ReadOnly Property RangeYticksOption() As Enums.ScalingTickOption

    Sub SetRangeXtextAlign(ByVal value As ContentAlignment)
    ReadOnly Property RangeXtextAlign() As ContentAlignment

    Sub SetRangeYtextAlign(ByVal value As ContentAlignment)
    ReadOnly Property RangeYtextAlign() As ContentAlignment

    Sub SetRangeYbackColor(ByVal value As Color)
    ''' <summary>
    ''' The fore colours are read-only here; this interface has setters only for the back colours.
    ''' </summary>
    ReadOnly Property RangeYforeColor() As Color

    ReadOnly Property RangeXforeColor() As Color

    ReadOnly Property RangeYbackColor() As Color
    Sub SetRangeXbackColor(ByVal value As Color)
    ReadOnly Property RangeXbackColor() As Color

    ReadOnly Property RangeXdata() As Structures.ScalingData
    Sub SetRangeXdata(ByVal value As Structures.ScalingData)
    Sub SetRangeYdata(ByVal value As Structures.ScalingData)
    ReadOnly Property RangeYdata() As Structures.ScalingData
    ''' <summary>
    ''' The parameter is an ICarSystem, an interface that itself inherits IScaling.
    ''' </summary>
    Sub CopyRangeDataFromCarSystemImpl(ByVal carSystemImpl As ICarSystem)

    ''' <summary>
    ''' In Visual Basic Date is System.DateTime, so the setter and the getter use the same type
    ''' despite the different spelling.
    ''' </summary>
    Sub SetRangeXstartDate(ByVal value As Date)
    ReadOnly Property RangeXstartDate() As System.DateTime
    Sub SetRangeYstartDate(ByVal value As Date)
    ReadOnly Property RangeYstartDate() As System.DateTime

    ''' <summary>
    ''' grids is a Double array, the same type that GetGridsX and GetGridsY of ICarSystem return.
    ''' </summary>
    Function GetRangeXticksRectArray() As Rectangle()
    Function GetRangeXticksRectArray(ByVal grids As Double()) As Rectangle()
    Function GetRangeXticksRectArray(ByVal grids As Double(), ByVal tickOption As Enums.ScalingTickOption) As Rectangle()
    Function GetRangeYticksRectArray() As Rectangle()
    Function GetRangeYticksRectArray(ByVal grids As Double()) As Rectangle()
    Function GetRangeYticksRectArray(ByVal grids As Double(), ByVal tickOption As Enums.ScalingTickOption) As Rectangle()

    ''' <summary>
    ''' The overloads add a fore colour, then text alignment, then a back colour, and finally an
    ''' explicit grid array; Color and ContentAlignment are different types, so the two- and
    ''' three-argument forms resolve without ambiguity.
    ''' </summary>
    Sub DrawRangeXscaling()
    Sub DrawRangeXscaling(ByVal foreColor As Color)
    Sub DrawRangeXscaling(ByVal foreColor As Color, ByVal textAlign As ContentAlignment)
    Sub DrawRangeXscaling(ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment)
    Sub DrawRangeXscaling(ByVal grids As Double(), ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment)

    Sub DrawRangeYscaling()
    Sub DrawRangeYscaling(ByVal foreColor As Color)
    Sub DrawRangeYscaling(ByVal foreColor As Color, ByVal textAlign As ContentAlignment)
    Sub DrawRangeYscaling(ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment)
    Sub DrawRangeYscaling(ByVal grids As Double(), ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment)


    ''' <summary>
    ''' Unlike scaling, ticks have no parameterless overload, because every form requires a colour.
    ''' </summary>
    Sub DrawRangeXticks(ByVal color As Color)
    Sub DrawRangeXticks(ByVal color As Color, ByVal tickOption As Enums.ScalingTickOption)
    Sub DrawRangeXticks(ByVal grids As Double(), ByVal color As Color, ByVal tickOption As Enums.ScalingTickOption)

    Sub DrawRangeYticks(ByVal color As Color)
    Sub DrawRangeYticks(ByVal color As Color, ByVal tickOption As Enums.ScalingTickOption)
    Sub DrawRangeYticks(ByVal grids As Double(), ByVal color As Color, ByVal tickOption As Enums.ScalingTickOption)


    ''' <summary>
    ''' Label rectangles take grids with a textTemplate String, while GetRangeXlabelRect and
    ''' GetRangeYlabelRect return one Rectangle each.
    ''' </summary>
    Function GetRangeXlabelsRectArray() As Rectangle()
    Function GetRangeXlabelsRectArray(ByVal grids As Double(), ByVal textTemplate As String) As Rectangle()
    Function GetRangeYlabelsRectArray(ByVal grids As Double(), ByVal textTemplate As String) As Rectangle()
    Function GetRangeYlabelsRectArray() As Rectangle()
    Function GetRangeXlabelRect() As Rectangle
    Function GetRangeYlabelRect() As Rectangle

    ''' <summary>
    ''' Both the minimumSize argument and the result are System.Drawing.Size values.
    ''' </summary>
    Function GetRangeXlabelSize(ByVal minimumSize As System.Drawing.Size) As System.Drawing.Size
    Function GetRangeYlabelSize(ByVal minimumSize As System.Drawing.Size) As System.Drawing.Size
End Interface
End Namespace
