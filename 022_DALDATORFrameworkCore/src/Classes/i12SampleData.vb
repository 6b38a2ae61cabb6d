' Holds one i12 sample: a temperature, a day offset, a measuring time and an emissivity code.
' Helpers turn the time into a calendar date and the code into display text.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Converters

Namespace Classes
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class i12SampleData

    Public Sub New(ByVal temperature As Single, _
                   ByVal relativeDate As Integer, _
                   ByVal measuringTime As Integer, _
                   ByVal emissivity As Int16)
        _Temperature = temperature
        ' Narrowed to Short here, though it is accepted and returned as Integer.
        _RelativeDate = CShort(relativeDate)
        _MeasuringTime = measuringTime
        _Emissivity = emissivity
    End Sub


    ''' <summary>
    ''' This is also what DebuggerDisplay shows: the temperature to two decimals, then the raw
    ''' measuring time.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0} @{1}", Temperature.ToString("0.00"), MeasuringTime)
    End Function

    Friend _Temperature As Single
    Public ReadOnly Property Temperature As Single
        Get
            Return _Temperature
        End Get
    End Property
    Friend _RelativeDate As Short
    Public ReadOnly Property RelativeDate As Integer
        Get
            Return _RelativeDate
        End Get
    End Property


    ''' <summary>
    ''' returns the date when this MeasuringTime was recorded
    ''' </summary>
    ''' <param name="startDate">the start-date of this measurement</param>
    Public Function MeasuringTimeToSamplingDate(ByVal startDate As Date) As Date
        ' The result is startDate's date at midnight, plus RelativeDate days, plus MeasuringTime
        ' milliseconds, because subtracting the start's time of day here cancels the time carried
        ' by startDate. Example: start 23:59:59, RelativeDate 1, MeasuringTime 1000 gives 00:00:01
        ' the next day.
        Dim samplingDate As Date = startDate
        Dim ms As Integer = (startDate.Hour * 60 * 60 + startDate.Minute * 60 + startDate.Second) * 1000 + startDate.Millisecond
        ms = MeasuringTime - ms
        samplingDate = samplingDate.AddDays(RelativeDate)
        samplingDate = samplingDate.AddMilliseconds(ms)
        Return samplingDate
    End Function
    Friend _MeasuringTime As Integer
    Public ReadOnly Property MeasuringTime As Integer
        Get
            Return _MeasuringTime
        End Get
    End Property

    Friend _Emissivity As Int16
    Public ReadOnly Property Emissivity As Int16
        Get
            Return _Emissivity
        End Get
    End Property

    ''' <summary>
    ''' returns the emissivity as it is usually configured, e.g. 0.700 for 70%
    ''' </summary>
    Public ReadOnly Property EmissivityText As String
        Get
            ' Codes above 2000 show as (code - 2000)/1000 with " (K)", so 2700 gives "0.700 (K)".
            ' The codes -1 and -2 give fixed texts. Every other code, 2000 included, shows as
            ' code/1000, so 700 gives "0.700". "/" is floating division here, and Format uses the
            ' current culture's decimal separator.
            If Emissivity > 2000 Then
                Return Format((Emissivity - 2000) / 1000, "0.000") + " (K)"
            ElseIf Emissivity = -1 Then
                Return 100.ToString("0.0") + "(E) / " + 1.ToString("0.000") + "(K)"
            ElseIf Emissivity = -2 Then
                Return "--"
            Else
                Return Format(Emissivity / 1000, "0.000")
            End If

        End Get
    End Property
End Class
End Namespace
