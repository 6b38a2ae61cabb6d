' A trend viewer that charts this process's memory use instead of reading a stream. The
' constructor opens it with four MB channels: "Application" and "GC" in the AboveInterval group,
' and "Application" and "GC" again in the BelowInterval group. Each Refresh re-reads MemoryEx and
' widens the AboveInterval channels' Y range to fit the readings unless the view is zoomed. It
' then appends the two readings to all four channels before the base refresh.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Public Class DaldatorPointStreamTrendViewerMemory
    Inherits DaldatorPointStreamTrendViewerOnline

    Public Sub New()

        ' The total in MB sets the lower pair's range. For example, 8192 gives -81.92..8192, a
        ' small margin below zero.
        Dim physMemory = CInt(MemoryEx.mTotal(ByteUnit.MB, 2, MidpointRounding.ToEven))
        Dim totalMB = New RangeF() {New RangeF(0, 10), New RangeF(0, 10), New RangeF(-physMemory * 0.01, physMemory), New RangeF(-physMemory * 0.01, physMemory)}

        Open(New OsiOnlineData(4, 60000, _
        totalMB, _
                                     {"MB", "MB", "MB", "MB"}, _
                                     {"Application", "GC", "Application", "GC"}, _
                                     Nothing, {UniqueState.AboveInterval, UniqueState.AboveInterval, UniqueState.BelowInterval, UniqueState.BelowInterval}, _
                                     0, "c:\daldator\memoryLeaks.dl.txt", 0, _
                                     True, False, New OsiTabpageSettings("Phys. Memory", "", False), Nothing, _
                                     OsiHistoryStandardSource.Permanent, Nothing, 3, Integer.MaxValue, "{time}/{date}/{sw}", 1000))

        ' The AboveInterval channel is selected and focused at start.
        SetSelectedChannelFocused(True)
        SelectChannel(SameScalingChannel(UniqueState.AboveInterval))

    End Sub


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub


    Private Sub DaldatorPointStreamTrendViewerMemory__RangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles MyBase._RangeTotalChanged
        If e.Direction = Axis.Y Then
        End If
    End Sub

    Private Sub DaldatorPointStreamTrendViewerMemory__ZoomRangeChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs) Handles MyBase._ZoomRangeChanged

    End Sub


    Private Sub DaldatorPointStreamTrendViewerDemo_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub

    Public Overrides Overloads Sub Refresh(ByVal interval As Integer)
        Dim physMemory, tempData As Single

        ' With no channels there is nothing to sample, so only the base refresh runs.
        If OsiChannelCount <= 0 Then
            MyBase.Refresh(interval)
            Return
        End If

        MemoryEx.Refresh()

        physMemory = MemoryEx.mApplication(ByteUnit.MB, 2, MidpointRounding.ToEven)
        tempData = MemoryEx.mTempData(ByteUnit.MB, 2, MidpointRounding.ToEven)

        ' The auto-scale maximum is the larger reading, rounded by CInt, and it is raised to any
        ' AboveInterval channel's current maximum, so the range never shrinks here. For example,
        ' readings of 120.4 and 95 with a channel maximum of 150 keep 0..150, while a reading of
        ' 180 gives 0..180.
        If Not Zoomed Then

            Dim maxValue1 As Integer

            If physMemory > tempData Then
                maxValue1 = CInt(physMemory)
            Else
                maxValue1 = CType(tempData, Integer)
            End If

            For Each scaleableCar As IOsiChannel In OsiChannels(UniqueState.AboveInterval)
                If scaleableCar.RangeY.Max > maxValue1 Then
                    maxValue1 = CInt(scaleableCar.RangeY.Max)
                End If
            Next


            ' If a channel is selected, only that channel is rescaled. Otherwise every
            ' AboveInterval channel whose maximum differs is rescaled.
            If SelectedChannel(UniqueState.AboveInterval).Selected Then
                SelectedChannel(UniqueState.AboveInterval).SetRangeY(New RangeF(0, maxValue1))
            Else
                For Each scaleableCar As IOsiChannel In OsiChannels(UniqueState.AboveInterval)
                    If scaleableCar.RangeY.Max <> maxValue1 Then
                        scaleableCar.SetRangeY(New RangeF(0, maxValue1))
                    End If
                Next
            End If

        End If

        ' Channels 0 and 2 receive mApplication and channels 1 and 3 receive mTempData, following
        ' the channel names "Application" and "GC".
        SpreadSample(0, Date.Now, physMemory)
        SpreadSample(1, Date.Now, tempData)
        SpreadSample(2, Date.Now, physMemory)
        SpreadSample(3, Date.Now, tempData)

        ' The base refresh runs after the new samples have been added.
        MyBase.Refresh(interval)

    End Sub

End Class
