' Holds one recorded sample: a temperature, a day offset, a measuring time in milliseconds and an
' emissivity code, all fixed at construction. MeasuringTimeToSamplingDate turns the day offset and
' measuring time into an absolute timestamp against a start date, and EmissivityText formats the
' emissivity code for display.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports DALDATOR.Core.Helper

Namespace Classes
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class i12SampleData

#Region "declarations"
        Friend _Temperature As Single
        Friend _RelativeDate As Short
        Friend _MeasuringTime As Integer
        Friend _Emissivity As Short
#End Region

#Region "constructors"

        '''<summary>
        ''' Initializes a new instance of the i12SampleData class.
        '''</summary>
        '''<param name="temperature">The temperature value.</param>
        '''<param name="relativeDate">The relative date (in seconds).</param>
        '''<param name="measuringTime">The MeasuringTime (in milliSeconds).</param>
        '''<param name="emissivity">The emissivity vslue.</param>
        Public Sub New(ByVal temperature As Single, ByVal relativeDate As Integer, _
                       ByVal measuringTime As Integer, ByVal emissivity As Short)
            _Temperature = temperature
            ' The value is stored as Short, so a relativeDate outside -32768 to 32767 raises
            ' OverflowException unless integer overflow checks are turned off.
            _RelativeDate = CShort(relativeDate)
            _MeasuringTime = measuringTime
            _Emissivity = emissivity
        End Sub

#End Region

#Region "methods"
        Public Overrides Function ToString() As String
            Return String.Format("{0} @{1}", Temperature.ToString("0.00"), MeasuringTime)
        End Function
#End Region

#Region "properties"
        '''<summary>
        ''' Gets the temperature.
        '''</summary>
        Public ReadOnly Property Temperature() As Single
            Get
                Return _Temperature
            End Get
        End Property

        '''<summary>
        ''' Gets the relative date as integer.
        '''</summary>
        Public ReadOnly Property RelativeDate() As Integer
            Get
                Return _RelativeDate
            End Get
        End Property

        Public Function MeasuringTimeToSamplingDate(ByVal startDate As DateTime) As DateTime
            Dim samplingDate As DateTime = startDate

            ' The start date's time of day in milliseconds; e.g. 10:00:00.000 gives 36,000,000.
            Dim millisecondsOfStartDate As Integer = _
            ((startDate.Hour * 60 * 60) + (startDate.Minute * 60) + (startDate.Second) _
            ) * 1000 + (startDate.Millisecond)
            ' The result is the start date's midnight plus RelativeDate days plus MeasuringTime
            ' milliseconds; e.g. with that start, RelativeDate 1 and MeasuringTime 36,005,000 give
            ' the next day at 10:00:05.
            Dim millisecondsOfSample As Integer = Me.MeasuringTime - millisecondsOfStartDate

            samplingDate = samplingDate.AddDays(Me.RelativeDate)
            samplingDate = samplingDate.AddMilliseconds(millisecondsOfSample)

            Return samplingDate
        End Function

        '''<summary>
        ''' Gets the measuringTime.
        '''</summary>
        Public ReadOnly Property MeasuringTime() As Integer
            Get
                Return _MeasuringTime
            End Get
        End Property

        '''<summary>
        ''' Gets the emissivity.
        '''</summary>
        Public ReadOnly Property Emissivity() As Short
            Get
                Return _Emissivity
            End Get
        End Property

        Public ReadOnly Property EmissivityText() As String
            Get
                ' Values above 2000 show as (value - 2000)/1000 with a (K) suffix, -1 and -2 get
                ' fixed texts, and other values show as value/1000 with three decimals; e.g. 950
                ' gives 0.950 and 2950 gives 0.950 (K).
                Return Pyrometry.Basics.FromEmissivityToText(_Emissivity)
            End Get
        End Property
#End Region

    End Class
End Namespace
