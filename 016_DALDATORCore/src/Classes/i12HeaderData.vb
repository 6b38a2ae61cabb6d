' Holds the header of an i12 recording: the channel and sample counts, start and end dates, file
' format, and per-channel arrays indexed by channel number minus one. Every constructor ends in
' createInstance, which stores the values as given and turns channel mapping (UseCC) on. One
' constructor reads the header field by field from an Ii12Reader. Another clips an already read
' header to a range of sample numbers and recomputes its dates and count. While UseCC is on and
' Channel2Flag is not None, the getters give secondary channels channel 1's data or fixed labels
' and bounds. SetUseCC(False) makes every getter return the stored values.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports System.Diagnostics
Imports System.ComponentModel
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.Pyrometry
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Helper

Namespace Classes
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    <DebuggerDisplay("{ToString}")> _
    Public Class i12HeaderData

#Region "declarations"
        ''' <summary>
        ''' Number of channels; each per-channel array below must hold this many entries, because
        ''' the getters index them by channel number minus one.
        ''' </summary>
        Friend _DevicesNrs As Integer
        ''' <summary>
        ''' Held as Long, although every constructor and createInstance pass an Integer.
        ''' </summary>
        Friend _Count As Long
        ''' <summary>
        ''' Stored names; the Name property may append or substitute a mapped channel label.
        ''' </summary>
        Friend _Name() As String 'read from file start sample 1 only
        Friend _SerialNr() As String 'read from file start sample 1 only
        ''' <summary>
        ''' Stored limits; the Maximum and Minimum properties may replace them for secondary
        ''' channels.
        ''' </summary>
        Friend _Maximum() As Single
        Friend _Minimum() As Single
        Friend _StartDate As DateTime
        Friend _EndDate As DateTime
        Friend _Address() As String
        ''' <summary>
        ''' Stored unit codes; the Unit property turns C and F into degree symbols while UseCC is
        ''' on.
        ''' </summary>
        Friend _Unit() As String '!CAUTION! Breaking change! formerly name String(*!) enum is used
        Friend _T90() As String
        Friend _Tcl() As String
        ''' <summary>
        ''' Selects how secondary channels are interpreted; None switches off every mapping in the
        ''' getters except the C/F unit rewrite.
        ''' </summary>
        Friend _Channel2Flag As i12Channel2Flag
        Friend _i12Format As FileFormat
        ''' <summary>
        ''' Every createInstance call resets this to True; SetUseCC overrides it afterwards.
        ''' </summary>
        Friend _UseCC As Boolean
#End Region
#Region "constructors"

        ''' <summary> Creates a new instance of the HeaderData class. </summary>
        Public Sub New(ByVal devicesNrs As Integer, _
                       ByVal count As Integer, _
                       ByVal name() As String, _
                       ByVal serialNr() As String, _
                       ByVal maximum() As Single, _
                       ByVal minimum() As Single, _
                       ByVal startDate As System.DateTime, _
                       ByVal endDate As System.DateTime, _
                       ByVal address() As String, _
                       ByVal unit() As String, _
                       ByVal t90() As String, _
                       ByVal tcl() As String, _
                       ByVal channel2Flag As i12Channel2Flag, _
                       ByVal i12Format As FileFormat)
            ' The arrays are stored as references, not copied, and nothing here checks that their
            ' lengths match devicesNrs.
            createInstance(devicesNrs, count, name, serialNr, maximum, minimum, startDate, _
                   endDate, address, unit, t90, tcl, channel2Flag, i12Format)
        End Sub

        ''' <summary>    
        ''' Creates a new instance of the HeaderData class.    
        ''' </summary>    
        ''' <param name="i12Reader">The i12Reader object.</param>    
        Public Sub New(ByVal i12Reader As INTERFACEs.Ii12Reader, ByVal startSampleNr As Integer, _
        ByVal endSampleNr As Integer)
            'HINT: startSampleNr and endSampleNr: always see header as time might be reduced below
            Dim header As i12HeaderData = i12Reader.ReadHeader
            ' Valid sample numbers run from 1 to the file's full sample count.
            Dim validRange As New Range(1, CInt(header.Count))

            'HINT: new always reversed support
            Dim thisRange As New Range(startSampleNr, endSampleNr) 'be open here

            ' Each bound is checked on its own, and the exception names the parameter that lies
            ' outside the file.
            If Not validRange.Contains(startSampleNr) Then
                Throw New ArgumentOutOfRangeException("startSampleNr")
            End If

            If Not validRange.Contains(endSampleNr) Then
                Throw New ArgumentOutOfRangeException("endSampleNr")
            End If

            'control on direction
            If thisRange.Diff() < 0 Then
                ' A range given high to low is flipped, so callers may pass the bounds in either
                ' order; the date reads below use Math.Min and Math.Max for the same reason.
                thisRange = thisRange.Reverse()
            End If

            'HINT: if selected time interval, date shift needs to be calculated
            Dim startDate As DateTime = header.StartDate
            Dim endDate As DateTime = header.EndDate
            Dim count As Integer = CInt(header.Count)
            ' Only a strict sub-range recomputes dates and count; selecting the whole file keeps
            ' the header's own start date, end date and count.
            If (thisRange.Diff() >= 0) AndAlso (thisRange.Diff() < validRange.Diff()) Then

                ' The start date comes from channel 1's sample at the lower bound and the end date
                ' from the last channel's sample at the upper bound; the reader converts both from
                ' measuring time.
                startDate = i12Reader.FromMeasuringtimeToDate(header, _
                i12Reader.ReadSample(header.DevicesNrs, 1, Math.Min(startSampleNr, endSampleNr), True))
                endDate = i12Reader.FromMeasuringtimeToDate(header, _
                i12Reader.ReadSample(header.DevicesNrs, header.DevicesNrs, Math.Max(startSampleNr, endSampleNr), True))
                ' This is the inclusive sample count: a Diff of 9 or -9 gives 10 samples.
                count = Math.Abs(thisRange.Diff()) + 1

            End If

            With header
                ' Copies the header's raw fields, not its mapped properties, so mapped labels are
                ' not baked into the stored names and limits; the arrays stay shared with the
                ' header object.
                createInstance(._DevicesNrs, count, ._Name, ._SerialNr, ._Maximum, ._Minimum, startDate, _
                       endDate, ._Address, ._Unit, ._T90, ._Tcl, ._Channel2Flag, ._i12Format)
            End With
        End Sub

        ''' <summary>    
        ''' Creates a new instance of the HeaderData class.    
        ''' </summary>    
        ''' <param name="i12Reader">The i12Reader object.</param>
        Public Sub New(ByVal i12Reader As INTERFACEs.Ii12Reader)
            ' Each array starts as Nothing, and Array.Resize below creates it with devicesNrs
            ' elements.
            Dim address() As String = Nothing
            Dim maximum() As Single = Nothing
            Dim minimum() As Single = Nothing
            Dim name() As String = Nothing
            Dim serialNr() As String = Nothing
            Dim t90() As String = Nothing
            Dim tcl() As String = Nothing
            Dim unit() As String = Nothing

            With i12Reader
                ' Channel and sample counts are read first because the name, serial number and
                ' format reads need them.
                Dim devicesNrs As Integer = CInt(.ReadDevicesNrs)
                Dim count As Integer = .ReadCount

                Array.Resize(address, devicesNrs)
                Array.Resize(maximum, devicesNrs)
                Array.Resize(minimum, devicesNrs)
                Array.Resize(name, devicesNrs)
                Array.Resize(serialNr, devicesNrs)
                Array.Resize(t90, devicesNrs)
                Array.Resize(tcl, devicesNrs)
                Array.Resize(unit, devicesNrs)
                ' Reader calls take 1-based channel numbers while the arrays are 0-based, hence
                ' index i - 1; with zero channels the arrays stay empty and no loop runs.
                For i = 1 To devicesNrs
                    address(i - 1) = .ReadAddress(i)
                Next

                For i = 1 To devicesNrs
                    maximum(i - 1) = .ReadMaximum(i)
                Next

                For i = 1 To devicesNrs
                    minimum(i - 1) = .ReadMinimum(i)
                Next

                For i = 1 To devicesNrs
                    name(i - 1) = .ReadName(devicesNrs, count, i)
                Next

                For i = 1 To devicesNrs
                    serialNr(i - 1) = .ReadSerialNr(devicesNrs, count, i)
                Next

                For i = 1 To devicesNrs
                    t90(i - 1) = .ReadT90(i)
                Next

                For i = 1 To devicesNrs
                    tcl(i - 1) = .ReadTCL(i)
                Next

                For i = 1 To devicesNrs
                    unit(i - 1) = .ReadUnit(i)
                Next

                ' Dates, the second-channel flag and the format come straight from the reader; the
                ' format read also receives the channel and sample counts.
                createInstance(devicesNrs, count, name, serialNr, maximum, minimum, .ReadStartDate, _
                               .ReadEndDate, address, unit, t90, tcl, .ReadChannel2Flag, _
                               .Readi12Format(devicesNrs, count))
            End With
        End Sub
#End Region

#Region "methods"

        ''' <summary>
        ''' This method is public, so it can also overwrite an existing instance. Doing so replaces
        ''' every field and sets UseCC back to True, which discards an earlier SetUseCC(False).
        ''' </summary>
        Public Sub createInstance(ByVal devicesNrs As Integer, _
                                  ByVal count As Integer, _
                                  ByVal name() As String, _
                                  ByVal serialNr() As String, _
                                  ByVal maximum() As Single, _
                                  ByVal minimum() As Single, _
                                  ByVal startDate As System.DateTime, _
                                  ByVal endDate As System.DateTime, _
                                  ByVal address() As String, _
                                  ByVal unit() As String, _
                                  ByVal t90() As String, _
                                  ByVal tcl() As String, _
                                  ByVal channel2Flag As i12Channel2Flag, _
                                  ByVal i12Format As FileFormat)
            _DevicesNrs = devicesNrs
            _Count = count
            _Name = name
            _SerialNr = serialNr
            _Maximum = maximum
            _Minimum = minimum
            _StartDate = startDate
            _EndDate = endDate
            _Address = address
            _Unit = unit
            _T90 = t90
            _Tcl = tcl
            _Channel2Flag = channel2Flag
            _i12Format = i12Format
            _UseCC = True 'default
        End Sub

        Public Overrides Function ToString() As String
            ' DebuggerDisplay shows this text: channel count, sample count and file format.
            Return String.Format("devices={0}, samples={1}, file={2}", DevicesNrs, Count, i12Format.ToString)
        End Function

        ''' <summary> Sets the UseCC information. </summary>
        <DebuggerNonUserCode()> Public Sub SetUseCC(ByVal value As Boolean)
            _UseCC = value
        End Sub

#End Region

#Region "properties"
        ''' <summary> Gets the Devices Number. </summary>
        Public ReadOnly Property DevicesNrs() As Integer
            Get
                Return _DevicesNrs
            End Get
        End Property

        ''' <summary> Gets the Sample counter. </summary>
        Public ReadOnly Property Count() As Long
            Get
                Return _Count
            End Get
        End Property

        ''' <summary> Gets the Start DateTime. </summary>
        Public ReadOnly Property StartDate() As DateTime
            Get
                Return _StartDate
            End Get
        End Property

        ''' <summary> Gets the End DateTime. </summary>
        Public ReadOnly Property EndDate() As DateTime
            Get
                Return _EndDate
            End Get
        End Property

        ''' <summary> Gets the channel name.
        ''' <param name="deviceNr">The device number.</param></summary>
        Default Public ReadOnly Property Name(ByVal deviceNr As Integer) As String
            Get
                ' CC_Name stays empty unless a mapping applies, and an empty value makes the
                ' getter return the stored name of deviceNr unchanged.
                Dim CC_Name As String = String.Empty
                If UseCC AndAlso (Channel2Flag <> i12Channel2Flag.None) Then
                    Select Case Channel2Flag
                        ' PI6000_ABY labels channels 1 to 3 only; any other channel number keeps
                        ' its stored name.
                        Case i12Channel2Flag.PI6000_ABY
                            Select Case deviceNr
                                Case 1 'main
                                    CC_Name = Messages.PI6000_Result
                                Case 2 'main-set
                                    CC_Name = Messages.PI6000_Wanted
                                Case 3 'third channel
                                    CC_Name = Messages.PI6000_Y
                                    ' Channel 3 borrows channel 1's stored name, so the Y label is
                                    ' combined with the main channel's name below.
                                    deviceNr = 1
                            End Select
                        Case i12Channel2Flag.RT, i12Channel2Flag.GT, i12Channel2Flag.FF

                            ' For RT, GT and FF the stored name may carry a marker {R, {G or {F,
                            ' which is removed before display.
                            Dim temp As String = _Name(deviceNr - 1)
                            Dim idx As i12Channel2Flag = i12Channel2Flag.None
                            ' All markers present are removed, but the last check that matches
                            ' sets idx, so {F outranks {G, which outranks {R.
                            If temp.IndexOf("{R") > -1 Then
                                temp = temp.Replace("{R", String.Empty)
                                idx = i12Channel2Flag.RT
                            End If
                            If temp.IndexOf("{G") > -1 Then
                                temp = temp.Replace("{G", String.Empty)
                                idx = i12Channel2Flag.GT
                            End If
                            If temp.IndexOf("{F") > -1 Then
                                temp = temp.Replace("{F", String.Empty)
                                idx = i12Channel2Flag.FF
                            End If

                            temp = Trim(temp)

                            Dim tempIdx As i12Channel2Flag = idx
                            ' Channel 1 is labelled from its own marker, while higher channels are
                            ' labelled from the header's Channel2Flag whatever marker they carry.
                            If deviceNr > 1 Then 'old asume fixed at second instead of sub lookup of flag type for each file
                                tempIdx = Channel2Flag
                            End If

                            Select Case tempIdx
                                Case i12Channel2Flag.FF
                                    CC_Name = Messages.FF
                                Case i12Channel2Flag.GT
                                    CC_Name = Messages.GT
                                Case i12Channel2Flag.RT
                                    CC_Name = Messages.RT
                            End Select

                            ' Returns at once as name plus label in brackets and skips the
                            ' containment check below; e.g. stored Oven {G on channel 1 gives Oven
                            ' followed by the GT label in brackets.
                            Name = String.Format("{0} [{1}]", temp, CC_Name)
                            Exit Property
                        Case Else
                            ' Other flags leave channel 1 as stored and label every higher
                            ' channel; a flag without a known label gets Messages.Unknown.
                            If deviceNr > 1 Then
                                Select Case Channel2Flag
                                    Case i12Channel2Flag.ReflectoMeter
                                        CC_Name = Messages.ReflectoMeter
                                    Case i12Channel2Flag.SignalIntensity
                                        CC_Name = Messages.SignalIntensity
                                    Case i12Channel2Flag.Tint
                                        CC_Name = Messages.Tint
                                    Case Else
                                        CC_Name = Messages.Unknown
                                End Select
                            End If
                    End Select

                End If

                ' The label replaces an empty or Nothing stored name. It is appended in brackets
                ' unless the stored name already contains it (compared case-insensitively); e.g.
                ' stored Furnace with label Tint gives Furnace [Tint], while Furnace Tint stays as
                ' is.
                If Not String.IsNullOrEmpty(CC_Name) Then
                    'only set channels if mapping is enabled
                    If String.IsNullOrEmpty(_Name(deviceNr - 1)) Then
                        Name = CC_Name
                    ElseIf Not _Name(deviceNr - 1).ToLower.Contains(CC_Name.ToLower) Then
                        Name = String.Format("{0} [{1}]", _Name(deviceNr - 1), CC_Name)
                    Else
                        Name = _Name(deviceNr - 1)
                    End If
                Else
                    Name = _Name(deviceNr - 1)
                End If

            End Get
        End Property

        ''' <summary> Gets the Serial Number.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property SerialNr(ByVal deviceNr As Integer) As String
            Get
                ' With mapping on, every secondary channel reports channel 1's serial number.
                If UseCC AndAlso (deviceNr > 1) AndAlso (Channel2Flag <> i12Channel2Flag.None) Then
                    deviceNr = 1 'use same name (serial nr)
                End If
                SerialNr = _SerialNr(deviceNr - 1)
            End Get
        End Property

        ''' <summary> Gets the maximum value of the channel.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property Maximum(ByVal deviceNr As Integer) As Single
            Get
                ' Only secondary channels with mapping on consult GetMaxMin, which falls back to
                ' the stored limit passed as default.
                If UseCC AndAlso (deviceNr > 1) AndAlso (Channel2Flag <> i12Channel2Flag.None) Then
                    Maximum = GetMaxMin(deviceNr, "Maximum", _Maximum(deviceNr - 1))
                Else
                    Maximum = _Maximum(deviceNr - 1)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gives fixed bounds for mapped channels: channel 3 of PI6000_ABY spans 0 to 100, and
        ''' channel 2 spans 0 to 100 for Tint and ReflectoMeter and 0 to 150 for SignalIntensity.
        ''' Every other combination of channel and flag returns default.
        ''' </summary>
        Friend Function GetMaxMin(ByVal deviceNr As Integer, ByVal type As String, ByVal [default] As Single) As Single
            Dim max As Integer
            ' Any type other than exactly Maximum is treated as a request for the minimum.
            Dim useMax As Boolean = (type = "Maximum")

            Select Case deviceNr
                Case 3
                    Select Case Channel2Flag
                        Case i12Channel2Flag.PI6000_ABY
                            If useMax Then
                                Return 100.0F
                            Else
                                Return 00.0F
                            End If
                    End Select
                Case 2
                    Select Case Channel2Flag
                        Case i12Channel2Flag.Tint
                            max = 0
                            If useMax Then
                                Return 100.0F
                            Else
                                ' The Tint minimum of 0 goes through Basics.GetF when channel 2's
                                ' stored unit is exactly F. This match is case-sensitive, unlike
                                ' the one in the Unit property. The maximum of 100 is never
                                ' converted.
                                Dim tempUnit As String = _Unit(deviceNr - 1)
                                If tempUnit = "F" Then
                                    Return Pyrometry.Basics.GetF(max)
                                Else
                                    Return max
                                End If
                            End If

                        Case i12Channel2Flag.SignalIntensity
                            If useMax Then
                                Return 150.0F
                            Else
                                Return 00.0F
                            End If
                        Case i12Channel2Flag.ReflectoMeter
                            If useMax Then
                                Return 100.0F
                            Else
                                Return 00.0F
                            End If
                    End Select
            End Select
            Return [default]
        End Function

        ''' <summary> Gets the minimum value of the channel.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property Minimum(ByVal deviceNr As Integer) As Single
            Get
                ' Mirrors Maximum, asking GetMaxMin for the lower bound.
                If UseCC AndAlso (deviceNr > 1) AndAlso (Channel2Flag <> i12Channel2Flag.None) Then
                    Minimum = GetMaxMin(deviceNr, "Minimum", _Minimum(deviceNr - 1))
                Else
                    Minimum = _Minimum(deviceNr - 1)
                End If
            End Get
        End Property

        ''' <summary> Gets the address of the channel.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property Address(ByVal deviceNr As Integer) As String
            Get
                ' As with SerialNr, secondary channels report channel 1's address while mapping is
                ' on.
                If UseCC AndAlso (deviceNr > 1) AndAlso (Channel2Flag <> i12Channel2Flag.None) Then
                    deviceNr = 1
                End If
                Address = _Address(deviceNr - 1)
            End Get
        End Property

        ''' <summary> Gets the Unit.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property Unit(ByVal deviceNr As Integer) As String
            Get
                ' The unit rewrite needs only UseCC, not a Channel2Flag, so C and F show as °C and
                ' °F even when the flag is None.
                If UseCC Then
                    ' Channel 3 of PI6000_ABY is a percentage and ignores its stored unit.
                    If (deviceNr = 3) AndAlso (Channel2Flag = i12Channel2Flag.PI6000_ABY) Then
                        Return "%"
                    End If

                    ' The match is case-insensitive, and any other unit string is returned as
                    ' stored; a Nothing entry makes ToLower throw NullReferenceException.
                    Dim temp As String = _Unit(deviceNr - 1).ToLower
                    If temp = "C".ToLower Then
                        Return "°C"
                    ElseIf temp = "F".ToLower Then
                        Return "°F"
                    End If
                End If

                Unit = _Unit(deviceNr - 1)
            End Get
        End Property

        ''' <summary> Gets the T90 time.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property T90(ByVal deviceNr As Integer) As String
            Get
                ' Every other channel, including channel 2 of PI6000_ABY, reads its own entry.
                If UseCC AndAlso (deviceNr = 3) AndAlso (Channel2Flag = i12Channel2Flag.PI6000_ABY) Then
                    deviceNr = 1 'use main T90 and Tcl
                End If
                T90 = _T90(deviceNr - 1)
            End Get
        End Property

        ''' <summary> Gets the Tcl time.
        ''' <param name="deviceNr">The device number.</param></summary>
        Public ReadOnly Property Tcl(ByVal deviceNr As Integer) As String
            Get
                If UseCC AndAlso (deviceNr = 3) AndAlso (Channel2Flag = i12Channel2Flag.PI6000_ABY) Then
                    deviceNr = 1 'use main T90 and Tcl
                End If
                Tcl = _Tcl(deviceNr - 1)
            End Get
        End Property

        ''' <summary> Gets the second channel flag. If enambled first channel will be used with
        ''' correct interprited name and unit</summary>
        Public ReadOnly Property Channel2Flag() As i12Channel2Flag
            <DebuggerNonUserCode()> Get
                Return _Channel2Flag
            End Get
        End Property

        ''' <summary> Gets the format. </summary>
        Public ReadOnly Property i12Format() As FileFormat
            Get
                Return _i12Format
            End Get
        End Property

        ''' <summary> Gets a UseCC information. </summary>
        Public ReadOnly Property UseCC As Boolean
            <DebuggerNonUserCode()> Get
                Return _UseCC
            End Get
        End Property

#End Region

    End Class
End Namespace
