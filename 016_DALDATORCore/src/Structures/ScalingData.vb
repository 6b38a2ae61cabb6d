' A value type bundling one axis scale's settings: shift, ranges, unit, grid, colours, start date,
' orientation, text and display format. It has equality operators that compare the fields one by
' one.
Namespace Structures
<DebuggerNonUserCode()> _
Public Structure ScalingData

#Region "Fields"

    Public Shift As Double
    Public Range As RangeF
    Public RangeZoom As RangeF
    Public Unit As String
    Public GridCount As Integer
    Public GridUserStep As Double
    Public ForeColor As Color
    Public BackColor As Color
    Public StartDate As Date
    Public Reversed As Boolean
    Public TextAlign As System.Drawing.ContentAlignment
    Public TicksOption As Enums.ScalingTickOption
    Public Text As String
    Public Counted As Boolean
    Public RangeXdisplayFormat As String

#End Region

#Region "New"

    ''' <summary>
    ''' The parameter order differs from the field order: rangeXdisplayFormat comes before counted.
    ''' </summary>
    Sub New(shift As Double, range As RangeF, rangeZoom As RangeF, unit As String, gridCount As Integer, gridUserStep As Double, foreColor As Color, backColor As Color, startDate As Date, reversed As Boolean, textAlign As ContentAlignment, ticksOption As Enums.ScalingTickOption, text As String, rangeXdisplayFormat As String, counted As Boolean)
        Me.Shift = shift
        Me.Range = range
        Me.RangeZoom = rangeZoom
        Me.Unit = unit
        Me.GridCount = gridCount
        Me.GridUserStep = gridUserStep
        Me.ForeColor = foreColor
        Me.BackColor = backColor
        Me.StartDate = startDate
        Me.Reversed = reversed
        Me.TextAlign = textAlign
        Me.TicksOption = ticksOption
        Me.Text = text

        Me.Counted = counted
        Me.RangeXdisplayFormat = rangeXdisplayFormat
    End Sub

#End Region

#Region "Operators"

    ''' <summary>
    ''' Text is not compared, so two values that differ only in Text are equal. VB String = treats
    ''' Nothing and "" as equal for Unit and RangeXdisplayFormat, and a NaN in Shift or GridUserStep
    ''' makes a value unequal to itself.
    ''' </summary>
    Public Shared Operator =(obj1 As ScalingData, obj2 As ScalingData) As Boolean
        Return _
            obj1.Shift = obj2.Shift AndAlso
            obj1.Range = obj2.Range AndAlso
            obj1.RangeZoom = obj2.RangeZoom AndAlso
            obj1.Unit = obj2.Unit AndAlso
            obj1.GridCount = obj2.GridCount AndAlso
            obj1.GridUserStep = obj2.GridUserStep AndAlso
            obj1.ForeColor = obj2.ForeColor AndAlso
            obj1.BackColor = obj2.BackColor AndAlso
            obj1.StartDate = obj2.StartDate AndAlso
            obj1.Reversed = obj2.Reversed AndAlso
            obj1.TextAlign = obj2.TextAlign AndAlso
            obj1.TicksOption = obj2.TicksOption AndAlso
            obj1.Counted = obj2.Counted AndAlso
            obj1.RangeXdisplayFormat = obj2.RangeXdisplayFormat
    End Operator

    ''' <summary>
    ''' Defined as the negation of =, so it follows the same field rules.
    ''' </summary>
    Public Shared Operator <>(obj1 As ScalingData, obj2 As ScalingData) As Boolean
        Return Not (obj1 = obj2)
    End Operator

#End Region

End Structure
End Namespace
