' Smooths a stream of Double samples with a weighted moving average whose weight table is chosen
' by the FilterOrdnung value. SetOrdnung picks the weights and sizes the ring buffer to match. It
' also flags the filter so that the next GetAvg first fills every slot with that sample. GetAvg
' writes each sample at _pointer and sums weight times sample, newest first. Clear refills the
' buffer and rewinds the pointer, and Dispose drops both arrays.
Imports DALDATOR.Core.Enums
Imports System.ComponentModel
Namespace Classes
<Diagnostics.DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class DALDATORFilterClass
    Implements INTERFACEs.IFilter

    ''' <summary>
    ''' Weights for the current order; their count sets the window size, and SetOrdnung resizes
    ''' _inputArray to the same length.
    ''' </summary>
    Private _factorsArray() As Double
    Private _inputArray() As Double
    ''' <summary>
    ''' Next slot of _inputArray to write; right after a write it points at the oldest sample.
    ''' </summary>
    Private _pointer As Integer
    Private _filterOrdnung As FilterOrdnung
    ''' <summary>
    ''' Set by SetOrdnung so that the next GetAvg seeds the whole buffer with its sample; that
    ''' GetAvg clears it again.
    ''' </summary>
    Private _setOrdnungCalled As Boolean

    Sub New(ByVal vFilterOrdnung As FilterOrdnung)
        SetOrdnung(vFilterOrdnung)
    End Sub

    Private _isDisposed As Boolean
    <DebuggerNonUserCode()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If _isDisposed Then Return
        If disposing Then
            _factorsArray = Nothing
            _inputArray = Nothing
        End If
        _isDisposed = True
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub SetOrdnung(ByVal value As FilterOrdnung) Implements INTERFACEs.IFilter.SetOrdnung
        ' Same order with weights already built: nothing changes, so the buffer and pointer keep
        ' their history.
        If _filterOrdnung = value AndAlso _factorsArray IsNot Nothing Then Return
Start:
        _filterOrdnung = value
        Select Case _filterOrdnung
            Case FilterOrdnung.None
                _factorsArray = New Double() {1}
            Case FilterOrdnung.Filter01nd
                _factorsArray = New Double() {0.5, 0.5}
            Case FilterOrdnung.Filter02nd
                _factorsArray = New Double() {0.3, 0.4, 0.3}
            Case FilterOrdnung.Filter03nd
                _factorsArray = New Double() {0.2, 0.3, 0.3, 0.2}
            Case FilterOrdnung.Filter04nd
                _factorsArray = New Double() {0.1, 0.25, 0.3, 0.25, 0.1}
            Case FilterOrdnung.Filter11Stnrd
                _factorsArray = New Double() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
            Case FilterOrdnung.Filter05nd
                _factorsArray = New Double() {0.0288, 0.1431, 0.3282, 0.3282, 0.1431, 0.0288}
            Case FilterOrdnung.Filter10nd
                _factorsArray = New Double() {0.0145, 0.0306, 0.0725, 0.1245, 0.1665, 0.1826, 0.1665, 0.1245, 0.0725, 0.0306, 0.0145}
            Case FilterOrdnung.Filter15nd
                _factorsArray = New Double() {0.0097, 0.0146, 0.0283, 0.0486, 0.0719, 0.0942, 0.1116, 0.1212, 0.1212, 0.1116, 0.0942, 0.0719, 0.0486, 0.0283, 0.0146, 0.0097}
            Case FilterOrdnung.Filter20nd
                _factorsArray = New Double() {0.0073, 0.0093, 0.0153, 0.0246, 0.0365, 0.0496, 0.0627, 0.0746, 0.084, 0.0901, 0.0922, 0.0901, 0.084, 0.0746, 0.0627, 0.0496, 0.0365, 0.0246, 0.0153, 0.0093, 0.0073}
            Case FilterOrdnung.Filter25nd
                _factorsArray = New Double() {0.0058, 0.0068, 0.0099, 0.0149, 0.0214, 0.0292, 0.0375, 0.0461, 0.0542, 0.0615, 0.0674, 0.0715, 0.0737, 0.0737, 0.0715, 0.0674, 0.0615, 0.054, 0.0461, 0.0375, 0.0292, 0.0214, 0.0149, 0.0099, 0.0068, 0.0058}
            Case FilterOrdnung.Filter30nd
                _factorsArray = New Double() {0.0055, 0.0074, 0.0103, 0.0143, 0.019, 0.0244, 0.0302, 0.0361, 0.0419, 0.0473, 0.0521, 0.056, 0.059, 0.0608, 0.0614, 0.0608, 0.059, 0.056, 0.0521, 0.0473, 0.0419, 0.0361, 0.0302, 0.0244, 0.019, 0.0143, 0.0103, 0.0074, 0.0055, 0.0049}
            Case Else
                ' Any order without a table here falls back to Filter11Stnrd, and the Select runs
                ' again with that value.
                value = FilterOrdnung.Filter11Stnrd
                GoTo Start
        End Select
        _setOrdnungCalled = True
        ' Array.Resize creates the array when it is Nothing and otherwise keeps the leading
        ' values; the pointer is not reset here because the next GetAvg calls Clear first.
        System.Array.Resize(Of Double)(_inputArray, _factorsArray.Length)
    End Sub
    Public Function GetAvg(ByVal value As Double) As Double Implements INTERFACEs.IFilter.GetAvg
        ' Seeding every slot with the first sample makes the first result that sample times the
        ' weight sum, instead of a ramp up from zero.
        If _setOrdnungCalled Then
            _setOrdnungCalled = False
            Me.Clear(value)
        End If
        _inputArray(_pointer) = value
        _pointer += 1
        ' Example with Filter01nd {0.5, 0.5}: GetAvg(4) seeds {4,4}, writes slot 0, pointer
        ' becomes 1, result 2+2 = 4; GetAvg(6) writes slot 1, pointer wraps to 0, result 0.5*6 +
        ' 0.5*4 = 5.
        If _pointer >= _inputArray.Length Then _pointer = 0
        Dim temp As Double = 0
        For i As Integer = 0 To _factorsArray.Length - 1
            ' Weights go with samples by age: weight 0 with the newest sample.
            temp += _factorsArray(i) * _inputArray((_pointer - 1 - i + _inputArray.Length) Mod _inputArray.Length)
        Next

        Select Case _filterOrdnung
            Case FilterOrdnung.Filter11Stnrd
                ' Its weights are all 1, so dividing by the window length turns the sum into a
                ' plain mean.
                Return temp / _inputArray.Length
            Case Else
                Return temp
        End Select
    End Function

    Public Sub Clear() Implements INTERFACEs.IFilter.Clear
        Me.Clear(0)
    End Sub
    Public Sub Clear(ByVal value As Double) Implements INTERFACEs.IFilter.Clear
        ' Does nothing when either array is missing, as after Dispose, or when the lengths differ;
        ' the pointer then keeps its value.
        If _factorsArray Is Nothing Then Return
        If _inputArray Is Nothing Then Return
        If _inputArray.Length <> _factorsArray.Length Then Return
        For i As Integer = 0 To _factorsArray.Length - 1
            _inputArray(i) = value
        Next
        _pointer = 0
    End Sub
    Public ReadOnly Property Ordnung() As FilterOrdnung Implements INTERFACEs.IFilter.Ordnung
        Get
            Return _filterOrdnung
        End Get
    End Property
End Class
End Namespace
