Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    ''' <summary>
    ''' FIR Filter to calculate average values
    ''' </summary>
    ''' <remarks>Use the SetOrdnung function to change the Filter order.</remarks>
    <DebuggerDisplay("{ToString}")>
    <Global.System.ComponentModel.TypeConverterAttribute(GetType(Global.System.ComponentModel.ExpandableObjectConverter))>
    Public Class DALDATORFilterClass
        Implements IFilter

        ''' <summary>
        ''' Weights for the current order. Weight k multiplies the sample written k calls
        ''' before the newest one.
        ''' </summary>
        Private _factorsArray() As Double
        ''' <summary>
        ''' Ring buffer of recent samples. SetOrdnung resizes it to the same length as
        ''' _factorsArray.
        ''' </summary>
        Private _inputArray() As Double
        ''' <summary>
        ''' Next slot to write in _inputArray. It wraps back to 0 at the end of the buffer.
        ''' </summary>
        Private _pointer As Integer
        Private _filterOrdnung As FilterOrdnung
        Private _setOrdnungCalled As Boolean 'set this true if SetOrdnung was used and is reset to false on the next GetAvg call

        'Implementation of Standard IDisposable
#Region "Standard IDisposable Implementation DoNot change"

        Public Sub New(vFilterOrdnung As FilterOrdnung)
            SetOrdnung(vFilterOrdnung)
        End Sub
        Public ReadOnly Property IsDisposed As Boolean Implements IFilter.IsDisposed

        ''' <summary>
        ''' IsDisposed is set even when disposing is False. Only the arrays are released here.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.IsDisposed Then
                If disposing Then
                    'NOTE(S):
                    '1. Free other state (managed objects)
                    '2. Set large fields to null.
                    _factorsArray = Nothing
                    _inputArray = Nothing
                End If
            End If
            Me._IsDisposed = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        Public Sub SetOrdnung(value As FilterOrdnung) Implements IFilter.SetOrdnung
            ' Selecting the current order again keeps the buffer, its history and the pointer as
            ' they are.
            If _filterOrdnung = value AndAlso _factorsArray IsNot Nothing Then Exit Sub
            Do
                _filterOrdnung = value
                Select Case _filterOrdnung
                    Case FilterOrdnung.None
                        'existiert nicht nur zu testzwecken
                        _factorsArray = New Double() {1.0# / 1}

                    Case FilterOrdnung.Filter01nd
                        'Ballfahrt Dauer 1,385 - Mittelwert 898°C
                        _factorsArray = New Double() {1.0# / 2, 1.0# / 2}

                    Case FilterOrdnung.Filter02nd
                        'Ballfahrt Dauer 1,814 - Mittelwert 883°C
                        _factorsArray = New Double() {0.3, 0.4, 0.3}

                    Case FilterOrdnung.Filter03nd
                        'Ballfahrt Dauer 2,058 - Mittelwert 882°C
                        _factorsArray = New Double() {0.2, 0.3, 0.3, 0.2}

                    Case FilterOrdnung.Filter04nd
                        'Ballfahrt Dauer 2,269 - Mittelwert 867°C
                        _factorsArray = New Double() {0.1, 0.25, 0.3, 0.25, 0.1}

                    Case FilterOrdnung.Filter05nd
                        'butterworth filter
                        _factorsArray = New Double() {0.0288, 0.1431, 0.3282, 0.3282, 0.1431, 0.0288}

                    Case FilterOrdnung.Filter10nd
                        'Ballfahrt Dauer 2,608 - Mittelwert 883,5°C
                        _factorsArray = New Double() {0.0145, 0.0306, 0.0725, 0.1245, 0.1665, 0.1826, 0.1665, 0.1245,
                        0.0725, 0.0306, 0.0145}

                    Case FilterOrdnung.Filter11Stnrd

                        'sorgt dafür dass Filterfaktoren standardmäßig 1.0 sind
                        _factorsArray = New Double() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}

                    Case FilterOrdnung.Filter15nd
                        'Ballfahrt Dauer 2,702 - Mittelwert 881°C
                        _factorsArray = New Double() {0.0097, 0.0146, 0.0283, 0.0486, 0.0719, 0.0942, 0.1116, 0.1212,
                        0.1212, 0.1116, 0.0942, 0.0719, 0.0486, 0.0283, 0.0146, 0.0097}

                    Case FilterOrdnung.Filter20nd
                        'Ballfahrt Dauer 2,830 - Mittelwert 878,7°C
                        _factorsArray = New Double() {0.0073, 0.0093, 0.0153, 0.0246, 0.0365, 0.0496, 0.0627, 0.0746,
                        0.084, 0.0901, 0.0922, 0.0901, 0.084, 0.0746, 0.0627, 0.0496, 0.0365, 0.0246, 0.0153, 0.0093,
                        0.0073}

                    Case FilterOrdnung.Filter25nd
                        'lowpass butterworth filter, order=26, cutoff=2.0Hz
                        _factorsArray = New Double() {0.0058, 0.0068, 0.0099, 0.0149, 0.0214, 0.0292, 0.0375, 0.0461,
                        0.0542, 0.0615, 0.0674, 0.0715, 0.0737, 0.0737, 0.0715, 0.0674, 0.0615, 0.054, 0.0461, 0.0375,
                        0.0292, 0.0214, 0.0149, 0.0099, 0.0068, 0.0058}

                    Case FilterOrdnung.Filter30nd
                        'lowpass butterworth filter, order=31, cutoff=2.0Hz
                        _factorsArray = New Double() {0.0055, 0.0074, 0.0103, 0.0143, 0.019, 0.0244, 0.0302, 0.0361,
                        0.0419, 0.0473, 0.0521, 0.056, 0.059, 0.0608, 0.0614, 0.0608, 0.059, 0.056, 0.0521, 0.0473,
                        0.0419, 0.0361, 0.0302, 0.0244, 0.019, 0.0143, 0.0103, 0.0074, 0.0055, 0.0049}

                    ' Any value not listed above falls back to Filter11Stnrd. The Select runs
                    ' again with that value.
                    Case Else
                        value = FilterOrdnung.Filter11Stnrd
                        Continue Do

                End Select
                Exit Do
            Loop
            ' This flag makes the next GetAvg fill the whole buffer with its first sample, so a
            ' new order does not start from zeros or old samples.
            _setOrdnungCalled = True
            ' Preserve keeps old samples up to the new length and pads with zeros when the buffer
            ' grows. The flag above overwrites them on the next GetAvg anyway.
            ReDim Preserve _inputArray(_factorsArray.Length - 1)

        End Sub

        'Function to update the filter with a new value and return the average
        Public Function GetAvg(value As Double) As Double Implements IFilter.GetAvg

            If _setOrdnungCalled Then
                _setOrdnungCalled = False
                Clear(value)
            End If

            ' Write the sample, then advance the pointer. For a 3-slot buffer the pointer goes 0,
            ' 1, 2, 0.
            _inputArray(_pointer) = value
            _pointer += 1
            If _pointer >= _inputArray.Length Then _pointer = 0

            Dim vAverage = 0.0#
            ' Weights are paired with samples by age: weight 0 goes with the newest sample.
            For x = 0 To _factorsArray.Length - 1
                vAverage += _factorsArray(x) * _inputArray((_pointer - 1 - x + _inputArray.Length) Mod _inputArray.Length)
            Next

            ' Filter11Stnrd uses weights of 1, so dividing by the count gives a plain mean: 12
            ' samples summing to 120 give 10. The other orders use weights meant to add up to 1,
            ' such as 0.3 + 0.4 + 0.3, so their weighted sum is returned as it is.
            Select Case _filterOrdnung
                Case FilterOrdnung.Filter11Stnrd
                    Return CDbl(vAverage / _inputArray.Length)
                Case Else
                    'should be sum is the divisor sum(n elemnts of factor) the denomitor sum(of factors=1) is omit
                    Return CDbl(vAverage)
            End Select
        End Function

        'clear the array with standard value 0
        Public Sub Clear() Implements IFilter.Clear
            Call Clear(0)
        End Sub

        'clear the array with value
        Public Sub Clear(value As Double) Implements IFilter.Clear
            ' Nothing happens before both arrays exist or while their lengths differ. The pointer
            ' is then also left unchanged.
            If _factorsArray Is Nothing Then Return
            If _inputArray Is Nothing Then Return
            If _inputArray.Length <> _factorsArray.Length Then Return
            For i = 0 To _factorsArray.Length - 1
                _inputArray(i) = value
            Next
            ' The buffer now holds one value throughout, so writing restarts at slot 0.
            _pointer = 0
        End Sub

        Public ReadOnly Property Ordnung As FilterOrdnung Implements IFilter.Ordnung
            Get
                Return Me._filterOrdnung
            End Get
        End Property

    End Class
End Namespace
