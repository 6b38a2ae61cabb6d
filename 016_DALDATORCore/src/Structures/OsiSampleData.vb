' Holds one read-only sample made of an index, a numeric time, a date and a value, plus a flag
' that depends on which public constructor was used. All constructors route through one private
' helper. A shared Empty instance marks the absence of a sample through its index of -1.
Imports DALDATOR.Core.Enums

Namespace Structures
<System.Diagnostics.DebuggerNonUserCode()> _
Public Structure OsiSampleData

    ''' <summary>
    ''' Index and time are -1, the date is Date.MinValue and the value is 0, so SamplePresented is
    ''' False for it.
    ''' </summary>
    Public Shared ReadOnly Empty As New OsiSampleData(-1)

    Public Sub New(ByVal sampleIndex As Integer, ByVal sampleTime As Double, ByVal sampleValue As Single)
        ' Passing Nothing leaves the date at its default, the same as Date.MinValue, and marks the
        ' sample as counted.
        Call ctr(sampleIndex, sampleTime, Nothing, True, sampleValue)
    End Sub

    Public Sub New(ByVal sampleIndex As Integer, ByVal sampleTime As Double, ByVal sampleDate As Date, ByVal sampleValue As Single)
        Call ctr(sampleIndex, sampleTime, sampleDate, False, sampleValue)
    End Sub

    Private Sub New(ByVal empty As Integer)
        Call ctr(empty, empty, Date.MinValue, False, Nothing)
    End Sub
    ''' <summary>
    ''' Every constructor calls this, so the five fields are assigned in one place.
    ''' </summary>
    Private Sub ctr(ByVal sampleIndex As Integer, ByVal sampleTime As Double, ByVal sampleDate As Date, ByVal sampleCounted As Boolean, ByVal sampleValue As Single)
        _sampleIndex = sampleIndex
        _sampleTime = sampleTime
        _sampleDate = sampleDate
        _rangeXcounted = sampleCounted
        _sampleValue = sampleValue
    End Sub

    Private _sampleIndex As Integer
    Private _sampleTime As Double
    Private _rangeXcounted As Boolean
    Private _sampleDate As Date
    Private _sampleValue As Single

    Public ReadOnly Property SampleDate() As Date
        Get
            Return _sampleDate
        End Get
    End Property
    Public ReadOnly Property sampleTime() As Double
        Get
            Return _sampleTime
        End Get
    End Property
    Public ReadOnly Property RangeXcounted() As Boolean
        Get
            Return _rangeXcounted
        End Get
    End Property
    Public ReadOnly Property SampleValue() As Single
        Get
            Return _sampleValue
        End Get
    End Property
    Public ReadOnly Property SampleIndex() As Integer
        Get
            Return _sampleIndex
        End Get
    End Property
    Public ReadOnly Property SamplePresented() As Boolean
        Get
            ' Only positive indices count as present, so both Empty and an index of 0 report
            ' False.
            Return SampleIndex > 0
        End Get
    End Property

    Public Shared Operator =(ByVal obj1 As OsiSampleData, ByVal obj2 As OsiSampleData) As Boolean
        ' RangeXcounted is not compared, so a counted and an uncounted sample with the same four
        ' values are equal.
        Return obj1.SampleIndex = obj2.SampleIndex AndAlso _
                obj1.SampleDate = obj2.SampleDate AndAlso _
                obj1.sampleTime = obj2.sampleTime AndAlso _
                obj1.SampleValue = obj2.SampleValue
    End Operator
    Public Shared Operator <>(ByVal obj1 As OsiSampleData, ByVal obj2 As OsiSampleData) As Boolean
        Return Not obj1 = obj2
    End Operator

End Structure
End Namespace
