Namespace Structures

    ''' <summary>
    ''' A structure, so copies share the same RamPointArrays list while each copy keeps its own
    ''' disposed flag.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Structure OsiRamAndPointArraysData
        Implements INTERFACEs.IDisposableEx

#Region "Fields"
        Private _ramPointArrays As List(Of Classes.OsiChannelPointCollection)
        Private _ramData As OsiRamData
#End Region

#Region "Properties"
        Public ReadOnly Property RamPointArrays() As List(Of Classes.OsiChannelPointCollection)
            Get
                Return _ramPointArrays
            End Get
        End Property
        Public ReadOnly Property RamFirstSample() As OsiPointF
            Get
                Return _ramData.RamFirstSample
            End Get
        End Property
        Public ReadOnly Property RamLastSample() As OsiPointF
            Get
                Return _ramData.RamLastSample
            End Get
        End Property
        Public ReadOnly Property RamSampleCount() As Integer
            Get
                Return _ramData.RamSampleCount
            End Get
        End Property
        ''' <summary>
        ''' True only for a default instance. Any OsiRamData built by its constructor reports False,
        ''' even when it holds no samples.
        ''' </summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return _ramData.IsEmpty
            End Get
        End Property
        Public ReadOnly Property RamStartDate() As Date
            Get
                Return _ramData.RamStartDate
            End Get
        End Property
        Public ReadOnly Property RamEndDate() As Date
            Get
                Return _ramData.RamEndDate
            End Get
        End Property
#End Region

#Region "IDisposable Support"
        Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Friend Sub Dispose(ByVal disposing As Boolean)
            ' A second call returns at once, so the point collections are disposed only once per
            ' instance.
            If _IsDisposed Then
                Exit Sub
            End If

            If disposing = True Then
                ' Each collection is disposed and its slot cleared before the list itself is
                ' dropped.
                If _ramPointArrays IsNot Nothing Then
                    For i As Integer = 0 To _ramPointArrays.Count - 1
                        _ramPointArrays(i).Dispose()
                        _ramPointArrays(i) = Nothing
                    Next
                    _ramPointArrays.Clear()
                    _ramPointArrays = Nothing
                End If
                ' Memory is flushed only on explicit disposal, not on the false path.
                Classes.MemoryEx.FlushMemory()
            End If

            _IsDisposed = True
        End Sub
        Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Structure

End Namespace
