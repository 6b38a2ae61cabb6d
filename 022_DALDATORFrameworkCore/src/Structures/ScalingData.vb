' Holds one set of scaling and presentation settings in public mutable fields: a shift, full and
' zoomed RangeF ranges, a unit, grid count and step, colors, a start date, a reversal flag, an
' alignment, a tick option, caption text, a range display format and a counted flag. The
' constructor fills every field, and the operators compare the settings field by field.
Namespace Structures
<System.Diagnostics.DebuggerNonUserCode()> _
Public Structure ScalingData

    ''' <summary>
    ''' The parameters run text, rangeXdisplayFormat, counted, which differs from the field
    ''' declaration order, so positional callers must follow the parameter list.
    ''' </summary>
    Public Sub New(ByVal shift As Double, ByVal range As RangeF, ByVal rangeZoom As RangeF, ByVal unit As String, ByVal gridCount As Integer, ByVal gridUserStep As Double, ByVal foreColor As Color, ByVal backColor As Color, ByVal startDate As Date, ByVal reversed As Boolean, ByVal textAlign As ContentAlignment, ByVal ticksOption As DALDATOR.Framework.Core.Enums.ScalingTickOption, ByVal text As String, ByVal rangeXdisplayFormat As String, ByVal counted As Boolean)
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
    Public TextAlign As ContentAlignment
    Public TicksOption As DALDATOR.Framework.Core.Enums.ScalingTickOption
    Public Text As String
    Public Counted As Boolean
    Public RangeXdisplayFormat As String

    Public Shared Operator =(ByVal obj1 As ScalingData, ByVal obj2 As ScalingData) As Boolean
        ' Text is the only field left out, so settings that differ only in caption compare equal.
        ' Color equality also compares names, so a named color and the same ARGB value are
        ' unequal.
        Return obj1.Shift = obj2.Shift AndAlso _
                obj1.Range = obj2.Range AndAlso _
                obj1.RangeZoom = obj2.RangeZoom AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.GridCount = obj2.GridCount AndAlso _
                obj1.GridUserStep = obj2.GridUserStep AndAlso _
                obj1.ForeColor = obj2.ForeColor AndAlso _
                obj1.BackColor = obj2.BackColor AndAlso _
                obj1.StartDate = obj2.StartDate AndAlso _
                obj1.Reversed = obj2.Reversed AndAlso _
                obj1.TextAlign = obj2.TextAlign AndAlso _
                obj1.TicksOption = obj2.TicksOption AndAlso _
                obj1.Counted = obj2.Counted AndAlso _
                obj1.RangeXdisplayFormat = obj2.RangeXdisplayFormat

    End Operator

    Public Shared Operator <>(ByVal obj1 As ScalingData, ByVal obj2 As ScalingData) As Boolean
        Return Not obj1 = obj2
    End Operator


End Structure
End Namespace
