' Carries one thermal frame through a processing pass. `ThermalLongRangeData` receives the LUT
' array, selection, raw bytes, thermo points and palette through `SetInputsData`, which also
' derives the temperature span `RangeT` and the span `RangeB` from the LUTs. It then takes the
' per-pass state through `SetCalculatedData`, and the temperature, color and gray bitmaps through
' `SetOutputsData` or `SetOutputsDataCache`; `ThermalEmpty` and `ToString` read that state back.
' The other regions hold S/T point structures, a pixel whose brightness is derived from RGB, and
' two structures that summarize and copy sample points from an `IOsiControl`: `OsiRamData`
' measures counts, first/last samples and dates, and `OsiRamAndPointArraysData` uses it to hold
' per-channel point copies rebased to the first sample.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace Structures
#Region "ThermalLongRangeData"

    <DebuggerNonUserCode()>
    <DebuggerDisplay("{ToString}")>
    Public Class ThermalLongRangeData

        'inputs
        Public Luts() As ILut
        ''' <summary>
        ''' Index into `Luts`. `SetInputsData` reads `RangeB` from this entry, so it must be a valid
        ''' index into the array it is stored with.
        ''' </summary>
        Public SelectedLutIndex As Integer
        ''' <summary>
        ''' Min and Max are used as LUT indices, not temperatures: `SetInputsData` reads `LowItem.T`
        ''' of `Luts(Min)` and `HighItem.T` of `Luts(Max)` to build `RangeT`.
        ''' </summary>
        Public RangeLut As Range
        Public ByteArray() As Byte
        Public ThermoArray() As Point
        Public PaletteByteArray(,) As Byte
        ''' <summary>
        ''' `RangeT` and `RangeB` are never passed in; each `SetInputsData` call recomputes them
        ''' from the LUT array.
        ''' </summary>
        Public RangeT As Range
        Public RangeB As Range
        ''' <summary>
        ''' Listed with the inputs, but only `SetCalculatedData` writes it.
        ''' </summary>
        Public SelectedLutIndexOnTrack As Boolean

        'Outputs -calculated internaly
        Public Direction As LutIndexSelectDirection
        Public ThermalScanBegin As Boolean
        Public ThermalScanEnd As Boolean
        Public RangeLutChanged As Boolean
        Public NextSelectedLutIndex As Integer
        Public ThermalScanProgress As Integer
        Public ThermalScanInterrupted As Boolean

        'Outputs -calculated externaly
        Private ThermalEmptyEx As Boolean        'Ex (external)
        ''' <summary>
        ''' Filled with an independent copy by `SetOutputsData`, whereas the Cache fields below hold
        ''' whatever references the caller passed.
        ''' </summary>
        Public TempArray As Short()        'bitmap tagged with Temp values
        Public TempArrayCache As Short()        'bitmap tagged with Temp values
        Public RGBArray As Byte()        'colorized bitmap
        Public BrightArray As Byte()        'gray bitmap
        Public RGBArrayCache As Byte()        'colorized bitmap
        Public BrightArrayCache As Byte()        'gray bitmap

        ''' <summary>
        ''' Leaves every array Nothing, so `ThermalEmpty` is True and `ToString` returns the
        ''' empty-`ByteArray` text until inputs and outputs are set.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(vLuts() As ILut, vSelectedLutIndex As Integer, vRangeLut As Range, vByteArray() As Byte, vThermoArray() As Point, vPaletteByteArray(,) As Byte, vThermalScanInterrupted As Boolean, vRangeLutChanged As Boolean)

            Call SetInputsData(vLuts, vSelectedLutIndex, vRangeLut, vByteArray, vThermoArray, vPaletteByteArray, vThermalScanInterrupted, vRangeLutChanged)

        End Sub

        ''' <summary>
        ''' Copies another instance's inputs, including its `ThermalScanInterrupted` and
        ''' `RangeLutChanged` flags; arrays become shared references and `RangeT`/`RangeB` are
        ''' recomputed from the source's LUTs. A Nothing argument throws on the first member access
        ''' inside `With`.
        ''' </summary>
        Public Sub SetInputsData(vThermalLongRangeData As ThermalLongRangeData)

            With vThermalLongRangeData

                Call SetInputsData(.Luts, .SelectedLutIndex, .RangeLut, .ByteArray, .ThermoArray, .PaletteByteArray, .ThermalScanInterrupted, .RangeLutChanged)

            End With

        End Sub

        Public Sub SetInputsData(vLuts() As ILut, vSelectedLutIndex As Integer, vRangeLut As Range, vByteArray() As Byte, vThermoArray() As Point, vPaletteByteArray(,) As Byte, vThermalScanInterrupted As Boolean, vRangeLutChanged As Boolean)

            Luts = vLuts
            SelectedLutIndex = vSelectedLutIndex
            RangeLut = vRangeLut
            ' Example: `RangeLut` Min=2, Max=5 gives `RangeT` from `Luts(2).LowItem.T` to
            ' `Luts(5).HighItem.T`. A Nothing `vLuts` or an index out of range throws here, after
            ' `Luts`, `SelectedLutIndex` and `RangeLut` have already been overwritten.
            RangeT = New Range(vLuts(vRangeLut.Min).LowItem.T, vLuts(vRangeLut.Max).HighItem.T)

            RangeB = vLuts(vSelectedLutIndex).RangeS
            ' Arrays are stored by reference, so later changes the caller makes to them are
            ' visible through this instance.
            ByteArray = vByteArray
            ThermoArray = vThermoArray
            PaletteByteArray = vPaletteByteArray
            ThermalScanInterrupted = vThermalScanInterrupted
            RangeLutChanged = vRangeLutChanged

        End Sub

        ''' <summary>
        ''' Overwrites all six pass results at once; the misspelled `vSeletedLutIndexOnTrack` feeds
        ''' `SelectedLutIndexOnTrack`.
        ''' </summary>
        Public Sub SetCalculatedData(vDirection As LutIndexSelectDirection, vSeletedLutIndexOnTrack As Boolean, vThermalScanBegin As Boolean, vThermalScanEnd As Boolean, vThermalScanProgress As Integer, vNextSelectedLutIndex As Integer)

            Direction = vDirection
            SelectedLutIndexOnTrack = vSeletedLutIndexOnTrack
            ThermalScanBegin = vThermalScanBegin
            ThermalScanEnd = vThermalScanEnd
            ThermalScanProgress = vThermalScanProgress
            NextSelectedLutIndex = vNextSelectedLutIndex

        End Sub

        Public Sub SetOutputsData(vTempArray() As Short, vRGBArray() As Byte, vBrightArray() As Byte)    'bitmaps

            ' All three arrays are required: if any is Nothing, nothing is replaced and the
            ' previous outputs stay intact.
            If (vTempArray Is Nothing) Then Exit Sub
            If (vRGBArray Is Nothing) Then Exit Sub
            If (vBrightArray Is Nothing) Then Exit Sub

            ' Clearing first makes `Array.Resize` allocate a new array instead of reusing an
            ' equal-length existing one, so a reference someone took to the previous output is not
            ' overwritten by the copy.
            TempArray = Nothing
            Array.Resize(TempArray, vTempArray.Length)
            Array.Copy(vTempArray, TempArray, vTempArray.Length)

            RGBArray = Nothing
            Array.Resize(RGBArray, vRGBArray.Length)
            Array.Copy(vRGBArray, RGBArray, vRGBArray.Length)

            BrightArray = Nothing
            Array.Resize(BrightArray, vBrightArray.Length)
            Array.Copy(vBrightArray, BrightArray, vBrightArray.Length)

        End Sub

        ''' <summary>
        ''' Stores the references as given, with no null checks and no copying; a Nothing argument
        ''' clears that cache field.
        ''' </summary>
        Public Sub SetOutputsDataCache(vTempArrayCache() As Short, vRGBArrayCache() As Byte, vBrightArrayCache() As Byte, vThermalEmptyEx As Boolean)

            TempArrayCache = vTempArrayCache
            RGBArrayCache = vRGBArrayCache
            BrightArrayCache = vBrightArrayCache
            ThermalEmptyEx = vThermalEmptyEx

        End Sub

        ReadOnly Property ThermalEmpty As Boolean

            Get

                ' `BrightArray` is not considered. Example: after `SetOutputsData` with all three
                ' arrays and `ThermalEmptyEx` False, this is False; a later
                ' `SetOutputsDataCache(..., True)` makes it True.
                Return ((TempArray Is Nothing) OrElse (RGBArray Is Nothing)) OrElse (ThermalEmptyEx)

            End Get

        End Property

        Public Overrides Function ToString() As String

            If (Me.ByteArray Is Nothing) Then
                Return "[ByteArray Empty]"
            Else
                ' Pads the progress to three digits, e.g. 7 gives "007%"; this text is also what
                ' the debugger displays.
                Return String.Format("{0}%", Me.ThermalScanProgress.ToString("000"))
            End If

        End Function

    End Class

#End Region

#Region "STpoint, STpointF"
#If False Then ' STpoint is built from 016_DALDATORCore/src/Structures/STpoint.vb
    <StructLayout(LayoutKind.Sequential), DebuggerDisplay("S={S}; T={T}"), DebuggerNonUserCode()>
    Public Structure STpoint

        Public T As Integer
        Public S As Integer

        ''' <summary>
        ''' Arguments come S first, then T, while the fields are declared T first, so with
        ''' sequential layout T occupies the first slot in memory.
        ''' </summary>
        Public Sub New(ByVal vS As Integer, ByVal vT As Integer)
            T = vT
            S = vS
        End Sub

        Public Function ToString() As String
            Return "{S= " & S.ToString & ", T= " & T.ToString & "}"
        End Function

        ''' <summary>
        ''' A zero in either coordinate makes the point invalid, e.g. S=0, T=5 returns False.
        ''' </summary>
        Public Function IsValid() As Boolean
            Return S <> 0 AndAlso T <> 0
        End Function

        ''' <summary>
        ''' S becomes X and T becomes Y.
        ''' </summary>
        Public Function ToPoint() As Point
            Return New Point(Me.S, Me.T)
        End Function

    End Structure
#End If

#If False Then ' STpointF is built from 016_DALDATORCore/src/Structures/STpoint.vb
    <StructLayout(LayoutKind.Sequential), DebuggerDisplay("Dbl: S={S}; T={T}"), DebuggerNonUserCode()>
    Public Structure STpointF

        Public T As Double
        Public S As Double

        Public Sub New(ByVal vS As Double, ByVal vT As Double)
            T = vT
            S = vS
        End Sub

        Public Function ToString() As String
            Return "{S= " & S.ToString & ", T= " & T.ToString & "}"
        End Function

        Public Function ToPointF() As PointF
            ' Each Double is narrowed to Single, so precision beyond Single is dropped.
            Return New PointF(CSng(Me.S), CSng(Me.T))
        End Function

        Public Function IsValid() As Boolean
            Return S <> 0.0R AndAlso T <> 0.0R
        End Function

    End Structure
#End If


#End Region

#Region "PixelEx"

#If False Then ' PixelEx is built from 016_DALDATORCore/src/Structures/PixelEx.vb
    <StructLayout(LayoutKind.Sequential), DebuggerDisplay("B={Brightness}")>
    Public Structure PixelEx
        Implements IPixelEx

        Private _vBrightnessByte As Byte
        Private _vBrightnessInt As Integer
        Private _vIndex As Integer
        Private _vX As Integer
        Private _vY As Integer
        Private _vR As Integer
        Private _vG As Integer
        Private _vB As Integer

        ''' <summary>
        ''' Brightness and R, G, B remain zero.
        ''' </summary>
        Public Sub New(vX As Integer, vY As Integer, vIndex As Integer)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
        End Sub

        ''' <summary>
        ''' Builds a gray pixel: R, G and B all receive the brightness byte.
        ''' </summary>
        Public Sub New(vX As Integer, vY As Integer, vIndex As Integer, vBrightness As Byte)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
            _vBrightnessByte = vBrightness
            _vR = _vBrightnessByte
            _vG = _vBrightnessByte
            _vB = _vBrightnessByte
        End Sub

        Public Sub New(vX As Integer, vY As Integer, vIndex As Integer, vR As Byte, vG As Byte, vB As Byte)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
            ' Brightness is the RGB average, rounded by `CInt` (half to even). Example:
            ' 10+20+31=61, 61/3≈20.33, which gives 20. The maximum 765/3=255 still fits a byte.
            _vBrightnessInt += vR
            _vBrightnessInt += vG
            _vBrightnessInt += vB
            _vBrightnessInt = CInt(_vBrightnessInt / 3)
            _vBrightnessByte = CByte(_vBrightnessInt)
            _vR = vR
            _vG = vG
            _vB = vB
        End Sub

        ''' <summary>
        ''' Only the brightness byte changes; R, G, B and the integer brightness keep their earlier
        ''' values.
        ''' </summary>
        Public Sub SetBrightness(value As Byte) Implements IPixelEx.SetBrightness
            _vBrightnessByte = value
        End Sub

        ''' <summary>
        ''' Orders pixels by brightness alone. Whenever this pixel is brighter than the other, it
        ''' also sets the shared `SpotBrightnessSortable` flag, which this method never resets.
        ''' </summary>
        Public Function CompareTo(vPixelEx As PixelEx) As Integer Implements IComparable(Of PixelEx).CompareTo
            Dim Result As Integer = 0
            Result = _vBrightnessByte.CompareTo(vPixelEx.Brightness)
            If (Result > 0) Then
                Helper.Constants.SpotBrightnessSortable = True
            End If
            Return Result
        End Function

        ''' <summary>
        ''' The byte brightness is widened and compared with the Single threshold; equality
        ''' satisfies neither operator.
        ''' </summary>
        Public Shared Operator >(ByVal vPixelEx As PixelEx, ByVal vThreshold As Single) As Boolean
            Return vPixelEx.Brightness > vThreshold
        End Operator

        Public Shared Operator <(ByVal vPixelEx As PixelEx, ByVal vThreshold As Single) As Boolean
            Return vPixelEx.Brightness < vThreshold
        End Operator

        Public ReadOnly Property Brightness As Byte Implements IPixelEx.Brightness
            Get
                Return _vBrightnessByte
            End Get
        End Property

        Public ReadOnly Property Index As Integer Implements IPixelEx.Index
            Get
                Return _vIndex
            End Get
        End Property

        Public ReadOnly Property X As Integer Implements IPixelEx.X
            Get
                Return _vX
            End Get
        End Property

        Public ReadOnly Property Y As Integer Implements IPixelEx.Y
            Get
                Return _vY
            End Get
        End Property

        Public ReadOnly Property R As Byte Implements IPixelEx.R
            Get
                Return CByte(_vR)
            End Get
        End Property

        Public ReadOnly Property G As Byte Implements IPixelEx.G
            Get
                Return CByte(_vG)
            End Get
        End Property

        Public ReadOnly Property B As Byte Implements IPixelEx.B
            Get
                Return CByte(_vB)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Structure
#End If

#End Region

#Region "OsiRamAndPointArraysData"
#If False Then ' OsiRamAndPointArraysData is built from 016_DALDATORCore/src/Structures/OsiRamAndPointArraysData.vb
    <DebuggerNonUserCode()>
    Public Structure OsiRamAndPointArraysData
        Implements IDisposableEx

        Private _ramPointArrays As List(Of OsiChannelPointCollection)
        Private _ramData As OsiRamData
        Private _IsDisposed As Boolean

        ''' <summary>
        ''' The `OsiRamData` call throws if the control is Nothing, closed, or has any channel whose
        ''' point array is not blocked, because the check argument is True.
        ''' </summary>
        Public Sub New(ByVal sourceControl As IOsiControl)

            Me._ramData = New OsiRamData(sourceControl, OsiRamPointsRange.AllPoints, True)

            Me._ramPointArrays = New List(Of OsiChannelPointCollection)
            Dim m_CopyPointArray As OsiChannelPointCollection
            For I = 0 To sourceControl.OsiChannelCount - 1
                m_CopyPointArray = sourceControl.OsiChannel(I).Points
                Dim sourcePointArray = sourceControl.OsiChannel(I).Points
                ' Builds a new `OsiChannelPointCollection` from points 0..Count-1 of the channel,
                ' and the list keeps that new collection rather than the channel's own `Points`.
                m_CopyPointArray = New OsiChannelPointCollection(m_CopyPointArray.ToArray(0, m_CopyPointArray.Count - 1, False, False, 0.0))
                sourcePointArray = Nothing
                Me._ramPointArrays.Add(m_CopyPointArray)
            Next

            ' Read once before the loop from `_ramData`, which was measured on the source points,
            ' so it keeps the unshifted X. Example: first sample X=1500 makes a point at 1500
            ' become 0 and one at 1750 become 250.
            Dim ramFirstSample As OsiPointF = Me.RamFirstSample
            For A = 0 To Me._ramPointArrays.Count - 1
                Dim point As OsiPointF
                For i = 0 To Me._ramPointArrays(A).Count - 1
                    point = Me._ramPointArrays(A)(i, False, 0.0)

                    point.X -= ramFirstSample.X

                    ' The adjusted point is written back through the same indexer it was read
                    ' from.
                    Me._ramPointArrays(A)(i, False, 0.0) = point
                Next
                ' Flushes memory after each channel, not once at the end.
                Call MemoryEx.FlushMemory()
            Next

        End Sub

        Public ReadOnly Property RamPointArrays() As List(Of OsiChannelPointCollection)

            Get

                Return Me._ramPointArrays

            End Get

        End Property

        Public ReadOnly Property RamFirstSample() As OsiPointF
            Get
                Return Me._ramData.RamFirstSample
            End Get
        End Property

        Public ReadOnly Property RamLastSample() As OsiPointF
            Get
                Return Me._ramData.RamLastSample
            End Get
        End Property

        Public ReadOnly Property RamSampleCount() As Integer
            Get
                Return Me._ramData.RamSampleCount
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Me._ramData.IsEmpty
            End Get
        End Property

        ReadOnly Property RamStartDate As Date

            Get

                Return Me._ramData.RamStartDate

            End Get

        End Property

        ReadOnly Property RamEndDate As Date

            Get

                Return Me._ramData.RamEndDate

            End Get

        End Property
        ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed

            Get

                Return Me._IsDisposed

            End Get

        End Property

        ''' <summary>
        ''' With disposing False, nothing is released but the instance is still marked disposed. Any
        ''' later call then skips the release block entirely.
        ''' </summary>
        Friend Sub Dispose(ByVal disposing As Boolean)

            If (Me._IsDisposed = False) Then

                If (disposing = True) Then

                    If (Me._ramPointArrays IsNot Nothing) Then

                        For i = 0 To Me._ramPointArrays.Count - 1

                            ' Each collection is disposed and its slot cleared before the list is
                            ' emptied, so no list entry is left pointing at a disposed collection.
                            Me._ramPointArrays(i).Dispose()
                            Me._ramPointArrays(i) = Nothing

                        Next
                        Me._ramPointArrays.Clear()
                        Me._ramPointArrays = Nothing

                    End If

                    Call MemoryEx.FlushMemory()

                End If

            End If

            Me._IsDisposed = True

        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

    End Structure
#End If
#End Region

#Region "OsiRamData"
#If False Then ' OsiRamData is built from 016_DALDATORCore/src/Structures/OsiRamData.vb
    <DebuggerNonUserCode()>
    Public Structure OsiRamData

        Private _ramFirstSample As OsiPointF
        Private _ramLastSample As OsiPointF
        Private _ramSampleCount As Integer
        Private _ramStartDate As Date
        Private _ramEndDate As Date
        Private _ctr As Boolean
        Private _ramFirstSampleIndex As Integer
        Private _ramLastSampleIndex As Integer

        ''' <summary>
        ''' Throws for a Nothing control or a closed control and, when checking is enabled, for any
        ''' channel whose point array is not blocked, because enumeration must not change while the
        ''' points are read.
        ''' </summary>
        Public Sub New(ByVal sourceControl As IOsiControl,
                       ByVal pointsRange As OsiRamPointsRange,
                       Optional ByVal checkWhetherPointArrayIsBlocked As Boolean = True)

            'check param
            If (sourceControl Is Nothing) Then
                Throw New ExNullParamException("sourceControl")
            End If

            If (sourceControl.IsOpen = False) Then
                Throw New ExOsiClosedException()
            End If

            If (checkWhetherPointArrayIsBlocked = True) Then
                For Each chindex As IOsiChannel In sourceControl.OsiChannels
                    If (chindex.Points.RemoveBlocked = False) Then
                        Throw New Exception(
                        "PointArray must must be blocked. To block it use IOsiControl.Block/UnBlockPointArray. Reason: Enumeration changing is forbidden.")

                    End If
                Next
            End If

            ' Marks a constructed instance: `IsEmpty` is True only for a default `OsiRamData` that
            ' never ran this constructor.
            Me._ctr = True

            ' get first and last samples
            If (pointsRange = OsiRamPointsRange.ZoomedPoints) Then
                ' When either neighbor index is -1, control skips to the shared code below with
                ' `_ramSampleCount` still 0. That yields the empty result with both indices -1.
                Dim sampleIndex1 As Integer = sourceControl.GetRangeXminNeighborPointIndex()
                Dim sampleIndex2 As Integer = sourceControl.GetRangeXmaxNeighborPointIndex()

                If (sampleIndex1 <> -1 AndAlso sampleIndex2 <> -1) Then

                    Dim channelIndex1 As Integer = 0
                    Dim channelIndex2 As Integer = sourceControl.OsiChannelCount - 1
                    Dim osiChannelInstance1 As IOsiChannel = sourceControl.OsiChannel(channelIndex1)
                    Dim osiChannelInstance2 As IOsiChannel = sourceControl.OsiChannel(channelIndex2)
                    Dim pointToDate As Date = osiChannelInstance1.RangeXstartDate
                    _ramFirstSampleIndex = sampleIndex1
                    _ramLastSampleIndex = sampleIndex2
                    ' Example: indices 10 and 59 give 50 samples; if channel 1 holds only 40
                    ' points, the loop cuts this to 40 and sets the last index to 10+40-1=49.
                    _ramSampleCount = sampleIndex2 - sampleIndex1 + 1
                    If (_ramSampleCount > 0) Then
                        For CI_BAK As Integer = 1 To sourceControl.OsiChannelCount - 1
                            If (_ramSampleCount > sourceControl.OsiChannel(CI_BAK).Points.Count) Then
                                _ramSampleCount = sourceControl.OsiChannel(CI_BAK).Points.Count
                                _ramLastSampleIndex = _ramFirstSampleIndex + _ramSampleCount - 1
                            End If
                        Next
                    End If


                    ' The first sample is taken from the first channel and the last sample from
                    ' the last channel. Dates are `RangeXstartDate` plus each sample's X in
                    ' milliseconds, and the early Return skips the min/max scan below.
                    Me._ramFirstSample = osiChannelInstance1.Points(sampleIndex1, False, 0.0)
                    Me._ramLastSample = osiChannelInstance2.Points(sampleIndex2, False, 0.0)
                    Me._ramStartDate = pointToDate
                    Me._ramStartDate = Me._ramStartDate.AddMilliseconds(Me._ramFirstSample.X)
                    Me._ramEndDate = pointToDate
                    Me._ramEndDate = Me._ramEndDate.AddMilliseconds(Me._ramLastSample.X)
                    Return

                End If

            Else

                ' The sample count is the smallest point count over all channels, so every index
                ' below it exists in each channel.
                _ramSampleCount = sourceControl.OsiChannel(0).Points.Count
                If (_ramSampleCount > 0) Then
                    For CI_BAK As Integer = 1 To sourceControl.OsiChannelCount - 1
                        If (_ramSampleCount > sourceControl.OsiChannel(CI_BAK).Points.Count) Then
                            ' Resize, if point count is different
                            _ramSampleCount = sourceControl.OsiChannel(CI_BAK).Points.Count
                        End If
                    Next
                End If
            End If

            Dim firstOsiChannel As IOsiChannel = sourceControl.OsiChannel(0)
            Dim lastOsiChannel As IOsiChannel = sourceControl.OsiChannel(sourceControl.OsiChannelCount - 1)
            ' Both dates here are based on `RangeXstartDatebase`, whereas the zoomed branch uses
            ' `RangeXstartDate`.
            Dim ramStartDate As Date = firstOsiChannel.RangeXstartDatebase
            Dim ramEndDate As Date = ramStartDate
            ramEndDate = ramEndDate.AddMilliseconds(firstOsiChannel.RangeX.Diff())

            ' With no samples, the dates span the first channel's X range (base plus `RangeX.Diff`
            ' milliseconds), and both sample indices are -1.
            If (Me._ramSampleCount = 0) Then
                Me._ramFirstSample = Nothing
                Me._ramLastSample = Nothing
                Me._ramStartDate = ramStartDate
                Me._ramEndDate = ramEndDate
                _ramFirstSampleIndex = -1
                _ramLastSampleIndex = -1
                Return
            End If

            ' initialize min value
            Dim minFirstSample As New OsiPointF()
            minFirstSample.X = Double.MaxValue

            ' initialize max value
            Dim minLastSample As New OsiPointF()
            minLastSample.X = Double.MinValue
            ' PointCount der einzelnen Kanäle überprüfen
            For c = 0 To sourceControl.OsiChannelCount - 1
                ' The step equals count-1, so each channel visits only its first and last index.
                ' Example: count 5 gives step 4, visiting i=0 and 4; counts of 1 or 2 use step 1.
                Dim CI_BAK As Integer = Me._ramSampleCount - 1
                If (CI_BAK <= 1) Then CI_BAK = 1

                For i = 0 To Me._ramSampleCount - 1 Step CI_BAK
                    If (i < sourceControl.OsiChannel(c).PointCount) Then
                        Dim osiPointF As OsiPointF = sourceControl.OsiChannel(c).Points(i, False, 0.0)

                        ' Despite its name, `minLastSample` ends up holding the largest X found,
                        ' and `minFirstSample` the smallest, across all channels.
                        If (osiPointF.X < minFirstSample.X) Then minFirstSample = osiPointF
                        If (osiPointF.X > minLastSample.X) Then minLastSample = osiPointF
                    End If
                Next
            Next


            Me._ramFirstSample = minFirstSample
            Me._ramLastSample = minLastSample

            Me._ramStartDate = ramStartDate.AddMilliseconds(minFirstSample.X)
            Me._ramEndDate = ramStartDate.AddMilliseconds(minLastSample.X)
            ' The full-range result always covers indices 0 to count-1.
            _ramFirstSampleIndex = 0
            _ramLastSampleIndex = Me._ramSampleCount - 1

        End Sub

        Public ReadOnly Property RamFirstSample() As OsiPointF
            Get
                Return Me._ramFirstSample
            End Get
        End Property

        Public ReadOnly Property RamLastSample() As OsiPointF
            Get
                Return Me._ramLastSample
            End Get
        End Property

        Public ReadOnly Property RamSampleCount() As Integer
            Get
                Return Me._ramSampleCount
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return (Me._ctr = False)
            End Get
        End Property

        Public ReadOnly Property RamStartDate() As Date
            Get
                Return Me._ramStartDate
            End Get
        End Property

        Public ReadOnly Property RamEndDate() As Date
            Get
                Return Me._ramEndDate
            End Get
        End Property

        Public ReadOnly Property RamFirstSampleIndex() As Integer
            Get
                Return Me._ramFirstSampleIndex
            End Get
        End Property

        Public ReadOnly Property RamLastSampleIndex() As Integer
            Get
                Return Me._ramLastSampleIndex
            End Get
        End Property

    End Structure
#End If
#End Region

End Namespace
