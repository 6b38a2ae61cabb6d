' OsiRamData measures the points held in an open control's memory: the first and last sample, the
' sample count, their indices and the dates they map to. The constructor checks the control, can
' demand blocked point arrays, and then takes one of two paths. ZoomedPoints uses the neighbour
' indices of the visible X range, while AllPoints scans every channel. After construction the
' values are fixed and the properties only read them; an index of -1 marks a range without usable
' samples.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes

Namespace Structures

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Structure OsiRamData

#Region "Fields"
        Private _ramFirstSample As OsiPointF
        Private _ramLastSample As OsiPointF
        Private _ramSampleCount As Integer
        Private _ramStartDate As Date
        Private _ramEndDate As Date
        ''' <summary>
        ''' Set only by the constructor, so IsEmpty is true just for a default structure that was
        ''' never constructed.
        ''' </summary>
        Private _ctr As Boolean
        Private _ramFirstSampleIndex As Integer
        Private _ramLastSampleIndex As Integer
#End Region

#Region "Constructors"
        Public Sub New(ByVal sourceControl As IOsiControl, ByVal pointsRange As OsiRamPointsRange, _
                       Optional ByVal checkWhetherPointArrayIsBlocked As Boolean = True)
            If sourceControl Is Nothing Then Throw New ExNullParamException(NameOf(sourceControl))
            If Not sourceControl.IsOpen Then Throw New ExOsiClosedException()            

            ' Each channel's point collection must report RemoveBlocked, so points cannot be
            ' removed while they are read.
            If checkWhetherPointArrayIsBlocked Then
                For Each tempChannel As IOsiChannel In sourceControl.OsiChannels
                    If Not tempChannel.Points.RemoveBlocked Then Throw New Exception("PointArray must must be blocked. To block it use IOsiControl.Block/UnBlockPointArray. Reason: Enumeration changing is forbidden.")
                Next
            End If

            _ctr = True
            If pointsRange = OsiRamPointsRange.ZoomedPoints Then
                Dim rangeXminIndex As Integer = sourceControl.GetRangeXminNeighborPointIndex
                Dim rangeXmaxIndex As Integer = sourceControl.GetRangeXmaxNeighborPointIndex

                ' With no visible neighbour on either side, the indices become -1 and the count,
                ' samples and dates keep their default values.
                If rangeXminIndex = -1 OrElse rangeXmaxIndex = -1 Then
                    _ramFirstSampleIndex = -1
                    _ramLastSampleIndex = -1
                    Exit Sub
                End If

                Dim firstChannelIndex As Integer = 0
                Dim lastChannelIndex As Integer = sourceControl.OsiChannelCount - 1
                Dim firstChannel As IOsiChannel = sourceControl.OsiChannel(firstChannelIndex)
                Dim lastChannel As IOsiChannel = sourceControl.OsiChannel(lastChannelIndex)

                ' Zoomed dates start from the channel's RangeXstartDate, whereas the all-points
                ' path uses RangeXstartDatebase.
                Dim newStartDateBase As Date = firstChannel.RangeXstartDate

                _ramFirstSampleIndex = rangeXminIndex
                _ramLastSampleIndex = rangeXmaxIndex

                ' The count is the inclusive index span, cut to the smallest point count among
                ' channels 1 onward. For example, indices 10 to 59 give 50, and a channel with 40
                ' points cuts that to 40 with a last index of 49.
                _ramSampleCount = rangeXmaxIndex - rangeXminIndex + 1
                If _ramSampleCount > 0 Then
                    For i As Integer = 1 To sourceControl.OsiChannelCount - 1
                        If _ramSampleCount > sourceControl.OsiChannel(i).Points.Count Then
                            _ramSampleCount = sourceControl.OsiChannel(i).Points.Count
                            _ramLastSampleIndex = _ramFirstSampleIndex + _ramSampleCount - 1
                        End If
                    Next
                End If

                'Für das erste Sample mit dem Index untersucht.
                _ramFirstSample = firstChannel.Points(rangeXminIndex, False, 0)
                ' The last sample is read at rangeXmaxIndex from the last channel, even when the
                ' count was cut above.
                _ramLastSample = lastChannel.Points(rangeXmaxIndex, False, 0)

                _ramStartDate = newStartDateBase
                _ramStartDate = _ramStartDate.AddMilliseconds(_ramFirstSample.X)

                _ramEndDate = newStartDateBase
                _ramEndDate = _ramEndDate.AddMilliseconds(_ramLastSample.X)
            Else
                ' The count is the largest point count of any channel; 100, 120 and 80 give 120.
                _ramSampleCount = sourceControl.OsiChannel(0).Points.Count
                If _ramSampleCount > 0 Then
                    For i As Integer = 1 To sourceControl.OsiChannelCount - 1
                        If _ramSampleCount <= sourceControl.OsiChannel(i).Points.Count Then
                            _ramSampleCount = sourceControl.OsiChannel(i).Points.Count
                        End If
                    Next
                End If

                Dim firstChannel As IOsiChannel = sourceControl.OsiChannel(0)
                Dim lastChannel As IOsiChannel = sourceControl.OsiChannel(sourceControl.OsiChannelCount - 1)
                Dim startDateBase As Date = firstChannel.RangeXstartDatebase
                Dim endDate As Date = startDateBase
                endDate = endDate.AddMilliseconds(firstChannel.RangeX.Diff)

                ' With no points at all, the samples are default, the dates span channel 0's X
                ' range and both indices are -1.
                If _ramSampleCount = 0 Then
                    _ramFirstSample = New OsiPointF
                    _ramLastSample = New OsiPointF

                    _ramStartDate = startDateBase
                    _ramEndDate = endDate
                    _ramFirstSampleIndex = -1
                    _ramLastSampleIndex = -1
                    Exit Sub
                End If

                Dim firstChannelFirstPoint As OsiPointF = New OsiPointF
                firstChannelFirstPoint.X = Double.MaxValue
                Dim lastChannelLastPoint As OsiPointF = New OsiPointF
                lastChannelLastPoint.X = Double.MinValue
                For indexSelectedChannel As Integer = 0 To sourceControl.OsiChannelCount - 1
                    ' The step makes each channel visit only index 0 and index count-1; a count of
                    ' 120 gives step 119. Counts of 1 or 2 use step 1, which also visits just
                    ' those indices.
                    Dim step0 As Integer = _ramSampleCount - 1
                    If step0 <= 1 Then
                        step0 = 1
                    End If
                    For indexSelectedChannelPointArray As Integer = 0 To _ramSampleCount - 1 Step step0
                        ' Indices past a shorter channel's end are skipped, so a channel with 80
                        ' of 120 points contributes only its first point.
                        If indexSelectedChannelPointArray < sourceControl.OsiChannel(indexSelectedChannel).PointCount Then
                            Dim tempPoint As OsiPointF = sourceControl.OsiChannel(indexSelectedChannel).Points(indexSelectedChannelPointArray, False, 0)
                            ' The first and last samples are the smallest and largest X found in
                            ' any channel, not necessarily in channel 0 and the last channel.
                            If tempPoint.X < firstChannelFirstPoint.X Then
                                firstChannelFirstPoint = tempPoint
                            End If
                            If tempPoint.X > lastChannelLastPoint.X Then
                                lastChannelLastPoint = tempPoint
                            End If
                        End If
                    Next
                Next

                _ramFirstSample = firstChannelFirstPoint
                _ramLastSample = lastChannelLastPoint

                ' Dates are the start date base plus these X values taken as milliseconds.
                _ramStartDate = startDateBase
                _ramStartDate = _ramStartDate.AddMilliseconds(firstChannelFirstPoint.X)

                _ramEndDate = startDateBase
                _ramEndDate = _ramEndDate.AddMilliseconds(lastChannelLastPoint.X)

                ' Here the indices are 0 and count-1, whichever channel supplied the samples.
                _ramFirstSampleIndex = 0
                _ramLastSampleIndex = _ramSampleCount - 1
            End If
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property RamFirstSample() As OsiPointF
            Get
                Return _ramFirstSample
            End Get
        End Property

        Public ReadOnly Property RamLastSample() As OsiPointF
            Get
                Return _ramLastSample
            End Get
        End Property

        Public ReadOnly Property RamSampleCount() As Integer
            Get
                Return _ramSampleCount
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Not _ctr
            End Get
        End Property

        Public ReadOnly Property RamStartDate() As Date
            Get
                Return _ramStartDate
            End Get
        End Property

        Public ReadOnly Property RamEndDate() As Date
            Get
                Return _ramEndDate
            End Get
        End Property

        ''' <summary>
        ''' Index des RamFirstSamples: Ist = -1 wenn auf RamFirstSample nicht zugerifft werden kann
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RamFirstSampleIndex As Integer
            Get
                Return _ramFirstSampleIndex
            End Get
        End Property

        ''' <summary>
        ''' Index des RamLastSamples: Ist = -1, wenn auf RamLastSample nicht zugerifft werden kann
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RamLastSampleIndex As Integer
            Get
                Return _ramLastSampleIndex
            End Get
        End Property
#End Region
    End Structure    
End Namespace
