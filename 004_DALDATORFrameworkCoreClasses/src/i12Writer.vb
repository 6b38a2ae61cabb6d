Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Partial Public Class i12Writer
    Implements Ii12Writer
    Implements IDisposableEx

#Region "Constructor & Destructor"
    Public Sub New()

    End Sub

    Public Sub New(ByVal fullFilename As String)
        Me.Open(fullFilename)
    End Sub

    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed

    ''' <summary>
    '''     frees all object created by this class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.IsDisposed Then
            If disposing Then
                ' Dispose other disposable objects.
                Me.Close()
            End If

            ' Release unmanaged resources.
        End If

        _IsDisposed = True
    End Sub

    ''' <summary>
    '''     has public access to dispose this object. (see <seealso cref="IDisposable" />)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose of unmanaged resources.
        Dispose(True)

        ' Suppress call to finalize. 
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Fields & Properties"
    Private _FileNr As Integer
    Private _FullFilename As String
    Private _Channel2Flag As i12Channel2Flag
#End Region

#Region "Methods"
    Public Sub Close() Implements Ii12Writer.Close
        ' Closing a writer that is not open does nothing.
        If Not Me.IsOpend Then Exit Sub
        FileClose(_FileNr)
        _FileNr = -1
        _FullFilename = Nothing
    End Sub

    Public ReadOnly Property IsOpend() As Boolean Implements Ii12Writer.IsOpend
        Get
            If _FileNr = -1 Then
                Return False
            ElseIf IO.File.Exists(_FullFilename) = False Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    '''     Writes the i12-header to the file. Each property functions will be called automatically.
    '''     If header.UseCC = True, only the last measurement value will be written to the file!
    ''' </summary>
    ''' <param name="header">Contains th i12-header information</param>
    ''' <remarks>
    '''     - If header-usecc = True, only the last measurement value will be written to the file!
    ''' </remarks>
    Public Sub WriteHeader(ByVal header As i12HeaderData) Implements Ii12Writer.WriteHeader
        Dim UseCC As Boolean = header.UseCC
        ' UseCC is switched off while the fields are read and is restored in Finally, even if a
        ' write throws.
        header.SetUseCC(False)

        Try
            ' Must run first: it stores _Channel2Flag, which IsPI6000 reads in every later write.
            Me.WriteDevicesNrs(header.DevicesNrs, header.Channel2Flag)
            Me.WriteCount(CInt(header.Count))
            Me.WriteStartDate(header.StartDate)
            Me.WriteEndDate(header.EndDate)
            ' Count must already be final. The format marker is placed right after the last sample
            ' record, e.g. 2 devices and 10 samples give 100+198+11+11 = 320.
            Me.Writei12Format(header.DevicesNrs, CInt(header.Count), header.i12Format)

            For i As Integer = 1 To header.DevicesNrs
                Me.WriteAddress(i, header.Address(i))
                Me.WriteMaximum(i, header.Maximum(i))
                Me.WriteMinimum(i, header.Minimum(i))
                Me.WriteName(header.DevicesNrs, CInt(header.Count), i, header.Name(i))
                Me.WriteSerialNr(header.DevicesNrs, CInt(header.Count), i, header.SerialNr(i))
                Me.WriteT90(i, header.T90(i))
                Me.WriteTCL(i, header.Tcl(i))
                Me.WriteUnit(i, header.Unit(i))
            Next i
        Finally
            header.SetUseCC(UseCC)
        End Try
    End Sub

    ''' <summary>
    '''     Writes the online header into the file
    ''' </summary>
    ''' <param name="devicesNrs"></param>
    ''' <param name="channel2Flag"></param>
    ''' <remarks>
    '''     For downward compatibility reasons, the devicesnr will be converted
    '''     in and from a device specific code, depending on the channel2Flag
    '''     -- device information should always be used as real devices nr
    ''' </remarks>
    Public Sub WriteDevicesNrs(ByVal devicesNrs As String, ByVal channel2Flag As i12Channel2Flag) Implements Ii12Writer.WriteDevicesNrs
        _Channel2Flag = channel2Flag
        Dim device As Integer = CInt(devicesNrs)
        ' Under the PI6000 flag, IsPI6000 rewrites device to 2 by reference, whatever was passed
        ' in.
        IsPI6000(device)
        devicesNrs = device
        ' Written as text at byte 1. Count starts at byte 2, so only a one-digit value keeps its
        ' own byte.
        Seek(_FileNr, 1)
        FilePut(_FileNr, devicesNrs, , False)
    End Sub

    Public ReadOnly Property Channel2Flag() As i12Channel2Flag
        Get
            Return _Channel2Flag
        End Get
    End Property

    Public Sub WriteCount(ByVal count As Integer) Implements Ii12Writer.WriteCount
        ' Count is an Integer and takes bytes 2 to 5.
        Seek(_FileNr, 2)
        FilePut(_FileNr, count)
    End Sub

    Public Sub WriteStartDate(ByVal startDate As Date) Implements Ii12Writer.WriteStartDate
        Seek(_FileNr, 6)
        FilePut(_FileNr, startDate)
    End Sub

    Public Sub WriteEndDate(ByVal endDate As Date) Implements Ii12Writer.WriteEndDate
        Seek(_FileNr, 14)
        FilePut(_FileNr, endDate)
    End Sub

    ''' <summary>
    '''     Writes the file format into the header-info
    ''' </summary>
    Public Sub Writei12Format(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal i12Format As FileFormat) Implements Ii12Writer.Writei12Format
        IsPI6000(devicesNrs)
        Dim position As Long = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        position += 11 'head i12 000001P0
        Seek(_FileNr, position)
        FilePut(_FileNr, i12Format.ToString, , False)
    End Sub

    ''' <summary>
    '''     Writes address to i12
    ''' </summary>
    ''' <param name="deviceNr">Any PI6000 within the one measuremt file </param>
    ''' <param name="address">Address in Hex (only if letter C is found)</param>
    ''' <remarks>Some i12 cars has a Val=Single, and some of Val=Short. Therefore Val=Single is standart</remarks>
    Public Sub WriteAddress(ByVal deviceNr As Integer, ByVal address As String) Implements Ii12Writer.WriteAddress
        ' In PI6000 files, header fields of device 3 are skipped.
        If deviceNr = 3 AndAlso IsPI6000(, ) Then Exit Sub

        Dim value As Short
        ' Parsed as hex only when it contains "C", e.g. "1C" gives 28 while "12" gives 12.
        If address IsNot Nothing AndAlso address.Length > 0 AndAlso address.IndexOf(CStr("C")) <> -1 Then
            value = Val(CStr("&H" & address))
        Else
            value = CInt(Val(address))
        End If
        ' Each device has a 30-byte header block from byte 22: maximum 22, minimum 26, T90 30, TCL
        ' 38, unit 46, address 47.
        Seek(_FileNr, 47 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, value)
    End Sub

    ''' <summary>
    '''     Writes maximum of deviceNr (PI6000)
    ''' </summary>
    ''' <param name="deviceNr">Any PI6000 within the one measuremt file </param>
    ''' <param name="maximum">Maximum-value </param>
    ''' <remarks>Some i12 cars has a maximum=Single, and some of maximum=Short. Therefore maximum=Single is standart</remarks>
    Public Sub WriteMaximum(ByVal deviceNr As Integer, ByVal maximum As Single) Implements Ii12Writer.WriteMaximum
        If deviceNr = 3 AndAlso IsPI6000() Then Exit Sub
        Seek(_FileNr, 22 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, maximum)
    End Sub

    ''' <summary>
    '''     Writes minimum of deviceNr (PI6000)
    ''' </summary>
    ''' <param name="deviceNr">Any PI6000 within the one measuremt file </param>
    ''' <param name="minimum">Minimum-value  </param>
    ''' <remarks>Some i12 cars has a minimum=Single, and some of minimum=Short. Therefore minimum=Single is standart</remarks>
    Public Sub WriteMinimum(ByVal deviceNr As Integer, ByVal minimum As Single) Implements Ii12Writer.WriteMinimum
        If deviceNr = 3 AndAlso IsPI6000() Then Exit Sub
        Seek(_FileNr, 26 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, minimum)
    End Sub

    Public Sub WriteName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer, ByVal name As String) Implements Ii12Writer.WriteName
        ' "And" rather than "AndAlso" makes IsPI6000 always run, which forces devicesNrs to 2
        ' before the position is computed.
        If deviceNr = 3 And IsPI6000(devicesNrs) Then Exit Sub

        Dim s_name As String = StringEx.AddSpaceToString(name, 16)
        Dim Position As Long = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        Position += 11 'head i12 000001P0
        Position += 6 'time info "07782,001666,004166,001888,005083,004833,004333,00*"
        ' Example with 2 devices, 10 samples and device 2: 320 + 6 + 16 = 342.
        Position += 16 * (deviceNr - 1) 'Channel name
        Seek(_FileNr, Position)
        FilePut(_FileNr, s_name, , False)
    End Sub

    Public Sub WriteSerialNr(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer, ByVal serialNr As String) Implements Ii12Writer.WriteSerialNr
        If deviceNr = 3 And IsPI6000(devicesNrs) Then Exit Sub

        Dim s_serial As String = StringEx.AddSpaceToString(serialNr, 5)
        Dim position As Long = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        position += 11 'head i12 000001P0
        position += 6 'time info "07782,001666,004166,001888,005083,004833,004333,00*"
        ' Serials follow all channel names. With 2 devices and 10 samples, serials start at 320 +
        ' 6 + 32 = 358, in 5-byte slots.
        position += 16 * devicesNrs 'Channel names
        position += 5 * (deviceNr - 1) 'Channel serials
        Seek(_FileNr, position)
        FilePut(_FileNr, s_serial, , False)
    End Sub

    Public Sub WriteT90(ByVal deviceNr As Integer, ByVal t90 As String) Implements Ii12Writer.WriteT90
        If deviceNr = 3 AndAlso IsPI6000() Then Exit Sub
        t90 = StringEx.AddSpaceToString(t90, 7)
        Seek(_FileNr, 30 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, t90, , False)
    End Sub

    Public Sub WriteTCL(ByVal deviceNr As Integer, ByVal tCL As String) Implements Ii12Writer.WriteTCL
        If deviceNr = 3 AndAlso IsPI6000() Then Exit Sub
        tCL = StringEx.AddSpaceToString(tCL, 7)
        Seek(_FileNr, 38 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, tCL, , False)
    End Sub

    Public Sub WriteUnit(ByVal deviceNr As Integer, ByVal unit As String) Implements Ii12Writer.WriteUnit
        If deviceNr = 3 AndAlso IsPI6000() Then Exit Sub
        ' Only one byte lies before the address at 47, so "°C" is reduced to "C". A Nothing unit
        ' throws here.
        unit = unit.Replace("°", Nothing)
        Seek(_FileNr, 46 + (30 * (deviceNr - 1)))
        FilePut(_FileNr, unit, , False)
    End Sub

    Public Sub WriteSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, ByVal sampleData As i12SampleData) Implements Ii12Writer.WriteSample
        ' IsPI6000 always runs here too, so under PI6000 devicesNrs becomes 2 for the position
        ' below.
        If deviceNr = 3 And IsPI6000(devicesNrs, deviceNr) Then Exit Sub

        Dim relativDate As String = Chr(sampleData.RelativeDate)
        Dim temperature As Single = sampleData.Temperature
        Dim measuringTime As Integer = sampleData.MeasuringTime
        Dim emissivity As Short = sampleData.Emissivity

        ' Records are 11 bytes (1 char, Single, Integer, Short), ordered by sample and then
        ' device. For example, sample 3 of device 2 with 2 devices is at 100+44+11 = 155.
        Dim position As Long = (100 + (devicesNrs * 11 * (measuringNr - 1.0)) + ((deviceNr - 1) * 11))
        Seek(_FileNr, position)
        FilePut(_FileNr, relativDate, , False)
        FilePut(_FileNr, temperature)
        FilePut(_FileNr, measuringTime)
        FilePut(_FileNr, emissivity)
    End Sub

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Both parameters are ByRef: callers' variables are changed to 2 devices and device 3 becomes
    ''' 2. The result depends only on _Channel2Flag.
    ''' </summary>
    Private Function IsPI6000(Optional ByRef devicesNrs As Integer = Nothing, Optional ByRef deviceNr As Integer = Nothing) As Boolean
        Select Case _Channel2Flag
            Case i12Channel2Flag.PI6000
                devicesNrs = 2
                If deviceNr = 3 Then deviceNr = 2
                Return True
            Case Else : Return False
        End Select
    End Function

#End Region

End Class
