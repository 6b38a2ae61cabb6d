' Holds one region-of-interest reading: a value, its average, unit, index, ranges and source
' locations, or a bad-data reason and message. Validity and badness are tracked apart. IsEmpty
' reads the valid flag, while IsBad, IsOVER, IsWAIT and IsLOW read the reason. A bad reading built
' from earlier data keeps that data and its validity, so it can be both bad and non-empty. The
' string methods show the bad message instead of a value whenever a reason other than None is set.
Imports System.ComponentModel

Namespace Structures
<Diagnostics.DebuggerNonUserCode(), _
     TypeConverter(GetType(ExpandableObjectConverter)), _
     Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure RoiValueData

    Private _vDataValid As Boolean
    Private _vBadRsn As DALDATOR.Core.Enums.RoiBadDataResone
    Private _vBadMsg As String

    Private _value As Integer
    Private _valueAvg As Integer
    Private _vRange As DALDATOR.Core.Structures.Range
    Private _ScalingRange As DALDATOR.Core.Structures.Range
    Private _vUnit As String
    Private _vIndex As Integer
    Private _vLocation As Point
    Private _vLocationArray As Point()

    ''' <summary>
    ''' Marks the reading invalid with the given reason. The value fields stay at their defaults and
    ''' LocationArray is Nothing.
    ''' </summary>
    Public Sub New(vBadRsn As DALDATOR.Core.Enums.RoiBadDataResone, vBadMsg As String)
        _vBadRsn = vBadRsn
        _vBadMsg = vBadMsg
        _vDataValid = False
    End Sub

    ''' <summary>
    ''' Keeps every value from vOldData but replaces the reason and message. Validity is copied from
    ''' the old reading, so bad data built on a valid reading still reports IsEmpty as False.
    ''' </summary>
    Public Sub New(vBadRsn As DALDATOR.Core.Enums.RoiBadDataResone, vBadMsg As String, vOldData As RoiValueData)
        _vBadRsn = vBadRsn
        _vBadMsg = vBadMsg
        _value = vOldData.value
        _valueAvg = vOldData.valueAvg
        _vRange = vOldData.Range
        _ScalingRange = vOldData.ScalingRange
        _vUnit = vOldData.Unit
        _vIndex = vOldData.Index
        _vLocation = vOldData.Location
        _vLocationArray = vOldData.LocationArray
        _vDataValid = Not vOldData.IsEmpty
    End Sub

    ''' <summary>
    ''' Single-location form: LocationArray ends up holding exactly this one point.
    ''' </summary>
    Public Sub New(value As Integer, valueAvg As Integer, vIndex As Integer, _
                   vLocation As Point, _
                   vRange As DALDATOR.Core.Structures.Range, _
                   vScalingRange As DALDATOR.Core.Structures.Range, _
                   vUnit As String)
        _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.None
        _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.None
        _vBadMsg = String.Empty
        _value = value
        _valueAvg = valueAvg
        _vRange = vRange
        _ScalingRange = vScalingRange
        _vUnit = vUnit
        _vIndex = vIndex
        _vLocation = vLocation
        ' Resizing the Nothing field allocates a new one-element array.
        System.Array.Resize(_vLocationArray, 1)
        _vLocationArray(0) = vLocation
        _vDataValid = True
    End Sub

    ''' <summary>
    ''' Location is taken from the first element, so the array needs at least one point. The array
    ''' itself is stored, not copied, so later edits to it show in LocationArray.
    ''' </summary>
    Public Sub New(value As Integer, valueAvg As Integer, vIndex As Integer, _
                  vLocationArray As Point(), _
                  vRange As DALDATOR.Core.Structures.Range, _
                  vScalingRange As DALDATOR.Core.Structures.Range, _
                  vUnit As String)
        _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.None
        _vBadMsg = String.Empty
        _value = value
        _valueAvg = valueAvg
        _vRange = vRange
        _ScalingRange = vScalingRange
        _vUnit = vUnit
        _vIndex = vIndex
        _vLocation = vLocationArray(0)
        _vLocationArray = vLocationArray
        _vDataValid = True
    End Sub

    Public ReadOnly Property value As Integer
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property valueAvg As Integer
        Get
            Return _valueAvg
        End Get
    End Property

    Public ReadOnly Property BadResone As DALDATOR.Core.Enums.RoiBadDataResone
        Get
            Return _vBadRsn
        End Get
    End Property

    Public ReadOnly Property BadMessage As String
        Get
            Return _vBadMsg
        End Get
    End Property

    Public ReadOnly Property Range As DALDATOR.Core.Structures.Range
        Get
            Return _vRange
        End Get
    End Property

    Public ReadOnly Property ScalingRange As DALDATOR.Core.Structures.Range
        Get
            Return _ScalingRange
        End Get
    End Property

    Public ReadOnly Property Unit As String
        Get
            Return _vUnit
        End Get
    End Property

    Public ReadOnly Property TempUnit As DALDATOR.Core.Enums.TempUnit
        Get
            ' Only a unit equal to the string returned for TempUnit.F maps to Fahrenheit. Any
            ' other unit, including Nothing, is reported as Celsius.
            Select Case _vUnit
                Case DALDATOR.Core.Classes.Pyrometry.Basics.GetUnitFromEnum(DALDATOR.Core.Enums.TempUnit.F)
                    Return DALDATOR.Core.Enums.TempUnit.F
                Case Else
                    Return DALDATOR.Core.Enums.TempUnit.C
            End Select
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return _vIndex
        End Get
    End Property

    Public ReadOnly Property Location As Point
        Get
            Return _vLocation
        End Get
    End Property

    Public ReadOnly Property LocationArray As Point()
        Get
            Return _vLocationArray
        End Get
    End Property

    Public Function IsEmpty() As Boolean
        Return Not _vDataValid
    End Function

    Public Function IsOVER() As Boolean
        Return _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.OVER
    End Function

    Public Function IsWAIT() As Boolean
        Return _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.WAIT
    End Function

    Public Function IsLOW() As Boolean
        Return _vBadRsn = DALDATOR.Core.Enums.RoiBadDataResone.LOW
    End Function

    Public Function IsBad() As Boolean
        ' True for any reason other than None, including OVER, WAIT and LOW.
        Return _vBadRsn <> DALDATOR.Core.Enums.RoiBadDataResone.None
    End Function

    Public Function valueToString() As String
        If IsBad() Then
            Return BadMessage
        Else
            ' Joins number and unit with no space: value 120 with Unit "u" gives "120u".
            Return value & Unit
        End If
    End Function

    Public Function valueAvgToString() As String
        If IsBad() Then
            Return BadMessage
        Else
            Return valueAvg & Unit
        End If
    End Function

    ''' <summary>
    ''' Index -1 selects the short form. For example, value 37 at index 2 and location (10, 20)
    ''' gives "RoiValueData: value=37, i=2, p={X=10,Y=20}", and a bad reading with no message gives
    ''' "RoiValueData &lt;Empty&gt;".
    ''' </summary>
    Public Overrides Function ToString() As String
        If IsBad() Then
            Dim vMsg As String = BadMessage
            If String.IsNullOrEmpty(vMsg) Then
                Return String.Format("{0} {1}", Me.GetType().Name, "<Empty>")
            Else
                Return String.Format("{0} ""{1}""", Me.GetType().Name, vMsg)
            End If
        Else
            If _vIndex = -1 Then
                Return String.Format("{0}: value={1}", Me.GetType().Name, value)
            Else
                Return String.Format("{0}: value={1}, i={2}, p={3}", Me.GetType().Name, value, Index, Location.ToString())
            End If
        End If
    End Function

End Structure

End Namespace
