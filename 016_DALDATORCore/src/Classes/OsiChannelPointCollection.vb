Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Namespace Classes
''' <summary>
''' Point list for drawing that caches the last array slice built by ToArray. The shadowing add and
''' remove methods invalidate that cache, but the indexer setters do not.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiChannelPointCollection
    Inherits System.Collections.Generic.List(Of OsiPointF)
    Implements DALDATOR.Core.INTERFACEs.IDisposableEx

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal collection As IEnumerable(Of OsiPointF))
        MyBase.New()
        Me.AddRange(collection)
    End Sub
    Default Public Overloads Property Item(ByVal index As Integer, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Double) As DALDATOR.Core.Structures.OsiPointF
        Get
            Dim result As OsiPointF = MyBase.Item(index)
            ' When rangeXcounted is True, X becomes index plus shift, so index 5 with shift 100.5
            ' gives X = 105.5. The setter ignores both extra arguments.
            If rangeXcounted Then result.X = index + rangeXshift
            Return result
        End Get
        Set(ByVal value As DALDATOR.Core.Structures.OsiPointF)
            MyBase.Item(index) = value
        End Set
    End Property

#Region " IDisposable Support "
    Private _isDisposed As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                If Me.Count > 0 Then
                    ' RemoveBlocked is lifted first because Clear throws while it is set.
                    Me.RemoveBlocked = False
                    Me.Clear()
                End If
                Me._toArray_pArray = Nothing
                MemoryEx.FlushMemory()
            End If
        End If
        Me._isDisposed = True
    End Sub
    Public Overloads Sub Dispose() Implements DALDATOR.Core.INTERFACEs.IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " toArray "
    ' #########################################################################################################################################
    ' Der Sampleset einer IOsiData Instanz wird als array uebergeben. Da der Channel.Samples.ToArray nicht synchronisiert werden kann, *could be*
    ' deklariere ich hier eine invalid ToArray()-Function die efreht eine array von Samples zur√ºck gibt. Diese function ist intere und beim abruf nur 
    ' sychronisiert. Damit wird verhindert das Samples waerend des Samplingprozesses eingefueht werden.
    ' #########################################################################################################################################
    '''' <summary>
    '''' Z.Zt gescuetzt, da mit Vorsicht zu verwenden!!
    '''' </summary>
    '''' <remarks>
    '''' 1.) ToArray kann von einem anderen Thread asynchrone aufgerufen werden (also in einem anderen Thread). 
    '''' Mit Erstellen des Arrays zerstoert sich mit dem Neuaufruf das alte array.
    ''''
    '''' 2.) Wqhrend des ToArrays werden die Samples vom extern zugreifenden Thread (as System.Array) abgearbeitet. Ein Problem entsteht jeodch wenn das
    '''' Samples.Count sich waehrenddesses durch anhaengen neuer Werte erhoet.
    ''''     Die Samples.Count, benoetigt vom extern zugreifenden Thread, kann sich jedoch auch von selbst vergroessern (asynchron, nicht-synchron).
    ''''     Das Array waere bei Anhaengen neuer Werte wergroessert, was zu einem Absturz fuhrt. 
    ''''     Zur Zeit kann das Array nicht vergroessert werden!!
    '''' </remarks>
    <Obsolete("Accessing ToArray is invalid", True), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Function [ToArray]() As DALDATOR.Core.Structures.OsiPointF()
        Return MyBase.ToArray
    End Function
    Private _toArray_pArray As OsiPointF()
    Private _toArray_invalidate As Boolean = True
    Private _toArray_iStart As Integer
    Private _toArray_iEnd As Integer
    Private _toArray_rangeXstepped As Boolean
    Private _toArray_rangeXcounted As Boolean
    Private _toArray_rangeXshift As Double

    ''' <summary>
    ''' Returns the cached array while the range and options match and nothing has invalidated it.
    ''' Callers get the same array instance, which the next rebuild overwrites, and Array.Resize
    ''' creates a new array when the length changes.
    ''' </summary>
    Public Overloads Function ToArray(ByVal iStart As Integer, ByVal iEnd As Integer, ByVal rangeXstepped As Boolean, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Double) As OsiPointF()
        ' A start below 0 becomes 0 and an end past the last point becomes Count - 1, so with
        ' Count 10, (-3, 20) yields 0..9, length 10. Reversed bounds are swapped, so (7, 2) yields
        ' 2..7, length 6.
        If iStart > iEnd Then
            Dim i As Integer = iStart
            iStart = iEnd : iEnd = i
        End If
        If iStart < 0 Then iStart = 0
        If iStart > Me.Count - 1 Then iStart = Me.Count - 1
        If iEnd > Me.Count - 1 Then iEnd = Me.Count - 1
        If iEnd < 0 Then iEnd = 0

        ' With zero or one point, a fresh array of all points is returned, ignoring the range and
        ' the X rewrite.
        If Me.Count > 1 Then
            Dim arrayLength As Integer = iEnd - iStart + 1
            If _toArray_pArray Is Nothing OrElse _toArray_pArray.Length <> arrayLength Then
                Array.Resize(_toArray_pArray, arrayLength)
                ' A new length always forces a rebuild.
                Me.InvalidateToArray()
            End If
            If _toArray_invalidate OrElse _toArray_iEnd <> iEnd OrElse _toArray_iStart <> iStart _
              OrElse _toArray_rangeXcounted <> rangeXcounted OrElse _toArray_rangeXshift <> rangeXshift _
              OrElse _toArray_rangeXstepped <> rangeXstepped Then

                ' While Removing is set, the rebuild is skipped and the last array is returned.
                ' The invalidate flag stays set, so the first call after removal rebuilds.
                If Me.Removing Then
                    Global.DALDATOR.Core.My.Application.Log.WriteEntry(String.Format("@{0}     channel.points.ToArray() eingefroren wegen points.Removing flag!", DateTime.Now.ToLongTimeString))
                Else
                    ' The cache keys are stored before filling, so the next call with the same
                    ' arguments returns this array directly.
                    Me._toArray_invalidate = False
                    Me._toArray_iEnd = iEnd
                    Me._toArray_iStart = iStart
                    Me._toArray_rangeXcounted = rangeXcounted
                    Me._toArray_rangeXshift = rangeXshift
                    Me._toArray_rangeXstepped = rangeXstepped

                    For i As Integer = iStart To iEnd
                        Me._toArray_pArray(i - iStart) = Me.Item(i, rangeXcounted, rangeXshift)
                    Next
                End If
            End If
            Return Me._toArray_pArray
        Else
            Return MyBase.ToArray
        End If

    End Function

    ''' <summary>
    ''' Forces the next ToArray call to rebuild even when the range is unchanged. This is needed
    ''' after changing points through an indexer.
    ''' </summary>
    Public Sub InvalidateToArray()
        Me._toArray_invalidate = True
    End Sub
#End Region
#Region " Requires invalidateToArray() "
    Public Overloads Sub Add(ByVal item As OsiPointF)
        Me.InvalidateToArray()
        MyBase.Add(item)
    End Sub
    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As OsiPointF)
        Me.InvalidateToArray()
        MyBase.Insert(index, item)
    End Sub
    Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of OsiPointF))
        Me.InvalidateToArray()
        MyBase.AddRange(collection)
    End Sub
    Public Overloads Function Remove(ByVal item As OsiPointF) As Boolean
        ' RemoveBlocked makes Remove, RemoveAt and Clear throw ExAccessDeniedException, while
        ' adding is still allowed.
        If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
        Me.InvalidateToArray()
        Remove = MyBase.Remove(item)
    End Function
    Public Overloads Sub RemoveAt(ByVal index As Integer)
        If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
        Me.InvalidateToArray()
        MyBase.RemoveAt(index)
    End Sub
    Public Overloads Sub Clear()
        If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
        Me.InvalidateToArray()
        MyBase.Clear()
    End Sub
    Private _removeBlocked As Boolean
    Public Overridable Property RemoveBlocked() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()> Get
            Return _removeBlocked
        End Get
        Set(ByVal Value As Boolean)
            _removeBlocked = Value
        End Set
    End Property
    ' ###############################################################################################################
    ' Waehrend des Removings waere "ToArray()" wegen der parallelen Verhersage von "Me.Count" und "this.ToArray()"
    ' Indexfehler nicht korrekt transferiert wuerden. Daher geben wir die ToArrayfunktion waehrend des Entfernens
    '  von Samples nur mit einem letzten Array zurueck
    ' ###############################################################################################################
    Private _removing As Boolean
    ''' <summary>
    ''' Set by the caller around removals. ToArray reads it and logs each skipped rebuild.
    ''' </summary>
    Public Overridable Property Removing() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()> Get
            Return _removing
        End Get
        Set(ByVal Value As Boolean)
            _removing = Value
        End Set
    End Property
#End Region
End Class
End Namespace
