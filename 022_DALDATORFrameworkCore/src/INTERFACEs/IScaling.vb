' Describes axis scaling for a chart: the X and Y ranges each carry tick options, text alignment,
' colors, ScalingData and a start date. Most settings pair a setter method with a read-only
' property. Drawing comes in overload ladders, from no arguments up to explicit grid positions,
' colors and alignment, and rectangle getters return tick and label areas for each axis.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs

  Public Interface IScaling

    Sub SetRangeXticksOption(value As ScalingTickOption)
    ReadOnly Property RangeXticksOption() As ScalingTickOption
    Sub SetRangeYticksOption(value As ScalingTickOption)
    ReadOnly Property RangeYticksOption() As ScalingTickOption
    Sub SetRangeXtextAlign(value As ContentAlignment)
    ReadOnly Property RangeXtextAlign() As ContentAlignment
    Sub SetRangeYtextAlign(value As ContentAlignment)
    ReadOnly Property RangeYtextAlign() As ContentAlignment

    ''' <summary>
    ''' Only back colors have setters; the fore colors are read-only with no setter in this
    ''' contract.
    ''' </summary>
    Sub SetRangeYbackColor(value As Color)
    ReadOnly Property RangeYforeColor() As Color
    ReadOnly Property RangeXforeColor() As Color
    ReadOnly Property RangeYbackColor() As Color
    Sub SetRangeXbackColor(value As Color)
    ReadOnly Property RangeXbackColor() As Color

    ReadOnly Property RangeXdata() As ScalingData
    Sub SetRangeXdata(value As ScalingData)
    Sub SetRangeYdata(value As ScalingData)
    ReadOnly Property RangeYdata() As ScalingData
    ''' <summary>
    ''' Takes range data from an ICarSystem, an alternative source to the two ScalingData setters.
    ''' </summary>
    Sub CopyRangeDataFromCarSystemImpl(carSystemImpl As ICarSystem)

    Sub SetRangeXstartDate(value As Date)
    ReadOnly Property RangeXstartDate() As Date
    Sub SetRangeYstartDate(value As Date)
    ReadOnly Property RangeYstartDate() As Date

    'Draw Range
    Function GetRangeXticksRectArray() As Rectangle()
    ''' <summary>
    ''' grids gives positions as Double values; the next overload also takes a ScalingTickOption.
    ''' </summary>
    Function GetRangeXticksRectArray(grids As Double()) As Rectangle()
    Function GetRangeXticksRectArray(grids() As Double, tickOption As ScalingTickOption) As Rectangle()
    Function GetRangeYticksRectArray() As Rectangle()
    Function GetRangeYticksRectArray(grids() As Double) As Rectangle()
    Function GetRangeYticksRectArray(grids() As Double, tickOption As ScalingTickOption) As Rectangle()


    ''' <summary>
    ''' Five DrawRangeXscaling overloads add, in turn, fore color, alignment, back color and grid
    ''' positions; the Y set mirrors them exactly.
    ''' </summary>
    Sub DrawRangeXscaling()
    Sub DrawRangeXscaling(foreColor As Color)
    Sub DrawRangeXscaling(foreColor As Color, textAlign As ContentAlignment)
    Sub DrawRangeXscaling(foreColor As Color, backColor As Color, textAlign As ContentAlignment)
    Sub DrawRangeXscaling(grids As Double(), foreColor As Color, backColor As Color, textAlign As ContentAlignment)
    Sub DrawRangeYscaling()
    Sub DrawRangeYscaling(foreColor As Color)
    Sub DrawRangeYscaling(foreColor As Color, textAlign As ContentAlignment)
    Sub DrawRangeYscaling(foreColor As Color, backColor As Color, textAlign As ContentAlignment)
    Sub DrawRangeYscaling(grids As Double(), foreColor As Color, backColor As Color, textAlign As ContentAlignment)

    ''' <summary>
    ''' Tick drawing always needs a color; the tick option and grid positions appear only in the
    ''' longer overloads.
    ''' </summary>
    Sub DrawRangeXticks(color As Color)
    Sub DrawRangeXticks(color As Color, tickOption As ScalingTickOption)
    Sub DrawRangeXticks(grids As Double(), color As Color, tickOption As ScalingTickOption)
    Sub DrawRangeYticks(color As Color)
    Sub DrawRangeYticks(color As Color, tickOption As ScalingTickOption)
    Sub DrawRangeYticks(grids As Double(), color As Color, tickOption As ScalingTickOption)


    'Getters
    Function GetRangeXlabelsRectArray() As Rectangle()
    ''' <summary>
    ''' Label rectangle arrays take grid positions plus a text template string, or no arguments at
    ''' all.
    ''' </summary>
    Function GetRangeXlabelsRectArray(grids As Double(), textTemplate As String) As Rectangle()
    Function GetRangeYlabelsRectArray(grids As Double(), textTemplate As String) As Rectangle()
    Function GetRangeYlabelsRectArray() As Rectangle()

    ''' <summary>
    ''' Single label rectangles per axis, separate from the per-grid label arrays above.
    ''' </summary>
    Function GetRangeXlabelRect() As Rectangle
    Function GetRangeYlabelRect() As Rectangle
    Function GetRangeXlabelSize(minimumSize As Size) As Size
    Function GetRangeYlabelSize(minimumSize As Size) As Size

  End Interface

End Namespace
