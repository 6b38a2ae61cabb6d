' Holds the header of an i12 measurement: device count, sample count, start and end dates, file
' format, a Channel2Flag, and per-device arrays of name, serial number, range, address, unit, T90
' and Tcl. Every constructor ends in createInstance. The values come either straight from the
' caller, channel by channel from an Ii12Reader, or from a header read through the reader and then
' narrowed to a sample range. Indexed getters take a 1-based device number and read array slot
' deviceNr - 1. While UseCC is True, which createInstance always sets, the getters reinterpret the
' extra devices according to Channel2Flag; SetUseCC(False) makes them return the stored values.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Converters
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' DebuggerDisplay calls ToString, so the debugger shows device count, sample count and format. The
''' ExpandableObjectConverter lets a property grid unfold the header's members.
''' </summary>
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class i12HeaderData

    ''' <summary>
    ''' creates a new instance of the i12HeaderData-class
    ''' </summary>
    Public Sub New( _
                   ByVal devicesNrs As Integer, _
                   ByVal count As Integer, _
                   ByVal name() As String, _
                   ByVal serialNr() As String, _
                   ByVal maximum() As Single, _
                   ByVal minimum() As Single, _
                   ByVal startDate As Date, _
                   ByVal endDate As Date, _
                   ByVal address() As String, _
                   ByVal unit() As String, _
                   ByVal t90() As String, _
                   ByVal tcl() As String, _
                   ByVal channel2Flag As i12Channel2Flag, _
                   ByVal i12Format As FileFormat)
        ' Every construction path goes through createInstance, so the same fields are filled and
        ' UseCC is switched on in one place.
        createInstance(devicesNrs, count, name, serialNr, maximum, minimum, startDate, endDate, address, unit, t90, tcl, channel2Flag, i12Format)
    End Sub

    ''' <summary>
    ''' Reads the full header first, then checks both sample numbers against 1..Count. An
    ''' out-of-range value throws ArgumentOutOfRangeException naming the offending argument.
    ''' </summary>
    Public Sub New(ByVal i12Reader As Ii12Reader, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer)
        Dim tmp As i12HeaderData = i12Reader.ReadHeader
        Dim indexBounds As New Structures.Range(1, CInt(tmp.Count))
        Dim sampleBounds As New Structures.Range(startSampleNr, endSampleNr)
        If Not indexBounds.Contains(startSampleNr) Then Throw New ArgumentOutOfRangeException("startSampleNr")
        If Not indexBounds.Contains(endSampleNr) Then Throw New ArgumentOutOfRangeException("endSampleNr")
        ' Reverse is applied when Diff is negative. The samples read below use Math.Min and
        ' Math.Max of the raw arguments, so passing start and end in either order reads the same
        ' samples.
        If sampleBounds.Diff < 0 Then sampleBounds = sampleBounds.Reverse

        Dim startDate As Date = tmp.StartDate
        Dim endDate As Date = tmp.EndDate
        Dim count As Integer = CInt(tmp.Count)

        ' A range that spans the whole file keeps the header's own dates and Count; a single
        ' sample gets its own date and a Count of 1.
        If sampleBounds.Diff >= 0 Then
            ' Only a range narrower than the whole file is re-dated. The start date is converted
            ' from the sample read with 1 at the lower sample number, and the end date from the
            ' sample read with DevicesNrs at the higher one. Example: a sampleBounds Diff of 10,
            ' below the file's own Diff, gives count = 10 + 1 = 11.
            If sampleBounds.Diff < indexBounds.Diff Then
                startDate = i12Reader.FromMeasuringtimeToDate(tmp, i12Reader.ReadSample(tmp.DevicesNrs, 1, Math.Min(startSampleNr, endSampleNr), True))
                endDate = i12Reader.FromMeasuringtimeToDate(tmp, i12Reader.ReadSample(tmp.DevicesNrs, tmp.DevicesNrs, Math.Max(startSampleNr, endSampleNr), True))
                count = Math.Abs(sampleBounds.Diff) + 1
            End If
        End If

        ' Reads tmp's Friend fields rather than its properties, so the stored arrays and flag go
        ' in without any UseCC remapping. The arrays are passed as references and end up shared
        ' with tmp.
        With tmp
            'adjust if needed
            createInstance(._DevicesNrs, _
                           count, _
                           ._Name, _
                           ._SerialNr, _
                           ._Maximum, _
                           ._Minimum, _
                           startDate, _
                           endDate, _
                           ._Address, _
                           ._Unit, _
                           ._T90, _
                           ._Tcl, _
                           ._Channel2Flag, _
                           ._i12Format)
        End With
    End Sub

    ''' <summary>
    ''' creates a new instance of the i12HeaderData-class
    ''' </summary>
    Public Sub New(ByVal i12Reader As Ii12Reader)
        ' The device and sample counts are read first because every per-device array is sized from
        ' the device count, and ReadName, ReadSerialNr and Readi12Format also take both counts.
        With i12Reader
            Dim address() As String = Nothing
            Dim maximum() As Single = Nothing
            Dim minimum() As Single = Nothing
            Dim nameTmp() As String = Nothing
            Dim serialNrTmp() As String = Nothing
            Dim t90() As String = Nothing
            Dim tcl() As String = Nothing
            Dim unit() As String = Nothing

            Dim deviceCount As Integer = CInt(.ReadDevicesNrs) 'number of devices
            Dim count As Integer = .ReadCount 'ReadSampleCount
            ' ReDim Preserve on a Nothing array simply allocates deviceCount slots. With a device
            ' count of 0 the upper bound is -1, which gives empty arrays, and every loop below
            ' runs zero times.
            ReDim Preserve address(deviceCount - 1) 'address        e.g. 01
            ReDim Preserve maximum(deviceCount - 1) 'maximum        e.g. 123.52
            ReDim Preserve minimum(deviceCount - 1) 'minimum        e.g. -13,12
            ReDim Preserve nameTmp(deviceCount - 1) 'name           e.g. ECO
            ReDim Preserve serialNrTmp(deviceCount - 1) 'serialNr       e.g. POD-0096-05
            ReDim Preserve t90(deviceCount - 1) 't90
            ReDim Preserve tcl(deviceCount - 1) 'tcl
            ReDim Preserve unit(deviceCount - 1) 'unit         e.g. °C

            ' The reader takes 1-based channel numbers while the array slots are 0-based, hence
            ' channelNr - 1 in each loop.
            For channelNr As Integer = 1 To deviceCount
                address(channelNr - 1) = .ReadAddress(channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                maximum(channelNr - 1) = .ReadMaximum(channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                minimum(channelNr - 1) = .ReadMinimum(channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                nameTmp(channelNr - 1) = .ReadName(deviceCount, count, channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                serialNrTmp(channelNr - 1) = .ReadSerialNr(deviceCount, count, channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                t90(channelNr - 1) = .ReadT90(channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                tcl(channelNr - 1) = .ReadTCL(channelNr)
            Next
            For channelNr As Integer = 1 To deviceCount
                unit(channelNr - 1) = .ReadUnit(channelNr)
            Next
            ' The dates, Channel2Flag and file format are read as arguments here. VB evaluates
            ' arguments left to right, so these reads happen after all per-channel reads.
            createInstance(deviceCount, _
                           count, _
                           nameTmp, _
                           serialNrTmp, _
                           maximum, _
                           minimum, _
                           .ReadStartDate, _
                           .ReadEndDate, _
                           address, _
                           unit, _
                           t90, _
                           tcl, _
                           .ReadChannel2Flag, _
                           .Readi12Format(deviceCount, count))
        End With
    End Sub

    ''' <summary>
    ''' fills an instance of the i12HeaderData_Class
    ''' </summary>
    Public Sub createInstance( _
                   ByVal devicesNrs As Integer, _
                   ByVal count As Integer, _
                   ByVal name() As String, _
                   ByVal serialNr() As String, _
                   ByVal maximum() As Single, _
                   ByVal minimum() As Single, _
                   ByVal startDate As Date, _
                   ByVal endDate As Date, _
                   ByVal address() As String, _
                   ByVal unit() As String, _
                   ByVal t90() As String, _
                   ByVal tcl() As String, _
                   ByVal channel2Flag As i12Channel2Flag, _
                   ByVal i12Format As FileFormat)
        ' This method is public, so an existing instance can be refilled. The arrays are stored as
        ' given, not copied, so later changes to the caller's arrays show through this header.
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
        ' Every fill turns UseCC back on, undoing any earlier SetUseCC(False) on the same
        ' instance.
        _UseCC = True
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("devices={0}, samples={1}, file={2}", DevicesNrs, Count, i12Format.ToString)
    End Function

    Friend _DevicesNrs As Integer
    Public ReadOnly Property DevicesNrs As Integer
        Get
            Return _DevicesNrs
        End Get
    End Property
    Friend _Count As Long
    Public ReadOnly Property Count As Long
        Get
            Return _Count
        End Get
    End Property
    Friend _Name() As String
    ''' <summary>
    ''' Default property, so header(n) means header.Name(n). With UseCC on, the stored name may be
    ''' decorated with a bracketed label chosen from Channel2Flag and the device number; with UseCC
    ''' off, the stored name is returned as is.
    ''' </summary>
    Default Public ReadOnly Property Name(ByVal deviceNr As Integer) As String
        Get
            Dim tmp As String = String.Empty
            If UseCC Then
                'adjust name if color-camera
                Select Case Channel2Flag
                    Case i12Channel2Flag.None
                        'skip
                    Case i12Channel2Flag.RT, i12Channel2Flag.GT, i12Channel2Flag.FF

                        ' For RT, GT and FF the stored name may carry a {R, {G or {F marker. Each
                        ' marker found is removed, and when several occur the last one checked (F,
                        ' then G, then R) sets tmpFlag.
                        Dim name1 As String = _Name(deviceNr - 1)
                        Dim tmpFlag As i12Channel2Flag = i12Channel2Flag.None

                        If name1.IndexOf("{R") > -1 Then
                            name1 = name1.Replace("{R", String.Empty)
                            tmpFlag = i12Channel2Flag.RT
                        End If
                        If name1.IndexOf("{G") > -1 Then
                            name1 = name1.Replace("{G", String.Empty)
                            tmpFlag = i12Channel2Flag.GT
                        End If
                        If name1.IndexOf("{F") > -1 Then
                            name1 = name1.Replace("{F", String.Empty)
                            tmpFlag = i12Channel2Flag.FF
                        End If
                        name1 = Trim(name1)
                        Dim testChannel2Flag As i12Channel2Flag

                        testChannel2Flag = tmpFlag
                        ' Device 1 takes its label from the marker in its own name; every other
                        ' device takes the label of the header's Channel2Flag. If device 1's name
                        ' has no marker, tmp stays empty and the result ends in empty brackets.
                        If deviceNr > 1 Then testChannel2Flag = Channel2Flag

                        Select Case testChannel2Flag
                            Case i12Channel2Flag.FF
                                tmp = Helper.Messages.FF
                            Case i12Channel2Flag.GT
                                tmp = Helper.Messages.GT
                            Case i12Channel2Flag.RT
                                tmp = Helper.Messages.RT
                        End Select
                        ' Returns early, so the containment check at the end never applies here.
                        ' Example: device 1 stored as "ECO {R" comes back as "ECO [" followed by
                        ' the RT message and "]".
                        Return String.Format("{0} [{1}]", name1, tmp)
                    ' PI6000_ABY gives devices 1 to 3 fixed labels, and device 3 then reads device
                    ' 1's stored name. Any other device number gets no label.
                    Case i12Channel2Flag.PI6000_ABY
                        Select Case deviceNr
                            Case 1
                                tmp = Helper.Messages.PI6000_Result
                            Case 2
                                tmp = Helper.Messages.PI6000_Wanted
                            Case 3
                                tmp = Helper.Messages.PI6000_Y
                                deviceNr = 1
                        End Select
                    ' The remaining flags label only devices after the first, and any flag not
                    ' listed here gets the Unknown label.
                    Case Else
                        If deviceNr > 1 Then
                            Select Case Channel2Flag
                                Case i12Channel2Flag.None
                                    'skip
                                Case i12Channel2Flag.ReflectoMeter
                                    tmp = Helper.Messages.ReflectoMeter
                                Case i12Channel2Flag.SignalIntensity
                                    tmp = Helper.Messages.SignalIntensity
                                Case i12Channel2Flag.Tint
                                    tmp = Helper.Messages.Tint
                                Case Else
                                    tmp = Helper.Messages.Unknown
                            End Select
                        End If
                End Select
            End If
            ' The label is appended only when the stored name does not already contain it,
            ' compared case-insensitively. An empty or Nothing stored name is replaced by the
            ' label alone. Example: stored "ECO" on device 2 with Tint gives "ECO [" followed by
            ' the Tint message and "]".
            If Not String.IsNullOrEmpty(tmp) Then
                If String.IsNullOrEmpty(_Name(deviceNr - 1)) Then Return tmp

                If Not _Name(deviceNr - 1).ToLower.Contains(tmp.ToLower) Then
                    Return String.Format("{0} [{1}]", _Name(deviceNr - 1), tmp)
                End If
            End If
            Return _Name(deviceNr - 1)
        End Get
    End Property

    Friend _SerialNr() As String
    ''' <summary>
    ''' With UseCC on and any Channel2Flag except None, every device after the first reports device
    ''' 1's serial number.
    ''' </summary>
    Public ReadOnly Property SerialNr(ByVal deviceNr As Integer) As String
        Get
            If UseCC Then
                If deviceNr > 1 Then
                    Select Case Channel2Flag
                        Case i12Channel2Flag.None
                            'skip
                        Case Else
                            deviceNr = 1
                    End Select
                End If
            End If
            ' A deviceNr below 1 or past the array length throws IndexOutOfRangeException at this
            ' array access; the same holds for the other indexed getters.
            Return _SerialNr(deviceNr - 1)
        End Get
    End Property
    Friend _Maximum() As Single

    ''' <summary>
    ''' Supplies fixed display ranges for the extra channels, and any type text other than exactly
    ''' "Maximum" counts as a minimum request. Device 3 under PI6000_ABY spans 0 to 100. Device 2
    ''' spans 0 to 100 for Tint and ReflectoMeter, and 0 to 150 for SignalIntensity. Every other
    ''' combination returns [default].
    ''' </summary>
    Friend Function GetMaxMin(ByVal deviceNr As Integer, ByVal type As String, ByVal [default] As Single) As Single
        Dim isMaximum As Boolean = type = "Maximum"
        Dim tmp As Integer = 0

        Select Case deviceNr
            Case 3
                Select Case Channel2Flag
                    Case i12Channel2Flag.PI6000_ABY
                        If isMaximum Then Return 100
                        Return 0
                End Select
            Case 2
                Select Case Channel2Flag
                    Case i12Channel2Flag.Tint
                        tmp = 0
                        If isMaximum Then
                            Return 100
                        Else
                            ' For a Tint minimum, a stored unit of exactly "F" returns
                            ' Pyrometry.Basics.GetF(0) instead of 0. This match is case-sensitive,
                            ' unlike the one in Unit.
                            Select Case _Unit(deviceNr - 1)
                                Case "F"
                                    Return Classes.Pyrometry.Basics.GetF(tmp)
                                Case Else
                                    Return tmp
                            End Select
                        End If
                    Case i12Channel2Flag.SignalIntensity
                        If isMaximum Then
                            Return 150
                        Else
                            Return 0
                        End If
                    Case i12Channel2Flag.ReflectoMeter
                        If isMaximum Then
                            Return 100
                        Else
                            Return 0
                        End If
                End Select
        End Select
        Return [default]
    End Function


    ''' <summary>
    ''' Device 1 returns the stored maximum, as does every device when UseCC is off or Channel2Flag
    ''' is None. Other devices go through GetMaxMin with the stored value as the fallback.
    ''' </summary>
    Public ReadOnly Property Maximum(ByVal deviceNr As Integer) As Single
        Get

            If UseCC Then
                If deviceNr > 1 Then
                    Select Case Channel2Flag
                        Case i12Channel2Flag.None
                            'skip
                        Case Else
                            Return GetMaxMin(deviceNr, "Maximum", _Maximum(deviceNr - 1))
                    End Select
                End If
            End If
            Return _Maximum(deviceNr - 1)
        End Get
    End Property
    Friend _Minimum() As Single
    ''' <summary>
    ''' Mirrors Maximum, passing "Minimum" to GetMaxMin.
    ''' </summary>
    Public ReadOnly Property Minimum(ByVal deviceNr As Integer) As Single
        Get
            If UseCC Then
                If deviceNr > 1 Then
                    Select Case Channel2Flag
                        Case i12Channel2Flag.None
                            'skip
                        Case Else
                            Return GetMaxMin(deviceNr, "Minimum", _Minimum(deviceNr - 1))
                    End Select
                End If
            End If
            Return _Minimum(deviceNr - 1)
        End Get
    End Property
    Friend _StartDate As Date
    Public ReadOnly Property StartDate As Date
        Get
            Return _StartDate
        End Get
    End Property
    Friend _EndDate As Date
    Public ReadOnly Property EndDate As Date
        Get
            Return _EndDate
        End Get
    End Property
    Friend _Address() As String
    ''' <summary>
    ''' Uses the same redirection as SerialNr: with UseCC on and a Channel2Flag other than None,
    ''' every device after the first shares device 1's address.
    ''' </summary>
    Public ReadOnly Property Address(ByVal deviceNr As Integer) As String
        Get
            If UseCC Then
                If deviceNr > 1 Then
                    Select Case Channel2Flag
                        Case i12Channel2Flag.None
                            'skip
                        Case Else
                            deviceNr = 1
                    End Select
                End If
            End If
            Return _Address(deviceNr - 1)
        End Get
    End Property
    Friend _Unit() As String
    ''' <summary>
    ''' With UseCC on, device 3 under PI6000_ABY reports "%" without reading the stored array, and a
    ''' stored C or F in either case becomes °C or °F. Anything else, and every unit when UseCC is
    ''' off, comes back unchanged.
    ''' </summary>
    Public ReadOnly Property Unit(ByVal deviceNr As Integer) As String
        Get
            If UseCC Then
                If deviceNr = 3 AndAlso Channel2Flag = i12Channel2Flag.PI6000_ABY Then
                    Return "%"
                End If
                Select Case _Unit(deviceNr - 1).ToLower
                    'adjust unit to °C and °F
                    Case "C".ToLower
                        Return "°C"
                    Case "F".ToLower
                        Return "°F"
                End Select
            End If
            Return _Unit(deviceNr - 1)
        End Get
    End Property
    Friend _T90() As String
    ''' <summary>
    ''' Under PI6000_ABY with UseCC on, device 3 reads device 1's T90; Tcl below does the same.
    ''' </summary>
    Public ReadOnly Property T90(ByVal deviceNr As Integer) As String
        Get
            If UseCC Then
                If deviceNr = 3 AndAlso Channel2Flag = i12Channel2Flag.PI6000_ABY Then
                    deviceNr = 1
                End If
            End If
            Return _T90(deviceNr - 1)
        End Get
    End Property
    Friend _Tcl() As String
    Public ReadOnly Property Tcl(ByVal deviceNr As Integer) As String
        Get
            If UseCC Then
                If deviceNr = 3 AndAlso Channel2Flag = i12Channel2Flag.PI6000_ABY Then
                    deviceNr = 1
                End If
            End If
            Return _Tcl(deviceNr - 1)
        End Get
    End Property
    Friend _Channel2Flag As i12Channel2Flag
    Public ReadOnly Property Channel2Flag As i12Channel2Flag
        <DebuggerNonUserCode()> Get
            Return _Channel2Flag
        End Get
    End Property

    Friend _i12Format As FileFormat
    Public ReadOnly Property i12Format() As FileFormat
        Get
            Return _i12Format
        End Get
    End Property
    Friend _UseCC As Boolean
    ''' <summary>
    ''' Switches the Channel2Flag remapping in the indexed getters on or off until the next
    ''' createInstance call.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub SetUseCC(ByVal value As Boolean)
        _UseCC = value
    End Sub
    Public ReadOnly Property UseCC As Boolean
        <DebuggerNonUserCode()> Get
            Return _UseCC
        End Get
    End Property
End Class
End Namespace
