' Carries the outcome of one Roi calculation: the value, its average, a value range, a scaling
' range, a unit text and, when known, the index and location of the pixel or pixels involved.
' Validity and failure are kept apart: _vDataValid drives IsEmpty, while the bad reason drives
' IsBad, IsOVER, IsWAIT, IsLOW and the text functions. As a result, a result can be bad yet still
' carry values. The constructors set all fields, and read-only properties expose them. RoiPixelAvg
' is a separate small structure with a public location and index.
Imports System.ComponentModel

Namespace Structures

    ''' <summary>
    ''' Includes the Resutl a Roi was successfull calculated valid or invalid
    ''' </summary>
    <DebuggerNonUserCode, TypeConverter(GetType(ExpandableObjectConverter)), DebuggerDisplay("{ToString}")>
    Public Structure RoiValueData


        ''' <summary>
        ''' Defaults to False, so New RoiValueData() and the two-argument constructor give an empty
        ''' result; only the constructors set it.
        ''' </summary>
        Private _vDataValid As Boolean

        ''' <summary>
        ''' Independent of _vDataValid: the constructor that takes a reason plus values can store a
        ''' reason such as OVER and still mark the data valid.
        ''' </summary>
        Private _vBadRsn As Enums.RoiBadDataResone
        Private _vBadMsg As String

        Private _value As Integer
        Private _valueAvg As Integer

        Private _vRange As Range
        Private _ScalingRange As Range

        Private _vUnit As String

        Private _vIndex As Integer
        Private _vLocation As Point
        ''' <summary>
        ''' Zero-length when no position is known, one element for a single point, and otherwise the
        ''' caller's own array; the default structure leaves it Nothing.
        ''' </summary>
        Private _vLocationArray As Point()

        ''' <summary>
        ''' Berechnung fehlgeschlagen mit Grund :" vBadRsn", gibt Popup mit Text ":vBadMsg" aus
        ''' </summary>
        ''' <param name="vBadRsn"></param>
        ''' <param name="vBadMsg"></param>
        ''' <remarks></remarks>
        Sub New(vBadRsn As Enums.RoiBadDataResone, vBadMsg As String)
            ' Only the reason and message are set; the numbers stay 0, the ranges and location
            ' keep their defaults, and the location array stays Nothing.
            _vBadRsn = vBadRsn
            _vBadMsg = vBadMsg
            _vDataValid = False
        End Sub

        ''' <summary>
        ''' Übernimmt altes Daten, und deklariert sie als einen Roi welcher nicht valid ist
        ''' </summary>
        ''' <param name="vBadRsn"></param>
        ''' <param name="vBadMsg"></param>
        ''' <remarks></remarks>
        Sub New(vBadRsn As Enums.RoiBadDataResone, vBadMsg As String, vOldData As RoiValueData)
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

            ' Validity follows the old data, so copying a valid result under a new reason gives
            ' IsEmpty False but IsBad True.
            _vDataValid = Not vOldData.IsEmpty
        End Sub

        Sub New(ByVal vBadRsn As Enums.RoiBadDataResone, ByVal vBadMsg As String, value As Integer, valueAvg As Integer, vRange As Range, vScalingRange As Range, vUnit As String)
            _vBadRsn = vBadRsn
            _vBadMsg = vBadMsg

            _value = value
            _valueAvg = valueAvg

            _vRange = vRange
            _ScalingRange = vScalingRange

            _vUnit = vUnit

            ' Index -1 and location (-1, -1) mean no position; ToString tests for the -1 index to
            ' leave the position out.
            _vIndex = -1
            _vLocation = New Point(-1, -1)
            ' Array.Resize on a Nothing array creates a new empty array, so LocationArray is not
            ' Nothing after this constructor.
            Array.Resize(_vLocationArray, 0)

            _vDataValid = True
        End Sub

        Sub New(ByVal value As Integer, ByVal valueAvg As Integer, vIndex As Integer, ByVal vLocation As Point, vRange As Range, vScalingRange As Range, vUnit As String)
            _vBadRsn = Enums.RoiBadDataResone.None '// Roi Berechnung erfolgreich abgeschlossen
            _vBadRsn = Enums.RoiBadDataResone.None '// Roi Berechnung erfolgreich abgeschlossen
            _vBadMsg = String.Empty

            _value = value
            _valueAvg = valueAvg
            _vRange = vRange
            _ScalingRange = vScalingRange
            _vUnit = vUnit
            _vIndex = vIndex
            _vLocation = vLocation

            ' The single location is also stored as the only array element, so readers of
            ' LocationArray see the same point.
            Array.Resize(_vLocationArray, 1)
            _vLocationArray(0) = vLocation

            _vDataValid = True
        End Sub

        Sub New(ByVal value As Integer, ByVal valueAvg As Integer, vIndex As Integer, vLocationArray As Point(), vRange As Range, vScalingRange As Range, vUnit As String)
            _vBadRsn = Enums.RoiBadDataResone.None '// Roi Berechnung erfolgreich abgeschlossen
            _vBadMsg = String.Empty

            _value = value
            _valueAvg = valueAvg
            _vRange = vRange
            _ScalingRange = vScalingRange
            _vUnit = vUnit
            _vIndex = vIndex
            ' The array must hold at least one element: an empty array raises
            ' IndexOutOfRangeException and Nothing raises NullReferenceException. The array
            ' reference itself is stored, so later changes by the caller show through.
            _vLocation = vLocationArray(0)
            _vLocationArray = vLocationArray

            _vDataValid = True
        End Sub

        Sub New(ByVal value As Integer, ByVal valueAvg As Integer, vRange As Range, vScalingRange As Range, vUnit As String)
            _vBadRsn = Enums.RoiBadDataResone.None '// Roi Berechnung erfolgreich abgeschlossen
            _vBadMsg = String.Empty

            _value = value
            _valueAvg = valueAvg
            _vRange = vRange
            _ScalingRange = vScalingRange
            _vUnit = vUnit
            _vIndex = -1
            _vLocation = New Point(-1, -1)
            Array.Resize(_vLocationArray, 0)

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

        Public ReadOnly Property BadResone As Enums.RoiBadDataResone
            Get
                Return _vBadRsn
            End Get
        End Property

        Public ReadOnly Property BadMessage As String
            Get
                Return _vBadMsg
            End Get
        End Property

        Public ReadOnly Property Range As Structures.Range
            Get
                Return _vRange
            End Get
        End Property

        Public ReadOnly Property ScalingRange As Structures.Range
            Get
                Return _ScalingRange
            End Get
        End Property

        Public ReadOnly Property Unit As String
            Get
                Return _vUnit
            End Get
        End Property

        Public ReadOnly Property TempUnit As Enums.TempUnit
            Get
                ' Compares the stored unit text with the text GetUnitFromEnum returns for F; any
                ' other text, including empty, maps to C.
                Select Case _vUnit
                    Case Classes.Pyrometry.Basics.GetUnitFromEnum(Enums.TempUnit.F)
                        Return Enums.TempUnit.F
                    Case Else
                        Return Enums.TempUnit.C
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

        ''' <summary>
        ''' Empty means not valid, which differs from IsBad, because a valid result can still have a
        ''' bad reason.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            Return Not _vDataValid
        End Function

        Public Function IsOVER() As Boolean
            Return _vBadRsn = Enums.RoiBadDataResone.OVER
        End Function

        Public Function IsWAIT() As Boolean
            Return _vBadRsn = Enums.RoiBadDataResone.WAIT
        End Function

        Public Function IsLOW() As Boolean
            Return _vBadRsn = Enums.RoiBadDataResone.LOW
        End Function

        ''' <summary>Ist nicht Brauchbar möchte Trotzdem aktuallisiert werden</summary>
        ''' <returns>True wenn nicht Brauchbar</returns>
        ''' <remarks></remarks>
        Public Function IsBad() As Boolean
            Return Not (_vBadRsn = Enums.RoiBadDataResone.None)
        End Function

        ''' <summary>
        ''' A bad result returns its message even when values are stored; otherwise the number and
        ''' unit are joined, so 850 and "°C" give "850°C".
        ''' </summary>
        Public Function valueToString() As String
            If IsBad() Then
                Return BadMessage
            Else
                Return value & Unit
            End If
        End Function

        ''' <summary>
        ''' Makes the same choice as valueToString, using the average value.
        ''' </summary>
        Public Function valueAvgToString() As String
            If IsBad() Then
                Return BadMessage
            Else
                Return valueAvg & Unit
            End If
        End Function

        Public Overrides Function ToString() As String
            If Me.IsBad Then
                Dim type As String = Me.GetType().Name
                Dim msg As String = Me.BadMessage

                ' A bad result with an empty message prints as "RoiValueData <Empty>", and one
                ' with message "OVER" prints as RoiValueData "OVER" with the quotes.
                If String.IsNullOrEmpty(msg) Then
                    Return String.Format("{0} {1}", type, "<Empty>")
                Else
                    Return String.Format("{0} ""{1}""", type, msg)
                End If
            Else
                ' A valid result with index 42 and value 850 prints as "RoiValueData: value=850,
                ' i=42, p=" followed by the location's text; with index -1 only the value is
                ' shown.
                If _vIndex = -1 Then
                    Return String.Format("{0}: value={1}", Me.GetType().Name, value)
                Else
                    Return String.Format("{0}: value={1}, i={2}, p={3}", Me.GetType().Name, value, Index, Location.ToString)
                End If


            End If
        End Function

    End Structure

    ''' <summary>
    ''' Includes the Resutl a Roi was successfull calculated valid or invalid
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure RoiPixelAvg

        Public Location As Point
        Public Index As Integer


        Sub New(vPixelPntArray() As Point)

        End Sub

        ''' <summary>
        ''' Überschreibt diese Operator
        ''' </summary>
        ''' <param name="obj1"></param>
        ''' <param name="obj2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Operator =(obj1 As RoiPixelAvg, obj2 As RoiPixelAvg) As Boolean
            Return False
        End Operator

        ''' <summary>
        ''' Defined as the negation of =, so it always returns the opposite of that operator; Visual
        ''' Basic requires = and &lt;&gt; to be declared together.
        ''' </summary>
        Public Shared Operator <>(obj1 As RoiPixelAvg, obj2 As RoiPixelAvg) As Boolean
            Return Not (obj1 = obj2)
        End Operator
    End Structure


End Namespace
