' Represents one driver INF file, either parsed from disk or copied from another IDriverFile, and
' answers questions about it for a device manager. The INF constructor reads the file once, line
' by line. It picks up the DriverVer date and version, the provider (resolved through a %token%
' and its quoted string entry), the class GUID and class name, quoted device descriptions with
' their PIDs, and a single vendor ID with the PIDs that follow it. Whether the file counts as OEM
' or setup depends only on whether its full path contains the configured INF directory. Installed,
' IsOemAndCanBeFoundInSetupDrivers and InstalledUsbDevicesByThisDriverFile search the device
' manager's package and USB lists by provider, date and version. CompareTo orders files by
' provider, then version, then date, and Dispose clears and drops all parsed data.
Option Strict On

Imports System.IO
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs


Namespace Classes

''' <summary>
''' The debugger shows the object through ToString instead of expanding its fields.
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")>
Public Class DriverFile : Inherits Driverbase : Implements DALDATOR.Core.INTERFACEs.IDriverFile, System.IComparable

        ''' <summary>
        ''' Class GUID text exactly as written after the first '=' of the ClassGUID line, trimmed of
        ''' spaces with any braces kept.
        ''' </summary>
        Public _classGUID As String
        ''' <summary>
        ''' Value of the INF's Class= line; Installed compares it together with the class GUID.
        ''' </summary>
        Private _classNode As String
        ''' <summary>
        ''' Four-character vendor ID, taken from the first USB\VID_ or %VID_ match in the file;
        ''' later lines do not replace it.
        ''' </summary>
        Protected _vID As String

        ''' <summary>
        ''' Quoted device descriptions in file order; the INF constructor adds to this list and
        ''' _sopportedDevicesPIDs together, so the entry at the same index there holds this device's
        ''' PID or an empty string.
        ''' </summary>
        Public _sopportedDevices As List(Of String)
        Public _sopportedDevicesPIDs As List(Of String)
        ''' <summary>
        ''' Distinct upper-case PIDs found after the file's vendor ID; used to match this file
        ''' against setup packages.
        ''' </summary>
        Public _pIDs As List(Of String)
        ''' <summary>
        ''' One list reused by InstalledUsbDevicesByThisDriverFile: each call clears and refills it
        ''' and returns this same instance, so a caller that keeps a result must copy it.
        ''' </summary>
        Private _helper__installedUsbDevices As New List(Of IUSB)
#Region "CTOR"
        ''' <summary>
        ''' Creates a driver file with no device manager; the parsed fields and the three device
        ''' lists stay Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
            MyBase.New(deviceManager)
        End Sub
        ''' <summary>
        ''' Copy constructor: this object gets its own new lists filled from the source's, so
        ''' clearing the source lists later, as its Dispose does, leaves the copy intact.
        ''' </summary>
        Public Sub New(ByVal driverFile As INTERFACEs.IDriverFile)
            MyBase.New(driverFile.DeviceManager)
            ' A disposed source copies nothing: only its device manager is taken, and every parsed
            ' field and list stays Nothing.
            If (Not driverFile.IsDisposed) Then
                Me._provider = driverFile.Provider
                Me._driverDate = driverFile.DriverDate
                Me._driverVersion = driverFile.DriverVersion
                Me._infFilename = driverFile.infFilename
                Me._infFilefullname = driverFile.infFilefullname
                Me._classGUID = driverFile.ClassGUID
                Me._classNode = driverFile.ClassNode
                ' Each flag marks a source list that is Nothing; that list becomes empty here
                ' rather than Nothing.
                Dim toCopy_null_sopportedDevices As Boolean = (driverFile Is Nothing OrElse driverFile.SopportedDevices Is Nothing)
                Dim toCopy_null_sopportedDevicesPIDs As Boolean = (driverFile Is Nothing OrElse driverFile.SopportedDevicesPIDs Is Nothing)
                Dim toCopy_null_pIDs As Boolean = (driverFile Is Nothing OrElse driverFile.PIDs Is Nothing)
                Me._sopportedDevices = New List(Of String)
                If (Not toCopy_null_sopportedDevices) Then
                    Me._sopportedDevices.AddRange(driverFile.SopportedDevices.ToArray)
                End If

                Me._sopportedDevicesPIDs = New List(Of String)
                If (Not toCopy_null_sopportedDevicesPIDs) Then
                    Me._sopportedDevicesPIDs.AddRange(driverFile.SopportedDevicesPIDs.ToArray)
                End If

                Me._pIDs = New List(Of String)
                If (Not toCopy_null_pIDs) Then
                    Me._pIDs.AddRange(driverFile.PIDs.ToArray)
                End If

                Me._driverVersion = driverFile.DriverVersion
                Me._driverDate = driverFile.DriverDate
                Me._vID = driverFile.VID
                Me.CopyNotifications(CType(driverFile, T))

            End If
        End Sub


        Public Sub New(ByVal infFullFilename As String)
            Me.New(infFullFilename, Nothing)

        End Sub
        ''' <summary>
        ''' Parses the INF at infFullFilename in a single pass. A missing or unreadable file throws
        ''' from the StreamReader, and any parse error is rethrown wrapped in an Exception that
        ''' names the key, with the reader closed by Using.
        ''' </summary>
        Public Sub New(ByVal infFullFilename As String, ByVal deviceManager As DALDATOR.Core.INTERFACEs.IDeviceManager)
            MyBase.New(deviceManager)
            Me._deviceManager = deviceManager
            'ANALYZE THE INF
            Using s As New System.IO.StreamReader(infFullFilename)
                Me._infFilefullname = infFullFilename
                Me._infFilename = System.IO.Path.GetFileName(infFullFilename)

                Me._sopportedDevices = New List(Of String)
                Me._sopportedDevicesPIDs = New List(Of String)
                Me._pIDs = New List(Of String)
                ' Last-write time and file version come from the file system, not from the INF
                ' text.
                Me._infFileLastWriteDate = (New System.IO.FileInfo(Me._infFilefullname)).LastWriteTime
                Me._infFileVersion = Functions.DeviceManger.VersionFromString(FileVersionInfo.GetVersionInfo(Me._infFilefullname).FileVersion)
                ' Holds the %token% named on the Provider= line; the provider name is only
                ' resolved from lines read after that line.
                Dim strProvider As String = Nothing
                While Not s.EndOfStream
                    Dim line As String = s.ReadLine
                    If Not String.IsNullOrEmpty(line) Then
                        ' Only lines whose first character is ';' are skipped as comments; an
                        ' indented comment line is still parsed.
                        If Not line.StartsWith(";") Then
                            ' PARSE
                            If line.Contains("DriverVer") OrElse line.Contains("driverver=") Then
                                Try
                                    line = line.Replace("DriverVer", String.Empty)
                                    line = line.Replace("driverver", String.Empty)
                                    line = line.Replace("=", String.Empty)
                                    Dim splt() As String = line.Split(New Char() {CChar(",")})
                                    Me._driverDate = Functions.DeviceManger.DateFromString(splt(0))
                                    splt = line.Split(New Char() {CChar(",")})
                                    ' Without a comma only the date is set, and the version keeps
                                    ' its earlier value.
                                    If (splt.Length >= 2) Then
                                        Me._driverVersion = Functions.DeviceManger.VersionFromString(splt(1))
                                    End If
                                Catch ex As Exception
                                    ' Failures are rethrown with the key named and the original as
                                    ' inner exception, which aborts construction.
                                    Throw New Exception("Error @DriverVer=", ex)
                                End Try
                            ElseIf line.Contains("Provider=") OrElse line.Contains("provider=") Then
                                Try
                                    Dim splt() As String = line.Split(New Char() {CChar("=")})

                                    splt(0) = splt(0)
                                    splt(1) = splt(1).Replace("%", String.Empty)
                                    splt(1) = Trim(splt(1))
                                    strProvider = splt(1)
                                Catch ex As Exception
                                    Throw New Exception("Error @Provider=", ex)
                                End Try
                            ElseIf (Not String.IsNullOrEmpty(strProvider) AndAlso line.ToLower.StartsWith(strProvider.ToLower)) Then
                                Try
                                    Dim splt() As String = line.Split(New Char() {CChar("=")})

                                    If (splt.Length = 2) Then
                                        splt(0) = splt(0)
                                        splt(1) = splt(1).Replace("%", String.Empty)
                                        splt(1) = Trim(splt(1))

                                        If (splt(1).StartsWith(Chr(34)) AndAlso (splt(1).EndsWith(Chr(34)))) Then
                                            Me._provider = splt(1).Replace(Chr(34), String.Empty)
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("Error @Provider=", ex)
                                End Try
                            ElseIf line.Contains("ClassGUID=") OrElse line.Contains("classguid=") Then
                                Try
                                    Dim splt() As String = line.Split(New Char() {CChar("=")})

                                    splt(0) = splt(0)
                                    splt(1) = Trim(splt(1))
                                    Me._classGUID = splt(1)
                                Catch ex As Exception
                                    Throw New Exception("Error @ClassGUID=", ex)
                                End Try
                            ElseIf line.Contains("Class=") OrElse line.Contains("class=") Then
                                Try
                                    Dim splt() As String = line.Split(New Char() {CChar("=")})

                                    splt(0) = splt(0)
                                    splt(1) = Trim(splt(1))
                                    Me._classNode = splt(1)
                                Catch ex As Exception
                                    Throw New Exception("Error @Class=", ex)
                                End Try
                            ElseIf line.Contains("DeviceDesc") OrElse line.Contains("devicedesc") Then
                                ' Each quoted description adds one entry at the same index to both
                                ' device lists. The PID entry first holds the description and is
                                ' replaced at once by the PID or an empty string.
                                Try
                                    Dim splt() As String = line.Split(New Char() {CChar("=")})
                                    If (splt.Length >= 2) Then
                                        splt(0) = splt(0)
                                        splt(1) = Trim(splt(1))
                                        ' Unquoted descriptions add nothing to either list, which
                                        ' keeps the two lists the same length.
                                        If (splt(1).StartsWith(Chr(34)) AndAlso (splt(1).EndsWith(Chr(34)))) Then
                                            Me._sopportedDevices.Add(splt(1).Replace(Chr(34), String.Empty))
                                            Me._sopportedDevicesPIDs.Add(Me._sopportedDevices(Me._sopportedDevices.Count - 1))
                                            ' Example: for 'Dev.PID_1234.DeviceDesc="Port"' the
                                            ' lower-case 'pid_' is at index 4, and Mid, which
                                            ' counts from 1, reads 4 characters from position 9,
                                            ' giving '1234'. A 'pid_' at index 0 counts as absent
                                            ' and gives an empty PID.
                                            If (line.ToLower.IndexOf("pid_") > 0) Then
                                                Dim ind As Integer = line.ToLower.IndexOf("pid_")
                                                Me._sopportedDevicesPIDs(Me._sopportedDevicesPIDs.Count - 1) = Mid(line, ind + 5, 4)
                                            Else
                                                Me._sopportedDevicesPIDs(Me._sopportedDevicesPIDs.Count - 1) = ""
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("Error @DeviceDesc=", ex)
                                End Try

                            End If
                            'if I add a USB-VID device the pid is also added
                            line = line.ToUpper
                            Dim VIDstr1 As String = "USB\VID_"
                            Dim VIDstr2 As String = "%VID_"
                            Dim contains1 As Boolean = line.Contains(VIDstr1)
                            Dim contains2 As Boolean = line.Contains(VIDstr2)
                            ' 'USB\VID_' is used when both keys appear in the line.
                            If contains1 OrElse contains2 Then
                                Dim kID As String = Nothing
                                If contains1 Then
                                    kID = VIDstr1
                                ElseIf contains2 Then
                                    kID = VIDstr2
                                End If
                                Dim vIDind As Integer = line.IndexOf(kID)
                                If vIDind > -1 Then
                                    ' Only the first vendor ID in the file is kept. A line with a
                                    ' different VID fails the extended key test below and adds no
                                    ' PID.
                                    If String.IsNullOrEmpty(Me._vID) Then
                                        ' Example: in 'USB\VID_ABCD&PID_1234' the key is at index
                                        ' 0 with length 8, so Mid(line, 9, 4) gives 'ABCD'.
                                        Me._vID = Mid(line, vIDind + kID.Length + 1, 4)
                                    End If

                                    ' The key grows to, for example, 'USB\VID_ABCD&PID_' (length
                                    ' 17). The PID is read from the VID's position plus that
                                    ' length, so Mid(line, 18, 4) gives '1234' in the example
                                    ' above.
                                    kID &= "{0}&PID_"
                                    kID = String.Format(kID, Me._vID)
                                    If line.Contains(kID) Then
                                        Dim pIDstr As String = Mid(line, vIDind + kID.Length + 1, 4)
                                        ' Duplicates are skipped, so each PID appears once.
                                        If Not Me._pIDs.Contains(pIDstr) Then
                                            Me._pIDs.Add(pIDstr.ToUpper)
                                        End If
                                    End If

                                End If
                            End If

                        End If
                    End If
                End While
            End Using
        End Sub
#End Region

#Region "Dispose"
        ''' <summary>
        ''' Base disposal runs first, then every parsed value becomes Nothing and the lists are
        ''' cleared before being dropped. A caller still holding a list obtained from
        ''' SopportedDevices, SopportedDevicesPIDs or PIDs sees it emptied.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            Me._classGUID = Nothing
            Me._classNode = Nothing
            Me._driverDate = Nothing
            Me._driverVersion = Nothing
            Me._infFilefullname = Nothing
            Me._infFilename = Nothing
            Me._provider = Nothing
            If (Not Me._sopportedDevices Is Nothing) Then
                Me._sopportedDevices.Clear()
            End If
            Me._sopportedDevices = Nothing

            If (Not Me._sopportedDevicesPIDs Is Nothing) Then
                Me._sopportedDevicesPIDs.Clear()
            End If
            Me._sopportedDevicesPIDs = Nothing

            If (Not Me._helper__installedUsbDevices Is Nothing) Then
                Me._helper__installedUsbDevices.Clear()
            End If
            Me._helper__installedUsbDevices = Nothing

            If (Not Me._pIDs Is Nothing) Then
                Me._pIDs.Clear()
            End If
            Me._pIDs = Nothing
        End Sub
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Points the DPInst wrapper's _T at this file before running, then runs the Remove command
        ''' line built by Argument and returns RunCommand's response as is. DeviceManager.DPInst
        ''' must be an ExeWrapper for the cast to succeed.
        ''' </summary>
        Public Overridable Function DPInstRemoveDriverFile() As DALDATOR.Core.Structures.ExeResponse Implements DALDATOR.Core.INTERFACEs.IDriverFile.DPInstRemoveDriverFile
            CType(DeviceManager.DPInst, ExeWrapper)._T = Me
            Return DeviceManager.DPInst.RunCommand(2, Me.Argument(Enums.ExeDPInstCommand.Remove))
        End Function

#End Region

#Region "Public Properties"
        Public ReadOnly Property ClassGUID() As String Implements DALDATOR.Core.INTERFACEs.IDriverFile.ClassGUID
            Get
                Return Me._classGUID
            End Get
        End Property
        Public ReadOnly Property ClassNode() As String Implements DALDATOR.Core.INTERFACEs.IDriverFile.ClassNode
            Get
                Return Me._classNode
            End Get
        End Property
        Public ReadOnly Property VID() As String Implements DALDATOR.Core.INTERFACEs.IDriverFile.VID
            Get
                Return Me._vID
            End Get
        End Property

        Public ReadOnly Property SopportedDevices() As System.Collections.Generic.List(Of String) Implements DALDATOR.Core.INTERFACEs.IDriverFile.SopportedDevices
            Get
                Return Me._sopportedDevices
            End Get
        End Property
        Public ReadOnly Property SopportedDevicesPIDs() As System.Collections.Generic.List(Of String) Implements DALDATOR.Core.INTERFACEs.IDriverFile.SopportedDevicesPIDs
            Get
                Return Me._sopportedDevicesPIDs
            End Get
        End Property

        Public ReadOnly Property PIDs() As System.Collections.Generic.List(Of String) Implements DALDATOR.Core.INTERFACEs.IDriverFile.PIDs
            Get
                Return Me._pIDs
            End Get
        End Property
        ''' <summary>
        ''' Remove and Install both fill placeholder {0} of the DPInst command template for that
        ''' command's numeric value with the full INF path. Any other command goes to
        ''' ThrowNotImplementedException with this property's name.
        ''' </summary>
        Public Overridable ReadOnly Property Argument(ByVal command As ExeDPInstCommand, ByVal ParamArray commandParam() As String) As String Implements INTERFACEs.IDriverFile.Argument
            Get
                Dim Result As String
                Select Case command
                    Case ExeDPInstCommand.Remove
                        Result = String.Format(Me.DeviceManager.DPInst.CommandFormattedLine(CInt(command)), Me.infFilefullname)

                    Case ExeDPInstCommand.Install
                        Result = String.Format(Me.DeviceManager.DPInst.CommandFormattedLine(CInt(command)), Me.infFilefullname)
                    Case Else
                        Result = CStr(Functions.DeviceManger.ThrowNotImplementedException(System.Reflection.MethodBase.GetCurrentMethod.Name))

                End Select
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' True only for an OEM file that shares at least one PID, compared case-insensitively,
        ''' with any file of any setup package. The search stops at the first match, and a file with
        ''' no PIDs gives False.
        ''' </summary>
        Public Overridable ReadOnly Property IsOemAndCanBeFoundInSetupDrivers() As Boolean Implements DALDATOR.Core.INTERFACEs.IDriverFile.IsOemAndCanBeFoundInSetupDrivers
            Get
                If (Me.IsOemFile) Then
                    For Each setupPackage As IDriverPackage In Me.DeviceManager.DriverPackages__setup
                        For Each setupFile As IDriverFile In setupPackage.DriverFiles
                            For Each pid As String In setupFile.PIDs
                                For Each pidInstalled As String In Me.PIDs
                                    If (pidInstalled.ToUpper = pid.ToUpper) Then
                                        Return True
                                    End If
                                Next
                            Next
                        Next
                    Next
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' An OEM file counts as installed while its INF still exists on disk. A setup file counts
        ''' as installed when some installed package holds a driver file with equal provider,
        ''' version, date, class name and class GUID; every entry of those packages must be a
        ''' DriverFile for the loop's cast. A file that is neither OEM nor setup gives False.
        ''' </summary>
        Public Overrides ReadOnly Property Installed() As Boolean Implements DALDATOR.Core.INTERFACEs.IDriverFile.Installed
            Get
                Dim Result As Boolean
                If IsOemFile Then
                    Result = Exists

                ElseIf (Me.IsSetupFile) Then
                    If (Me.DeviceManager Is Nothing) Then : Return False
                    End If
                    If (Me.DeviceManager.DriverPackages__installed Is Nothing) Then : Return False
                    End If

                    For Each driverPack As DriverPackage In Me.DeviceManager.DriverPackages__installed
                        For Each device As DriverFile In driverPack.DriverFiles
                            If (Me.Provider = device.Provider AndAlso Me.DriverVersion = device.DriverVersion AndAlso Me.DriverDate = device.DriverDate AndAlso Me.ClassNode = device.ClassNode AndAlso Me.ClassGUID = device.ClassGUID) Then
                                Return True
                            End If
                        Next
                    Next
                End If
                Return Result
            End Get
        End Property
        Public Overridable ReadOnly Property Exists() As Boolean Implements INTERFACEs.IDriverFile.Exists
            Get
                Return IO.File.Exists(Me.infFilefullname)
            End Get
        End Property

        ''' <summary>
        ''' A setup file is any non-empty path that does not contain the configured INF directory,
        ''' compared case-insensitively. IsOemFile is its exact opposite for non-empty paths, and
        ''' both give False for an empty path.
        ''' </summary>
        Public Overridable ReadOnly Property IsSetupFile() As Boolean Implements INTERFACEs.IDriverFile.IsSetupFile
            Get
                Dim fileName As String = Me.infFilefullname
                If (Not String.IsNullOrEmpty(fileName)) Then
                    Return Not (fileName.ToUpper.Contains(Properties.DeviceManger.INFDir.ToUpper))
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Collects the USB devices whose installed driver package matches this file's provider,
        ''' date and version; class values are not compared. Without a device manager or USB list,
        ''' the cleared list is returned empty.
        ''' </summary>
        Public Overridable ReadOnly Property InstalledUsbDevicesByThisDriverFile() As List(Of IUSB) Implements INTERFACEs.IDriverFile.InstalledUsbDevicesByThisDriverFile
            Get
                Me._helper__installedUsbDevices.Clear()
                If (Me.DeviceManager Is Nothing) Then : Return Me._helper__installedUsbDevices
                ElseIf (Me.DeviceManager.USBs Is Nothing) Then : Return Me._helper__installedUsbDevices
                End If
                For Each usb As IUSB In Me.DeviceManager.USBs
                    Dim driverPack As IDriverPackage = usb.InstalledDriverPackage
                    If (Not driverPack Is Nothing) Then
                        If (driverPack.Provider = Me.Provider AndAlso driverPack.DriverDate = Me.DriverDate AndAlso driverPack.DriverVersion = Me.DriverVersion) Then
                            Me._helper__installedUsbDevices.Add(usb)
                        End If
                    End If
                Next
                Return Me._helper__installedUsbDevices
            End Get
        End Property
        Public Overrides ReadOnly Property IsTemplate() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overridable ReadOnly Property IsOemFile() As Boolean Implements INTERFACEs.IDriverFile.IsOemFile
            Get
                Dim fileName As String = Me.infFilefullname
                If (Not String.IsNullOrEmpty(fileName)) Then
                    Return (fileName.ToUpper.Contains(Properties.DeviceManger.INFDir.ToUpper))
                Else
                    Return False
                End If
            End Get
        End Property
        Public ReadOnly Property DriverDateText() As String Implements INTERFACEs.IDriverFile.DriverDateText
            Get
                Return Functions.DeviceManger.DriverDateToText(Me.DriverDate)
            End Get
        End Property
        Public ReadOnly Property DriverVersionText() As String Implements INTERFACEs.IDriverFile.DriverVersionText
            Get
                Return Functions.DeviceManger.DriverVersionToText(Me.DriverVersion)
            End Get
        End Property
#End Region

#Region "Public Methods"

        ''' <summary>
        ''' >   1 -> Me is "newer" than the parameter sender 
        ''' >  -1 -> Me is "older" than the parameter sender
        ''' >   0 -> Me is equal as the parameter sender
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal sender As Object) As Integer Implements System.IComparable.CompareTo
            ' Nothing also fails this type test, so comparing to Nothing throws ArgumentException.
            If Not (TypeOf sender Is IDriverFile) Then
                Throw New ArgumentException( _
                                String.Format("Comparing object must be from type '{0}' and not from type '{1}'", GetType(IDriverFile).ToString, TypeName(sender).ToString))
            End If
            Dim other As IDriverFile = CType(sender, IDriverFile)


            ' A missing provider counts as an empty string on either side, so two files without a
            ' provider are ordered by version and date.
            Dim thisProvider As String = Me.Provider
            If thisProvider Is Nothing Then
                thisProvider = String.Empty
            End If

            Dim thisDriverVersion As Version = Me.DriverVersion
            Dim thisDriverDate As Date = Me.DriverDate

            Dim otherProvider As String = other.Provider
            If otherProvider Is Nothing Then
                otherProvider = String.Empty
            End If


            Dim otherDriverVersion As Version = other.DriverVersion
            Dim otherDriverDate As Date = other.DriverDate

            ' Providers are compared case-insensitively; only files from the same provider are
            ' ordered by version and then by date.
            If thisProvider.ToUpper = otherProvider.ToUpper Then
                ' Example: this 2.1 against other 2.0 gives 1. Equal versions fall through to the
                ' dates, where the later date counts as newer, and equal dates give 0.
                Select Case otherDriverVersion


                    Case Is < thisDriverVersion
                        Return 1
                    Case Is > thisDriverVersion
                        Return -1

                    Case Is = thisDriverVersion
                        Select Case otherDriverDate
                            Case Is < thisDriverDate
                                Return 1
                            Case Is > thisDriverDate
                                Return -1
                            Case Is = thisDriverDate
                                Return 0

                        End Select
                End Select
            Else
                ' Different providers: the sign comes from an ordinal comparison of the upper-case
                ' providers, character by character at the same position. Example: "AB" vs "AC"
                ' gives a negative value. An empty provider sorts before any other.
                Dim compareResult = String.CompareOrdinal(thisProvider.ToUpper, otherProvider.ToUpper)
                ' The value from CompareOrdinal is returned as is, so it need not
                ' be exactly 1 or -1.
                Return compareResult
            End If

        End Function
#End Region



    End Class

End Namespace
