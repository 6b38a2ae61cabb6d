' OsiRamAndPointArraysData keeps a RAM history snapshot: an OsiRamData holding the first and last
' sample, the count and the dates over all points, plus a new point collection per channel. The
' constructor needs the source's point arrays blocked, copies them and moves every X so the
' earliest sample lands at 0. The range properties pass straight through to the OsiRamData, and
' Dispose releases the copied collections.
Namespace Structures

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Structure OsiRamAndPointArraysData
        Implements INTERFACEs.IDisposableEx

#Region "Fields"
        Private _ramPointArrays As List(Of Classes.OsiChannelPointCollection)
        Private _ramData As OsiRamData
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Copies every channel's points of the (blocked) source control, each X shifted so the first
        ''' sample sits at 0.
        ''' </summary>
        Public Sub New(ByVal sourceControl As INTERFACEs.IOsiControl)
            ' True makes OsiRamData throw unless every channel is blocked, so the copying below
            ' reads collections that cannot have points removed.
            _ramData = New OsiRamData(sourceControl, Enums.OsiRamPointsRange.AllPoints, True)
            _ramPointArrays = New List(Of Classes.OsiChannelPointCollection)
            For i As Integer = 0 To sourceControl.OsiChannelCount - 1
                Dim points As Classes.OsiChannelPointCollection = sourceControl.OsiChannel(i).Points
                ' Copies indices 0 through Count-1 into a new collection per channel, keeping the
                ' channel order.
                _ramPointArrays.Add(New Classes.OsiChannelPointCollection(points.ToArray(0, points.Count - 1, False, False, 0.0)))
            Next
            ' Earliest X over all channels, unshifted. With a first X of 2500, points at 2500 and
            ' 3500 end at 0 and 1000, while RamFirstSample itself still reports 2500.
            Dim first As OsiPointF = RamFirstSample
            For Each points As Classes.OsiChannelPointCollection In _ramPointArrays
                For i As Integer = 0 To points.Count - 1
                    Dim point As OsiPointF = points(i, False, 0.0)
                    point.X -= first.X
                    points(i, False, 0.0) = point
                Next
            Next
        End Sub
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
        ''' <summary>
        ''' Being a structure, a copy of this value has its own IsDisposed flag but refers to the
        ''' same list.
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Friend Sub Dispose(ByVal disposing As Boolean)
            If _IsDisposed Then
                Exit Sub
            End If

            If disposing = True Then
                If _ramPointArrays IsNot Nothing Then
                    For i As Integer = 0 To _ramPointArrays.Count - 1
                        _ramPointArrays(i).Dispose()
                        _ramPointArrays(i) = Nothing
                    Next
                    _ramPointArrays.Clear()
                    _ramPointArrays = Nothing
                End If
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
