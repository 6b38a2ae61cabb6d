' An integer span whose Min may lie above Max (a descending span), with arithmetic, clipping,
' containment and set-like operations, plus a converter that reads a span back from its own
' ToString text. Diff is signed, and CC, Contains, Intersect and Outersect branch on its sign to
' handle both orientations. The Critical and Exceeded checks compare against the named fields
' only. Instance methods that change Min and Max also return Me, a copy of the altered value, so
' calls chain; the operators build new values instead.
Imports System.ComponentModel

Namespace Structures
<TypeConverter(GetType(RangeConverter)), DebuggerNonUserCodeAttribute(), DebuggerDisplay("{ToString}")> _
Public Structure Range

    Public Max As Integer
    Public Min As Integer

    ''' <summary>
    ''' These are property wrappers around the public fields. TypeDescriptor lists properties, not
    ''' fields, so these are what the expandable converter shows.
    ''' </summary>
    Public Property myMin() As Integer
        Get
            Return Me.Min
        End Get
        Set(ByVal value As Integer)
            Me.Min = value
        End Set
    End Property
    Public Property myMax() As Integer
        Get
            Return Me.Max
        End Get
        Set(ByVal value As Integer)
            Me.Max = value
        End Set
    End Property

    Public ReadOnly Property RoundF() As RangeF
        Get
            Return New RangeF(Me.Min, Me.Max)
        End Get
    End Property

    ''' <summary>
    ''' Arguments are min then max, and no order is enforced, so New Range(10, 0) is a descending
    ''' span.
    ''' </summary>
    Public Sub New(ByVal min As Integer, ByVal max As Integer)
        Me.Max = max
        Me.Min = min
    End Sub
    Public Function Add(ByVal value As Integer) As Range
        Me.Max += value
        Me.Min += value
        Return Me
    End Function
    Public Function Add(ByVal range As Range) As Range
        Me.Max += range.Max
        Me.Min += range.Min
        Return Me
    End Function
    Public Function Subtract(ByVal value As Integer) As Range
        Me.Max -= value
        Me.Min -= value
        Return Me
    End Function
    Public Function Subtract(ByVal range As Range) As Range
        Me.Max -= range.Max
        Me.Min -= range.Min
        Return Me
    End Function

    ''' <summary>
    ''' On an ascending span this moves each end outward: Min=2, Max=8 with Spread(3) gives -1..11.
    ''' On a descending span the same call narrows it. Shrink does the opposite.
    ''' </summary>
    Public Function Spread(ByVal value As Integer) As Range
        Me.Max += value
        Me.Min -= value
        Return Me
    End Function
    Public Function Shrink(ByVal value As Integer) As Range
        Me.Max -= value
        Me.Min += value
        Return Me
    End Function
    Public Function Shift(ByVal value As Integer) As Range
        Me.Max += value  'shift 
        Me.Min += value  'shift
        Return Me
    End Function

    ''' <summary>
    ''' Inclusive at both named ends and blind to orientation. For Min=10, Max=0, any value
    ''' satisfies value&gt;=0 or value&lt;=10, so every value counts as critical.
    ''' </summary>
    Public Function Critical(ByVal value As Integer) As Boolean
        Return (value >= Me.Max OrElse value <= Me.Min)
    End Function
    ''' <summary>
    ''' Returns the smallest span covering both. Each side is turned ascending, the lower Min and
    ''' the higher Max are taken, and Me's own orientation is restored. Example: Min=5, Max=1 with
    ''' 3..8 gives 1..8, stored as Min=8, Max=1. Reversing range changes only the by-value copy.
    ''' </summary>
    Public Function Outersect(ByVal range As Range) As Range
        Dim desc As Boolean = (Me.Diff < 0)
        If desc Then Me.Reverse()
        If range.Diff < 0 Then range.Reverse()
        Dim minVal As Integer
        If Me.Min < range.Min Then
            minVal = Me.Min
        Else
            minVal = range.Min
        End If
        Dim maxVal As Integer
        If Me.Max > range.Max Then
            maxVal = Me.Max
        Else
            maxVal = range.Max
        End If
        If desc Then
            Me.Max = minVal
            Me.Min = maxVal
        Else
            Me.Min = minVal
            Me.Max = maxVal
        End If
        Return Me
    End Function
    Public Function Intersect(ByVal range As Range) As Range
        Dim desc As Boolean = (Me.Diff < 0)
        If desc Then Me.Reverse()
        If range.Diff < 0 Then range.Reverse()

        Dim maxVal As Integer = 0
        Dim minVal As Integer = 0

        ' The first two branches catch spans that do not overlap and leave the result at 0..0; for
        ' example, 1..3 with 5..8 gives Min=0, Max=0. Touching ends count as overlap: 1..4 with
        ' 4..7 gives 4..4.
        If Me.Min < range.Min AndAlso Me.Max < range.Min Then

            '                 Me.Min----Me.Max
            'range.Min---range.Max

        ElseIf Me.Min > range.Max AndAlso Me.Max > range.Max Then

            'Me.Min----Me.Max
            '                 range.Min---range.Max

        Else

            ' The overlap runs from the higher of the two Mins to the lower of the two Maxes; for
            ' example, 1..6 with 4..9 gives 4..6.
            If Me.Min > range.Min Then
                minVal = Me.Min
            Else
                minVal = range.Min
            End If

            If Me.Max < range.Max Then
                maxVal = Me.Max
            Else
                maxVal = range.Max
            End If

        End If

        If desc Then
            Me.Max = minVal
            Me.Min = maxVal
        Else
            Me.Min = minVal
            Me.Max = maxVal
        End If

        Return Me
    End Function
    ''' <summary>
    ''' Clamps according to orientation, and a zero-width span returns Min. For Min=10, Max=0, 15
    ''' becomes 10 and -3 becomes 0.
    ''' </summary>
    Public Function CC(ByVal value As Integer) As Integer 'value cropped to range
        Dim delta As Integer = Me.Diff
        If delta = 0 Then
            value = Me.Min
        ElseIf delta > 0 Then
            If value > Me.Max Then value = Me.Max : Return value
            If value < Me.Min Then value = Me.Min : Return value
        ElseIf delta < 0 Then
            If value > Me.Min Then value = Me.Min : Return value
            If value < Me.Max Then value = Me.Max : Return value
        End If
        Return value
    End Function
    Public Function Reverse() As Range 'min->max, max->min
        Dim val As Integer = Me.Max
        Me.Max = Me.Min
        Me.Min = val
        Return Me
    End Function

    ''' <summary>
    ''' These four compare with the named field only, whatever the orientation. The Critical checks
    ''' are inclusive and the Exceeded checks strict.
    ''' </summary>
    Public Function MaxCritical(ByVal value As Integer) As Boolean
        Return (value >= Me.Max)
    End Function
    Public Function MaxExceeded(ByVal value As Integer) As Boolean
        Return (value > Me.Max)
    End Function
    Public Function MinCritical(ByVal value As Integer) As Boolean
        Return (value <= Me.Min)
    End Function
    Public Function MinExceeded(ByVal value As Integer) As Boolean
        Return (value < Me.Min)
    End Function

    ''' <summary>
    ''' Signed width: a negative value marks a descending span and zero a single point. Other
    ''' methods branch on its sign.
    ''' </summary>
    Public Function Diff() As Integer
        Return Me.Max - Me.Min
    End Function
    Public Function Contains(ByVal value As Integer) As Boolean
        ' Inclusive on both ends. A zero-width span falls to the Else branch, which is true only
        ' for a value equal to that point.
        If Me.Diff > 0 Then
            Return (value >= Me.Min AndAlso value <= Me.Max)
        Else
            Return (value >= Me.Max AndAlso value <= Me.Min)
        End If
    End Function
    Public Function Contains(ByVal range As Range) As Boolean
        Return Me.Contains(range.Min, range.Max)
    End Function
    ''' <summary>
    ''' True only when min..max runs the same way as this span and lies inside it; a zero width on
    ''' either side gives False. For 0..10, (0,10) is true, while (3,3) and (5,2) are false. min may
    ''' not sit on Me.Max, nor max on Me.Min.
    ''' </summary>
    Public Function Contains(ByVal min As Integer, ByVal max As Integer) As Boolean
        If Me.Diff > 0 Then

            If Me.Max > Me.Min AndAlso max > min AndAlso _
                min >= Me.Min AndAlso min < Me.Max AndAlso _
                max > Me.Min AndAlso max <= Me.Max Then
                Return True
            Else
                Return False
            End If

        ElseIf Me.Diff < 0 Then

            If Me.Min > Me.Max AndAlso min > max AndAlso _
                min <= Me.Min AndAlso min > Me.Max AndAlso _
                max < Me.Min AndAlso max >= Me.Max Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Min={0}, Max={1}, diff={2}", Me.Min, Me.Max, Me.Diff)
    End Function

    Public Shared Operator +(ByVal range1 As Range, ByVal range2 As Range) As Range
        Return New Range(range1.Min + range2.Min, range1.Max + range2.Max)
    End Operator
    Public Shared Operator -(ByVal range1 As Range, ByVal range2 As Range) As Range
        Return New Range(range1.Min - range2.Min, range1.Max - range2.Max)
    End Operator

    ''' <summary>
    ''' CInt rounds to nearest with ties to even, so 0.5 * (1..3) gives CInt(0.5)=0 and CInt(1.5)=2,
    ''' which is 0..2.
    ''' </summary>
    Public Shared Operator *(ByVal value As Single, ByVal range As Range) As Range
        Return New Range(CInt(value * range.Min), CInt(value * range.Max))
    End Operator
    Public Shared Operator *(ByVal range As Range, ByVal value As Single) As Range
        Return New Range(CInt(value * range.Min), CInt(value * range.Max))
    End Operator
    Public Shared Operator *(ByVal value As Integer, ByVal range As Range) As Range
        Return New Range(CInt(value * range.Min), CInt(value * range.Max))
    End Operator
    Public Shared Operator *(ByVal range As Range, ByVal value As Integer) As Range
        Return New Range(CInt(value * range.Min), CInt(value * range.Max))
    End Operator

    ''' <summary>
    ''' Divides as floating point, then CInt rounds: (1..5)/2 gives 0..2 because 0.5 and 2.5 round
    ''' to even. A zero end in value/range gives an infinite or NaN result, and CInt then throws
    ''' OverflowException.
    ''' </summary>
    Public Shared Operator /(ByVal value As Integer, ByVal range As Range) As Range
        Return New Range(CInt(value / range.Min), CInt(value / range.Max))
    End Operator
    Public Shared Operator /(ByVal range As Range, ByVal value As Integer) As Range
        Return New Range(CInt(range.Min / value), CInt(range.Max / value))
    End Operator

    ''' <summary>
    ''' Compares the fields exactly, so 0..5 and 5..0 are not equal.
    ''' </summary>
    Public Shared Operator =(ByVal range1 As Range, ByVal range2 As Range) As Boolean
        Return (range1.Min = range2.Min AndAlso range1.Max = range2.Max)
    End Operator
    Public Shared Operator <>(ByVal range1 As Range, ByVal range2 As Range) As Boolean
        Return Not (range1 = range2)
    End Operator

End Structure

''' <summary>
''' Lets designers turn text into a Range. String input goes through ParseRange, a Range target
''' returns the value unchanged, and other cases fall back to ExpandableObjectConverter.
''' </summary>
Public Class RangeConverter
    Inherits ComponentModel.ExpandableObjectConverter
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(Range) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overrides Function ConvertTo(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(Integer) AndAlso TypeOf value Is Range Then
            Dim r As Range = DirectCast(value, Range)
            r.ToString()
        End If
        If destinationType Is GetType(Range) AndAlso TypeOf value Is Range Then Return value
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is Integer Then Return value
        If TypeOf value Is String Then Return ParseRange(DirectCast(value, String), culture)
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    ''' <summary>
    ''' Reads the text written by Range.ToString, e.g. "Min=1, Max=5, diff=4". The diff entry is ignored.
    ''' </summary>
    Private Shared Function ParseRange(ByVal text As String, ByVal culture As System.Globalization.CultureInfo) As Range
        ' The text is split on commas, and each piece needs exactly one '=' or FormatException is
        ' thrown. Unknown keys such as diff are skipped, a missing key stays 0, and a repeated key
        ' keeps its last value. A number with a group separator, like 1,000, breaks at the comma
        ' and fails.
        Dim r As New Range()
        For Each part As String In text.Split(","c)
            Dim kv() As String = part.Split("="c)
            If kv.Length <> 2 Then Throw New FormatException(text)
            Dim key As String = kv(0).Trim()
            If String.Equals(key, "Min", StringComparison.OrdinalIgnoreCase) Then
                r.Min = Integer.Parse(kv(1).Trim(), culture)
            ElseIf String.Equals(key, "Max", StringComparison.OrdinalIgnoreCase) Then
                r.Max = Integer.Parse(kv(1).Trim(), culture)
            End If
        Next
        Return r
    End Function
End Class
End Namespace
