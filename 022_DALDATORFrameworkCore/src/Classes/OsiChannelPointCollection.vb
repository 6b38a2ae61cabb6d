' Stores a channel's points as a list and serves range snapshots through a cached array. The array
' is rebuilt only when the range, the X options or the contents have changed. Each add, insert and
' remove marks the cache stale, and removals throw while RemoveBlocked is set. The Removing flag
' freezes the cache, so ToArray hands back the last snapshot. Disposing lifts the block, clears
' the points and drops the cached array.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes

    <DebuggerNonUserCode>
    Public Class OsiChannelPointCollection
        Inherits List(Of Structures.OsiPointF)
        Implements INTERFACEs.IDisposableEx

        Public Sub New()

        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of Structures.OsiPointF))
            AddRange(collection)
        End Sub

        ''' <summary>
        ''' With rangeXcounted, the returned point's X is replaced by its index plus rangeXshift;
        ''' for example, index 3 with shift 0.5 gives X 3.5. Otherwise the stored point comes back
        ''' as is. The setter ignores both extra arguments.
        ''' </summary>
        Default Public Shadows Property Item(ByVal index As Integer, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Double) As Structures.OsiPointF
            Get
                Dim p As Structures.OsiPointF = MyBase.Item(index)

                If rangeXcounted Then
                    p.X = index + rangeXshift
                End If

                Return p
            End Get
            Set(ByVal value As Structures.OsiPointF)
                MyBase.Item(index) = value
            End Set
        End Property

#Region " IDisposableEx "
        Private _isDisposed As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._isDisposed Then
                If disposing Then
                    If Me.Count > 0 Then
                        ' The block is lifted first so that the Clear below does not throw
                        ' ExAccessDeniedException.
                        Me.RemoveBlocked = False

                        Me.Clear()
                    End If
                    Me._toArray_pArray = Nothing

                    MemoryEx.FlushMemory()
                End If
            End If

            Me._isDisposed = True
        End Sub

        Public Sub Dispose() Implements Core.INTERFACEs.IDisposableEx.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region " ToArray "
        ''' <summary>
        ''' Holds the last ToArray result and the arguments it was built for. ToArray returns this
        ''' same array instance, so callers share it and see later rebuilds.
        ''' </summary>
        Private _toArray_pArray() As Structures.OsiPointF
        Private _toArray_invalidate As Boolean = True
        Private _toArray_iStart, _toArray_iEnd As Integer
        Private _toArray_rangeXstepped As Boolean
        Private _toArray_rangeXcounted As Boolean
        Private _toArray_rangeXshift As Double

        ''' <summary>
        ''' Marked obsolete as an error, so calls to the parameterless form fail to compile and
        ''' callers must pass a range.
        ''' </summary>
        <EditorBrowsable(ComponentModel.EditorBrowsableState.Never),
        Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Obsolete("Accessing ToArray is invalid", True)>
        Public Shadows Function ToArray() As Structures.OsiPointF()
            Return MyBase.ToArray
        End Function

        Public Shadows Function ToArray(ByVal iStart As Integer, ByVal iEnd As Integer, ByVal rangeXstepped As Boolean, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Double) As Structures.OsiPointF()
            ' Reversed bounds are swapped, then both are clamped into 0..Count-1. For example,
            ' with 3 points, -1 and 10 become 0 and 2.
            If iStart > iEnd Then
                Dim itemp As Integer = iStart
                iStart = iEnd
                iEnd = itemp
            ElseIf iStart = iEnd Then
            End If
            If iStart < 0 Then iStart = 0
            If iStart > Me.Count - 1 Then iStart = Me.Count - 1
            If iEnd > Me.Count - 1 Then iEnd = Me.Count - 1
            If iEnd < 0 Then iEnd = 0

            ' With zero or one point the cache is bypassed, and a fresh array of the whole list is
            ' returned.
            If Me.Count > 1 Then

                If rangeXstepped Then

                ElseIf rangeXcounted Then

                Else

                End If

                ' The range is inclusive: bounds 2 and 5 give 4 elements, with element k holding
                ' point 2+k.
                Dim iArray As Integer = iEnd - iStart + 1

                If Me._toArray_pArray Is Nothing OrElse Me._toArray_pArray.Length <> iArray Then
                    ' Resizing the buffer forces a rebuild even when the arguments match the
                    ' cached ones.
                    Array.Resize(Me._toArray_pArray, iArray)
                    Me.InvalidateToArray()
                End If

                If Me._toArray_invalidate OrElse
                    Me._toArray_iEnd <> iEnd OrElse
                    Me._toArray_iStart <> iStart OrElse
                    Me._toArray_rangeXcounted <> rangeXcounted OrElse
                    Me._toArray_rangeXshift <> rangeXshift OrElse
                    Me._toArray_rangeXstepped <> rangeXstepped Then

                    ' While Removing is set, the stale buffer is logged and returned without
                    ' recording the new arguments, so the first call after the flag clears
                    ' rebuilds it.
                    If Removing Then
                        My.Application.Log.WriteEntry(String.Format("@{0}     channel.points.ToArray() eingefroren wegen points.Removing flag!", Date.Now.ToLongTimeString))
                    Else
                        Me._toArray_invalidate = False
                        Me._toArray_iEnd = iEnd
                        Me._toArray_iStart = iStart
                        Me._toArray_rangeXcounted = rangeXcounted
                        Me._toArray_rangeXshift = rangeXshift
                        Me._toArray_rangeXstepped = rangeXstepped

                        For i As Integer = iStart To iEnd
                            Me._toArray_pArray(i - iStart) = Me(i, rangeXcounted, rangeXshift)
                        Next
                    End If
                End If

                Return Me._toArray_pArray
            Else
                Return MyBase.ToArray
            End If
        End Function

        ''' <summary>
        ''' Only sets a flag; the array is rebuilt lazily on the next ToArray call.
        ''' </summary>
        Public Sub InvalidateToArray()
            Me._toArray_invalidate = True
        End Sub

        Public Sub Add(ByVal item As Structures.OsiPointF)
            Me.InvalidateToArray()
            MyBase.Add(item)
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal item As Structures.OsiPointF)
            Me.InvalidateToArray()
            MyBase.Insert(index, item)
        End Sub

        Public Sub AddRange(ByVal collection As IEnumerable(Of Structures.OsiPointF))
            Me.InvalidateToArray()
            MyBase.AddRange(collection)
        End Sub

        Public Shadows Function Remove(ByVal item As Structures.OsiPointF) As Boolean
            ' The check runs before the cache is touched, so a blocked removal leaves the snapshot
            ' valid.
            If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
            Me.InvalidateToArray()
            Return MyBase.Remove(item)
        End Function

        Public Shadows Sub RemoveAt(ByVal index As Integer)
            If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
            Me.InvalidateToArray()
            MyBase.RemoveAt(index)
        End Sub

        Public Shadows Sub Clear()
            If Me.RemoveBlocked Then Throw New ExAccessDeniedException(New Exception("RemoveBlocked=True"))
            Me.InvalidateToArray()
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' RemoveBlocked gates Remove, RemoveAt and Clear, while Removing is read only by ToArray
        ''' here.
        ''' </summary>
        Public Overridable Property RemoveBlocked As Boolean
        Public Overridable Property Removing As Boolean
#End Region

    End Class

End Namespace
