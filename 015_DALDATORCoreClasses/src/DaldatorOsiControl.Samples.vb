' Feeds incoming samples into the channels and keeps the X range of live plots up to date. Single
' samples go to one channel by index, and arrays map element i to channel i. The fixed path writes
' the sample as it is, while the spread path first shifts each channel's X spread so the newest
' samples stay in view. Both paths require the control to be open and notify the pause state when
' a pause is active.
Option Explicit On
Option Strict On

Imports System
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures


Partial Public Class DaldatorOsiControl : Inherits DaldatorZoomControl

#Region "Samples"

    Public ReadOnly Property SampleRate As Double Implements INTERFACEs.IOsiControl.SampleRate
        Get
            ' Returns on the first channel found, so the rate is the first channel's. With no
            ' channels it is 0.
            For Each ch As IOsiChannel In OsiChannels(UniqueState.All)
                Return ch.SampleRate
            Next
            Return Nothing
        End Get
    End Property

    Public Overridable Sub SetSample(channelIndex As Integer, sampleDate As DateTime, sampleValue As Single) Implements INTERFACEs.IOsiControl.SetSample
        If Not IsOpen Then Throw New ExOsiClosedException
        _spreadSampleCalled = False
        OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)
        ' The pause state gets the channel index plus one, not the zero-based index.
        If _pause IsNot Nothing Then setStatePause(channelIndex + 1, sampleDate)
    End Sub

    Public Overridable Sub SetSamples(sampleArray As OsiDateSample()) Implements INTERFACEs.IOsiControl.SetSamples
        handelnewSamples(sampleArray, OsiSamplingMode.Fix)
    End Sub


    Public Overridable Sub SpreadSamples(sampleArray As OsiDateSample()) Implements INTERFACEs.IOsiControl.SpreadSamples
        handelnewSamples(sampleArray, OsiSamplingMode.Spread)
    End Sub

    Private Sub handelnewSamples(sampleArray As OsiDateSample(), ByVal samplingMode As OsiSamplingMode)

        If sampleArray Is Nothing Then Throw New ExNullParamException("sampleArray")
        ' The array must have exactly one entry per channel, because position i is written to
        ' channel i.
        If sampleArray.Length <> OsiChannelCount Then Throw New ArgumentException("Samples lenght must be similar to channels length. Reasone: correct index is required.")


        Dim sample As OsiDateSample, zeroSample As New OsiDateSample

        For i As Integer = 0 To sampleArray.Length - 1

            'get sample
            sample = sampleArray(i)

            'shiftsample for velocity
            If sample = zeroSample Then
                'its only a velocity start OR advance count but velocity was off from beginning
                If sample.Date.Ticks = Nothing Then
                    OsiChannel(i).ShiftSamples()
                ElseIf Single.IsNaN(sample.Value) Then
                    OsiChannel(i).ShiftSamples(sample.Date)

                End If
            Else
                Select Case samplingMode

                    Case OsiSamplingMode.Fix
                        SetSample(i, sample.Date, sample.Value)

                    Case OsiSamplingMode.Spread
                        SpreadSample(i, sample.Date, sample.Value)

                    Case Else
                        Continue For
                End Select
            End If
        Next ' for each sample
    End Sub


    ''' <summary>determines the state whether RangeXSpread was called</summary>
    Private _spreadSampleCalled As Boolean


    Public Overridable Sub SpreadSample(channelIndex As Integer, sampleDate As DateTime, sampleValue As Single) Implements INTERFACEs.IOsiControl.SpreadSample
        If Not IsOpen Then Throw New ExOsiClosedException
        ' Marks that the spread path was used last; SetSample resets the flag to False.
        _spreadSampleCalled = True

        ' The X spread is recomputed before the sample is stored, so the new point lands inside
        ' the moved range.
        spreadRangeX()
        OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)
        If _pause IsNot Nothing Then setStatePause(channelIndex + 1, sampleDate)
    End Sub

    ''' <summary>moves the rangeX to the right side to leave space for last samples</summary>
    Private Sub spreadRangeX()
        ' walcotts is computed for each channel from its own X range and start date. Example:
        ' possibleDiff 5000 and 3990 ms elapsed give piow 4000 and walcotts 1000, so the spread
        ' becomes (0, -1000). With 6000 ms elapsed walcotts is negative and becomes 0.
        Dim interruptedChannel_index As Integer = 0
        Dim possibleRangeXTotal As Double
        Dim possibleDiff As Double
        Dim walcotts As Double
        Dim rFrangeXspread As RangeF
        Dim piow As Double


        Dim usebase As Boolean = Me.RangeXcounted
        For Each channel As IOsiChannel In OsiChannels

            If channel Is OsiChannel(interruptedChannel_index) Then
                rFrangeXspread = channel.RangeXspread
                possibleRangeXTotal = rFrangeXspread.Max
                ' possibleDiff is the Diff of the channel's X range combined with a range that has
                ' its spread maximum negated.
                possibleDiff = (channel.RangeX + New RangeF(0, possibleRangeXTotal * -1)).Diff

                If usebase Then
                    ' With a counted X range the base start date is used, otherwise the normal
                    ' start date; 10 ms is added to the elapsed time in both cases.
                    piow = (System.DateTime.Now - channel.RangeXstartDatebase).TotalMilliseconds() + 10
                Else
                    piow = (DateTime.Now - channel.RangeXstartDate).TotalMilliseconds + 10
                End If

                walcotts = possibleDiff - piow
            End If


            'preset spreadDiff to 0
            If walcotts > 0 Then
                walcotts = walcotts
            Else
                ' Nothing assigned to a Double gives 0, so the spread never becomes positive.
                walcotts = Nothing
            End If

            channel.SetRangeXspread(New RangeF(0, walcotts * -1))
            interruptedChannel_index += 1

        Next


    End Sub


#End Region
End Class
