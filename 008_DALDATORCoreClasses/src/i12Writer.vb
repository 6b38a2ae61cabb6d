' Writes an i12 file in VB binary mode by seeking to fixed one-based byte positions, so fields can
' be written in any order. The file starts with the device count at byte 1, then the sample count
' and the start and end dates; each device has a 30-byte block starting at byte 22; samples are
' 11-byte records from byte 100, grouped by sample and then by device; a trailer after the last
' sample holds the format, the names and the serial numbers. When Channel2Flag is PI6000, IsPI6000
' treats the file as having two devices and skips device-3 writes. WriteDevicesNrs must run first
' because it stores that flag.
Partial Public Class i12Writer
  Implements INTERFACEs.Ii12Writer, INTERFACEs.IDisposableEx
  ''' <summary>
  ''' A value of -1 marks that no file is open; Open sets a real number, and Close resets it to -1.
  ''' </summary>
  Private _FileNr As Integer = -1
  Private _FullFilename As String
  Private _Channel2Flag As Enums.i12Channel2Flag

  Public Sub New()
  End Sub
  Public Sub New(ByVal fullFilename As String)
     Open(fullFilename)
   End Sub

#Region " IDisposable"
  Private _IsDisposed As Boolean
  Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
    Get
      Return _IsDisposed
    End Get
  End Property
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me._IsDisposed Then
      If disposing Then
        Close()
      End If
    End If
    Me._IsDisposed = True
  End Sub
  Public Sub Dispose() Implements System.IDisposable.Dispose
    Dispose(True)
    System.GC.SuppressFinalize(Me)
  End Sub
#End Region

#Region " IO "
  ''' <summary>
  ''' Opens the file for writing in binary mode; the record positions passed to Seek start at 1.
  ''' </summary>
  Public Sub Open(ByVal fullFilename As String) Implements INTERFACEs.Ii12Writer.Open
    ' Closing first releases any file opened earlier, so one writer can be reopened on a new path.
    ' LockWrite keeps other handles from writing to the file while it is open.
    Close()
    _FileNr = FreeFile()
    FileOpen(_FileNr, fullFilename, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
    _FullFilename = fullFilename
  End Sub
  Public Sub Close() Implements INTERFACEs.Ii12Writer.Close
    If Not IsOpend Then Return
    FileClose(_FileNr)
    _FileNr = -1
    _FullFilename = Nothing
  End Sub
  Public ReadOnly Property IsOpend() As Boolean Implements INTERFACEs.Ii12Writer.IsOpend
    Get
      If _FileNr = -1 Then Return False
      If Not System.IO.File.Exists(Me._FullFilename) Then Return False
      Return True
    End Get
  End Property
#End Region

#Region " Header "
  Public Sub WriteHeader(ByVal header As i12HeaderData) Implements INTERFACEs.Ii12Writer.WriteHeader
    ' UseCC is off while header values are read for writing, and the Finally restores it even if a
    ' write throws.
    Dim useCC As Boolean = header.UseCC : header.SetUseCC(False)
    Try
      ' Standard Kopfdatensätze schreiben
      WriteDevicesNrs(header.DevicesNrs, header.Channel2Flag)
      WriteCount(header.Count)
      WriteStartDate(header.StartDate)
      WriteEndDate(header.EndDate)
      ' Needs DevicesNrs and Count because the trailer sits behind the last sample record.
      Writei12Format(header.DevicesNrs, header.Count, header.i12Format)

      For device As Integer = 1 To header.DevicesNrs
        WriteAddress(device, header.Address(device))
        WriteMaximum(device, header.Maximum(device))
        WriteMinimum(device, header.Minimum(device))
        WriteName(header.DevicesNrs, header.Count, device, header.Name(device))
        WriteSerialNr(header.DevicesNrs, header.Count, device, header.SerialNr(device))
        WriteT90(device, header.T90(device))
        WriteTCL(device, header.Tcl(device))
        WriteUnit(device, header.Unit(device))
      Next
    Finally
      header.SetUseCC(useCC)
    End Try
  End Sub
  Public Sub WriteDevicesNrs(ByVal devicesNrs As String, ByVal channel2Flag As Enums.i12Channel2Flag) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteDevicesNrs
    _Channel2Flag = channel2Flag
    ' devicesNrs is a String here, so passing it ByRef converts it to Integer and copies the
    ' result back; under PI6000, "2" is what gets written at byte 1.
    IsPI6000(devicesNrs)
    Seek(_FileNr, 1)
    FilePut(_FileNr, devicesNrs, StringIsFixedLength:=False)
  End Sub
  Public ReadOnly Property Channel2Flag() As Enums.i12Channel2Flag Implements INTERFACEs.Ii12Writer.Channel2Flag
    Get
      Return _Channel2Flag
    End Get
  End Property
  Public Sub WriteCount(ByVal count As Integer) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteCount
    ' The 4-byte count fills bytes 2 to 5, so the 8-byte dates start at 6 and 14.
    Seek(_FileNr, 2)
    FilePut(_FileNr, count)
  End Sub
  Public Sub WriteStartDate(ByVal startDate As Date) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteStartDate
    Seek(_FileNr, 6)
    FilePut(_FileNr, startDate)
  End Sub
  Public Sub WriteEndDate(ByVal endDate As Date) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteEndDate
    Seek(_FileNr, 14)
    FilePut(_FileNr, endDate)
  End Sub
  Public Sub Writei12Format(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal i12Format As Enums.FileFormat) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.Writei12Format
    IsPI6000(devicesNrs)
    ' Finds the last device's record of the last sample. For example, 2 devices and 10 samples
    ' give 100 + 2*11*9 + 11 = 309, so the format starts at 320.
    Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
    pos += 11
    Seek(_FileNr, pos)
    FilePut(_FileNr, i12Format.ToString, StringIsFixedLength:=False)
  End Sub
#End Region

#Region " Header (Device-Section)"
  Public Sub WriteAddress(ByVal deviceNr As Integer, ByVal address As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteAddress
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    Dim addressValue As Int16
    If Not address Is Nothing AndAlso address.Length > 0 AndAlso address.IndexOf("C") <> -1 Then
      ' An address containing "C" is parsed as hexadecimal, so "1C" becomes 28; any other address
      ' is read as decimal, so "12" becomes 12.
      addressValue = CType(Val("&H" & address), Int16)
    Else
      addressValue = CType(Val(address), Int16)
    End If
    ' Within each 30-byte block, Maximum is at offset 22, Minimum at 26, T90 at 30, TCL at 38,
    ' Unit at 46 and the address at 47. Device 2's Maximum therefore lands at byte 52.
    Seek(_FileNr, 47 + 30 * (deviceNr - 1))
    FilePut(_FileNr, addressValue)
  End Sub
  Public Sub WriteMaximum(ByVal deviceNr As Integer, ByVal maximum As Single) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteMaximum
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    Seek(_FileNr, 22 + 30 * (deviceNr - 1))
    FilePut(_FileNr, maximum)
  End Sub
  Public Sub WriteMinimum(ByVal deviceNr As Integer, ByVal minimum As Single) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteMinimum
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    Seek(_FileNr, 26 + 30 * (deviceNr - 1))
    FilePut(_FileNr, minimum)
  End Sub
  Public Sub WriteName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, _
                       ByVal deviceNr As Integer, ByVal name As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteName
    ' And, unlike AndAlso, always calls IsPI6000, so under PI6000 devicesNrs becomes 2 for every
    ' device, not just device 3.
    If deviceNr = 3 And IsPI6000(devicesNrs) Then Return
    Dim s As String = StringEx.AddSpaceToString(name, 16)
    Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
    ' Names start 6 bytes after the format, 16 bytes each. Continuing the example, device 1's name
    ' is at 326 and device 2's at 342.
    pos += 11 : pos += 6 : pos += 16 * (deviceNr - 1)
    Seek(_FileNr, pos)
    FilePut(_FileNr, s, StringIsFixedLength:=False)
  End Sub
  Public Sub WriteSerialNr(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, _
                           ByVal deviceNr As Integer, ByVal serialNr As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteSerialNr
    If deviceNr = 3 And IsPI6000(devicesNrs) Then Return
    Dim s As String = StringEx.AddSpaceToString(serialNr, 5)
    Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
    ' Serial numbers follow all the names, 5 bytes each. In the same example they start at 358,
    ' and device 2's is at 363.
    pos += 11 : pos += 6 : pos += 16 * devicesNrs : pos += 5 * (deviceNr - 1)
    Seek(_FileNr, pos)
    FilePut(_FileNr, s, StringIsFixedLength:=False)
  End Sub
  Public Sub WriteT90(ByVal deviceNr As Integer, ByVal t90 As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteT90
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    t90 = StringEx.AddSpaceToString(t90, 7)
    Seek(_FileNr, 30 + 30 * (deviceNr - 1))
    FilePut(_FileNr, t90, StringIsFixedLength:=False)
  End Sub
  Public Sub WriteTCL(ByVal deviceNr As Integer, ByVal tCL As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteTCL
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    tCL = StringEx.AddSpaceToString(tCL, 7)
    Seek(_FileNr, 38 + 30 * (deviceNr - 1))
    FilePut(_FileNr, tCL, StringIsFixedLength:=False)
  End Sub
  Public Sub WriteUnit(ByVal deviceNr As Integer, ByVal unit As String) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteUnit
    If deviceNr = 3 AndAlso IsPI6000() Then Return
    ' The degree sign is removed, so "°C" is stored as "C".
    unit = unit.Replace("°", String.Empty)
    Seek(_FileNr, 46 + 30 * (deviceNr - 1))
    FilePut(_FileNr, unit, StringIsFixedLength:=False)
  End Sub
#End Region

#Region " Samples "
  Public Sub WriteSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, ByVal sampleData As i12SampleData) Implements Global.DALDATOR.Core.INTERFACEs.Ii12Writer.WriteSample
    ' And always runs IsPI6000, which sets the stride to 2 devices; device 3 is skipped because
    ' deviceNr = 3 was already true.
    If deviceNr = 3 And IsPI6000(devicesNrs, deviceNr) Then Return
    Dim relativeDate As String = Chr(sampleData.RelativeDate)
    Dim temperature As Single = sampleData.Temperature
    Dim measureTime As Integer = sampleData.MeasuringTime
    Dim emissivity As Short = sampleData.Emissivity
    ' For example, 2 devices, measuring number 3 and device 2 give 100 + 2*11*2 + 11 = 155. The
    ' character, Single, Integer and Short written next fill the 11 bytes.
    Dim pos As Long = CType(100 + devicesNrs * 11 * (measuringNr - 1) + (deviceNr - 1) * 11, Long)
    Seek(_FileNr, pos)
    FilePut(_FileNr, relativeDate, StringIsFixedLength:=False) : FilePut(_FileNr, temperature) : FilePut(_FileNr, measureTime) : FilePut(_FileNr, emissivity)
  End Sub
#End Region

#Region " Shared/Private"
  ''' <summary>
  ''' Returns True only for PI6000, setting devicesNrs to 2 and mapping device 3 to 2 in the
  ''' caller's variables. Any other flag returns False and leaves both arguments unchanged, and
  ''' changes to omitted arguments are discarded.
  ''' </summary>
  Private Function IsPI6000(Optional ByRef devicesNrs As Integer = 0, Optional ByRef deviceNr As Integer = 0) As Boolean
    Select Case _Channel2Flag
      Case Enums.i12Channel2Flag.PI6000
        devicesNrs = 2
        If deviceNr = 3 Then deviceNr = 2
        Return True
      Case Else
        ' nichts zu tun
    End Select
  End Function
#End Region

End Class
