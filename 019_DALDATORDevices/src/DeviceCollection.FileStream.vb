' Saves a DeviceCollection into a SerializationInfo as flat string keys, and rebuilds it by
' replaying each stored device and sensor through the discover path. SaveToStream writes "version"
' and "devcnt", then keys prefixed dev{x}_ per device and dev{x}_sen{y}_ per sensor, then
' collection-wide devs_ keys. LoadFromStream reads the same keys in the same order, so a key
' renamed on one side must be renamed on the other. A load raises OnDiscoverBegin, calls
' OnDiscoverFound once per device and once per sensor, and always ends with OnDiscoverCompleted in
' its Finally. Its running flags are cleared there too. The shared file helpers pick a .cfg file
' through a dialog that remembers the last folder and name, and can queue a load on the thread
' pool.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports DALDATOR.Devices.DeviceCollection
Imports DALDATOR.API
Imports DALDATOR.API.Discover
Imports DALDATOR.API.Base
Imports System.Threading
Imports DALDATOR.API.Base.Interfaces


Partial Public Class DeviceCollection
    Inherits PyCollection(Of Device)
    Implements System.Runtime.Serialization.ISerializable, DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject, Interfaces.IErrorHandler

#Region " FILE STREAM  "


    ''' <summary>
    ''' Loads the device collection from the serialization stream
    ''' </summary>
    ''' <remarks></remarks>
    '''
    Protected Friend Overridable Sub LoadFromStream(info As SerializationInfo, context As StreamingContext)

        ' Holds a number as text, and VB converts it implicitly for the loop bound and the
        ' progress maths. It starts at 0 so the Finally block can report a count even when the
        ' load returns before "devcnt" is read.
        Dim deviceCount As String = 0
        ' Captures the current value so the Finally block puts it back after an early return, a
        ' cancel or an exception. It only takes the stored value once the devs_ settings have been
        ' applied.
        Dim connectOnFound As Boolean = Me.ConnectOnDiscoverFound

        Try

            ' These flags are set before any event is raised so that other members can tell a load
            ' is running. The Finally block clears them in every case.
            _loadfromstreamrunning = True
            _cancelloadfilestream = False
            _deserializefromstreamrunning = True
            ' Paired with TryRunAllDoEvents in the Finally block, so do-events resume even when
            ' the load fails.
            Me.StopAllDoEvents()

            ' This is forced on while devices are re-discovered. The stored value replaces it
            ' near the end of a load that is not cancelled; otherwise the earlier value comes back.
            Me.ConnectOnDiscoverFound = True

            ' If either keep-port flag is set, the ports are closed and then reopened before any
            ' device is reported.
            If DALDATOR.Devices.Device.__keepportopened OrElse DeviceCollection.__keepportopened Then
                Me.ClosePorts("", Nothing)
                Me.OpenPorts("", Nothing)
            End If

            ' The begin arguments pass through API.File.File.FileStreamLoadBegin first, and
            ' handlers receive what that call returns.
            Dim beginargs = API.File.File.FileStreamLoadBegin(New FileStreamLoadBeginEventArgs(LoadFileName, Me, info, context))
            RaiseEvent FileStreamLoadBegin(Me, beginargs)

            ' Discovery is started with all-zero counts because the stored keys, not a port scan,
            ' supply the devices.
            Me.OnDiscoverBegin(New DiscoverModule.DiscoverBeginEventArgs(0, 0, 0, 0, 0, 0))

            Try

                ' A missing "version" key or a version other than LoadFileVersion ends the load
                ' with no devices. The Finally block still restores the flag, resumes do-events
                ' and reports a count of 0.
                Dim filevers As String = info.GetString("version")

                If filevers <> LoadFileVersion Then
                    Return
                End If

            Catch ex As Exception
                Return
            End Try

            deviceCount = info.GetString("devcnt")
            ' An empty device count becomes 0, so the device loop does not run.
            If deviceCount = "" Then deviceCount = 0

            ' dev is zero-based here, while the saved devno is dev + 1.
            For dev As Integer = 0 To deviceCount - 1
                ' Cancellation is checked before each device. Devices already reported stay in the
                ' collection.
                If CancelLoadFromFilePending Then
                    Exit For
                End If

                Dim port As String = info.GetString($"dev{dev}_devport")
                If port = "" Then port = "" 'bad syntax, will quickly become unsupported
                Dim adr As String = info.GetString($"dev{dev}_devadr")
                If adr = "" Then adr = "" 'bad syntax, will quickly become unsupported
                Dim baud As String = info.GetString($"dev{dev}_devbaud")
                If baud = "" Then baud = 0
                Dim b7 As String = info.GetString($"dev{dev}_dev7BITS")
                ' The flag was saved with CStr of a Boolean, giving "True" or "False".
                ' Lower-casing both sides makes the match case-blind, and any other text counts as
                ' 0.
                If b7.ToLower = Boolean.TrueString.ToLower Then
                    b7 = 1
                Else
                    b7 = 0
                End If

                Dim no As String = info.GetString($"dev{dev}_devno")
                If no = "" Then no = 0

                Dim sencnt As String = info.GetString($"dev{dev}_sencnt")
                If sencnt = "" Then sencnt = 0

                Dim hname As String = info.GetString($"dev{dev}_header_na")
                If hname = "" Then hname = "" 'bad syntax, will quickly become unsupported
                Dim hid As String = info.GetString($"dev{dev}_header_id")
                If hid = "" Then hid = 0
                Dim hvs As String = info.GetString($"dev{dev}_header_vs")
                If hvs = "" Then hvs = 0
                Dim hst As String = info.GetString($"dev{dev}_header_st")
                If hst = "" Then hst = 0
                Dim hsu As String = info.GetString($"dev{dev}_header_su")
                If hsu = "" Then hsu = 0
                Dim hsc As String = info.GetString($"dev{dev}_header_sc")
                If hsc = "" Then hsc = 0
                Dim hin As String = info.GetString($"dev{dev}_header_in")
                ' An empty interface name falls back to the RS232 member name, because Enum.Parse
                ' below needs a valid member name.
                If hin = "" Then
                    hin = DiscoverModule.in_type.RS232.ToString
                End If
                Dim hsn As String = info.GetString($"dev{dev}_header_sn")
                If hsn = "" Then hsn = 0
                Dim hbn As String = info.GetString($"dev{dev}_header_bn")
                If hbn = "" Then hbn = 0

                If port.StartsWith("COM") Then

                End If

                ' The stored firmware version has its "." swapped for the current culture's decimal
                ' separator before CSng. For example, "1.5" becomes "1,5" when that separator
                ' is ",".
                Dim header = New DiscoverModule.header(hname, hid, CSng(hvs.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)), hst, hsu, hsc, CInt([Enum].Parse(GetType(DiscoverModule.in_type), hin)), hsn, hbn)
                ' An empty senset is passed because this report is for the device itself, not for
                ' a sensor.
                Dim header_sen As New DiscoverModule.senset

                Dim dset As New DiscoverModule.devset(port, adr, baud, b7, no, sencnt, header)

                Dim argsdev As New DiscoverModule.DiscoverFoundEventArgs(True, False, False, dset, header_sen) 'sen=false,connect=false

                ' The found handler is expected to append the device. Whether it did is checked
                ' through Count just below.
                Me.OnDiscoverFound(argsdev)

                ' Progress is the share of devices read so far. For example, with 4 devices, after
                ' the second one (1 + 1) / 4 * 100 = 50.
                RaiseEvent FileLoadProgressed(Me, New FileLoadProgressedEventArgs(Me, (dev + 1) / deviceCount * 100, False))

                Dim currentDevice As Device = Nothing
                ' The device is used only if the collection now holds exactly dev + 1 entries,
                ' meaning the found call added it in this slot. If not, its parameters and all of
                ' its sensors are skipped through Continue For.
                If Me.Count = dev + 1 Then
                    currentDevice = Me(dev)
                End If
                ' UpdatePyHeader returns at once for Nothing or for a node that is not connected.
                Me.UpdatePyHeader(currentDevice)
                If currentDevice Is Nothing Then Continue For

                Dim count As Integer
                Try
                    ' A missing parameter-count key counts as 0, so no selections are restored for
                    ' this device.
                    count = info.GetString($"dev{dev}_pahd_cnt")
                Catch ex As Exception
                    count = 0
                End Try
                Dim hdcol = currentDevice.SupportedParameters
                For h As Integer = 0 To count - 1
                    ' Only indices within the node's current SupportedParameters are restored, and
                    ' extra stored entries are ignored. Each failed assignment is swallowed so
                    ' that the remaining indices are still tried.
                    If h < hdcol.Length Then
                        Try
                            hdcol(h).SelectedNumber = info.GetString($"dev{dev}_pahd{h}_selectednumber")
                        Catch ex As Exception
                        End Try
                    End If
                Next


                ' The sensor loop also stops on a pending discover cancel, not only on a load
                ' cancel.
                For sen As Integer = 0 To sencnt - 1
                    If CancelLoadFromFilePending OrElse CancelDiscoverPending Then
                        Exit For
                    End If

                    ' The device-level variables are reused for each sensor's values. dset still
                    ' refers to the device settings built above.
                    port = info.GetString($"dev{dev}_sen{sen}_devport")
                    If port = "" Then port = "" 'bad syntax, will quickly become unsupported
                    adr = info.GetString($"dev{dev}_sen{sen}_devadr")
                    If adr = "" Then adr = "" 'bad syntax, will quickly become unsupported
                    baud = info.GetString($"dev{dev}_sen{sen}_devbaud")
                    If baud = "" Then baud = 0
                    Dim senadr As String = info.GetString($"dev{dev}_sen{sen}_senadr")
                    If senadr = "" Then senadr = "" 'bad syntax, will quickly become unsupported
                    b7 = info.GetString($"dev{dev}_sen{sen}_dev7BITS")
                    If b7.ToLower = Boolean.TrueString.ToLower Then
                        b7 = 1
                    Else
                        b7 = 0
                    End If
                    hname = info.GetString($"dev{dev}_sen{sen}_header_na")
                    If hname = "" Then hname = "" 'bad syntax, will quickly become unsupported
                    hid = info.GetString($"dev{dev}_sen{sen}_header_id")
                    If hid = "" Then hid = 0
                    hvs = info.GetString($"dev{dev}_sen{sen}_header_vs")
                    If hvs = "" Then hvs = 0
                    hst = info.GetString($"dev{dev}_sen{sen}_header_st")
                    If hst = "" Then hst = 0
                    hsu = info.GetString($"dev{dev}_sen{sen}_header_su")
                    If hsu = "" Then hsu = 0
                    hsc = info.GetString($"dev{dev}_sen{sen}_header_sc")
                    If hsc = "" Then hsc = 0
                    hin = info.GetString($"dev{dev}_sen{sen}_header_in")
                    If hin = "" Then
                        hin = DiscoverModule.in_type.RS232.ToString
                    End If
                    hsn = info.GetString($"dev{dev}_sen{sen}_header_sn")
                    If hsn = "" Then hsn = 0
                    hbn = info.GetString($"dev{dev}_sen{sen}_header_bn")
                    If hbn = "" Then hbn = 0

                    Dim sensor_header As New DiscoverModule.header(hname, hid, CSng(hvs.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)), hst, hsu, hsc, CInt([Enum].Parse(GetType(DiscoverModule.in_type), hin)), hsn, hbn)
                    ' Sensor numbers are one-based. For example, the first stored sensor (sen = 0)
                    ' is reported as number 1.
                    Dim sen_set As New DiscoverModule.senset(senadr, sen + 1, sensor_header)
                    ' The second True marks this as a sensor report that belongs to the device in
                    ' dset.
                    argsdev = New DiscoverModule.DiscoverFoundEventArgs(True, True, False, dset, sen_set)
                    OnDiscoverFound(argsdev)

                    Dim sen_py As Sensor = Nothing
                    ' As for devices, the sensor is used only if the found call left exactly sen +
                    ' 1 sensors on the current device.
                    If currentDevice.Sensors.Count = sen + 1 Then
                        sen_py = currentDevice.Sensors(sen)
                    End If

                    UpdatePyHeader(sen_py)
                    If sen_py Is Nothing Then Continue For

                    count = info.GetString($"dev{dev}_sen{sen}_pahd_cnt")
                    hdcol = sen_py.SupportedParameters
                    For h As Integer = 0 To count - 1
                        If h < hdcol.Length Then
                            Try
                                hdcol(h).SelectedNumber = info.GetString($"dev{dev}_sen{sen}_pahd{h}_selectednumber")
                            Catch ex As Exception
                            End Try
                        End If
                    Next

                Next

            Next


            ' A cancelled load skips the collection-wide settings, so connectOnFound still holds
            ' the value from before the load.
            If CancelLoadFromFilePending Then
                Exit Sub
            End If

            ' All devs_ settings share one Try. The first key that fails leaves the settings after
            ' it unapplied, and the load continues.
            Try
                Me.SelectedDeviceNumber(False) = info.GetString("devs_devno")
                Me.SelectedSensorNumber(False) = info.GetString("devs_senno")
                Me.SelectedParameterName = info.GetString("devs_param")
                Me.Masked = info.GetString("devs_masked")
                Me.ConnectOnDiscoverFound = info.GetString("devs_connectondiscoverfound")
                ' The copy is made so the Finally block writes back the stored value rather than
                ' the one captured before the load.
                connectOnFound = Me.ConnectOnDiscoverFound
                Me._lastusedpyrfile = info.GetString("devs_pyrlastusedfile")

            Catch ex As Exception

            End Try

            ' When _ctr_ing is set, RaiseDeviceCollectionCreated runs once the stored settings are
            ' in place.
            If _ctr_ing Then
                RaiseDeviceCollectionCreated(Me)
            End If

            ' The loading arguments also pass through API.File.File.FileStreamLoading before they
            ' are raised.
            RaiseEvent FileStreamLoading(Me, API.File.File.FileStreamLoading(New FileStreamLoadingEventArgs(LoadFileName, Me, info, context)))

        Catch ex As Exception
            Me.HandleException(ex)
        Finally
            ' Order matters here: the flag is restored, do-events resume, and the running and
            ' cancel flags are cleared before DiscoverCompleted is raised. The count reported is
            ' the one read from the file, not the number of devices actually added.
            Me.ConnectOnDiscoverFound = connectOnFound
            Me.TryRunAllDoEvents()
            _loadfromstreamrunning = False
            Me._canceldiscoverpending = False
            _deserializefromstreamrunning = False
            Me.OnDiscoverCompleted(New DiscoverModule.DiscoverCompletedEventArgs(deviceCount))

        End Try

    End Sub

    Private Sub UpdatePyHeader(node As Py)
        ' Only connected nodes are read. Such a node yields its ToString text and its "name"
        ' attribute parameter property.
        If node Is Nothing OrElse (Not node.IsConnected) Then
            Exit Sub
        Else
            Dim val = node.ToString
            Dim readName = node.ReadParameterProperty("name", API.Parameter.Parameter.ParameterProperty.attributes)
            Dim value = node.ToString
        End If
    End Sub

    ''' <summary>
    ''' Save To Current LoadFileName
    ''' </summary>
    ''' <remarks></remarks>
    '''

    Protected Friend Overridable Sub SaveToStream(info As SerializationInfo, context As StreamingContext)
        Try
            ' Set for the whole save and cleared in the Finally block, even when an exception
            ' occurs.
            _savetostreamrunning = True

            RaiseEvent FileStreamSaveBegin(Me, New FileStreamSaveBeginEventArgs(SaveFileName, Me, info, context))

            ' The version is written first. LoadFromStream compares it with LoadFileVersion and
            ' rejects the data on any difference.
            info.AddValue("version", LoadFileVersion)
            ' Counts and numbers are stored as text because LoadFromStream reads every key through
            ' GetString.
            info.AddValue("devcnt", CStr(Me.Count))

            For x As Integer = 0 To Me.Count - 1
                Dim dev = Me(x)
                info.AddValue($"dev{x}_devport", dev.Settings.PortName)
                info.AddValue($"dev{x}_devadr", dev.Settings.DeviceAddress)
                info.AddValue($"dev{x}_devbaud", CStr(dev.Settings.Baudrate))
                info.AddValue($"dev{x}_dev7BITS", CStr(dev.Is7Bits))
                ' The device number is saved one-based, from its position in the collection.
                info.AddValue($"dev{x}_devno", CStr(x + 1))

                info.AddValue($"dev{x}_sencnt", CStr(dev.Sensors.Count))

                info.AddValue($"dev{x}_header_na", dev.Header.Name)
                info.AddValue($"dev{x}_header_id", dev.Header.IdentificationNumber)
                info.AddValue($"dev{x}_header_vs", dev.Header.FirmwareVersion)
                info.AddValue($"dev{x}_header_st", dev.Header.Status_st)
                info.AddValue($"dev{x}_header_su", dev.Header.Status_su)
                info.AddValue($"dev{x}_header_sc", dev.Header.Status_sc)
                info.AddValue($"dev{x}_header_in", dev.Header.CommunicationInterface)
                info.AddValue($"dev{x}_header_sn", dev.Header.Serialnumber)
                info.AddValue($"dev{x}_header_bn", dev.Header.ArticleNumber)

                Dim paramheadercnt As Integer = 0
                ' A device with no SupportedParameters saves a count of 0, so no pahd keys are
                ' written for it.
                If dev.SupportedParameters IsNot Nothing Then
                    paramheadercnt = dev.SupportedParameters.Length
                End If

                info.AddValue($"dev{x}_pahd_cnt", CStr(paramheadercnt))
                For h As Integer = 0 To paramheadercnt - 1
                    info.AddValue($"dev{x}_pahd{h}_selectednumber", CStr(dev.SupportedParameters(h).SelectedNumber))
                Next

                ' Sensor keys carry both indices, so a sensor key stays distinct between devices.
                ' For example, the second sensor of the first device gets dev0_sen1_.
                For y As Integer = 0 To dev.Sensors.Count - 1
                    Dim sen = dev.Sensors(y)
                    info.AddValue($"dev{x}_sen{y}_devport", sen.Settings.PortName)
                    info.AddValue($"dev{x}_sen{y}_devadr", sen.Settings.DeviceAddress)
                    info.AddValue($"dev{x}_sen{y}_devbaud", CStr(sen.Settings.Baudrate))
                    info.AddValue($"dev{x}_sen{y}_senadr", sen.Settings.SensorAddress)
                    info.AddValue($"dev{x}_sen{y}_dev7BITS", CStr(sen.Is7Bits))

                    info.AddValue($"dev{x}_sen{y}_header_na", sen.Header.Name)
                    info.AddValue($"dev{x}_sen{y}_header_id", sen.Header.IdentificationNumber)
                    info.AddValue($"dev{x}_sen{y}_header_vs", sen.Header.FirmwareVersion)
                    info.AddValue($"dev{x}_sen{y}_header_st", sen.Header.Status_st)
                    info.AddValue($"dev{x}_sen{y}_header_su", sen.Header.Status_su)
                    info.AddValue($"dev{x}_sen{y}_header_sc", sen.Header.Status_sc)
                    info.AddValue($"dev{x}_sen{y}_header_in", sen.Header.CommunicationInterface)
                    info.AddValue($"dev{x}_sen{y}_header_sn", sen.Header.Serialnumber)
                    info.AddValue($"dev{x}_sen{y}_header_bn", sen.Header.ArticleNumber)

                    paramheadercnt = sen.SupportedParameters.Length
                    info.AddValue($"dev{x}_sen{y}_pahd_cnt", CStr(paramheadercnt))
                    For h As Integer = 0 To paramheadercnt - 1

                        info.AddValue($"dev{x}_sen{y}_pahd{h}_selectednumber", CStr(sen.SupportedParameters(h).SelectedNumber))
                    Next

                Next
            Next

            ' The devs_ keys come after all device keys. The loader reads them only after its
            ' device loop finishes.
            info.AddValue("devs_devno", Me.SelectedDeviceNumber(False))
            info.AddValue("devs_senno", Me.SelectedSensorNumber(False))
            info.AddValue("devs_param", Me.SelectedParameterName)
            info.AddValue("devs_masked", Me.Masked)
            info.AddValue("devs_connectondiscoverfound", Me.ConnectOnDiscoverFound)
            info.AddValue("devs_pyrlastusedfile", Me.LastUsedPyrFile)

            ' Raised after every key has been added, so its handlers see the complete data.
            RaiseEvent FileStreamSaving(Me, API.File.File.FileStreamSaving(New FileStreamSavingEventArgs(SaveFileName, Me, info, context)))
        Catch ex As Exception
            Me.HandleException(ex)

        Finally
            _savetostreamrunning = False
        End Try
    End Sub
#End Region

#Region " FILE "



#Region " HELPERS "
#End Region

    ''' <summary>
    ''' Shared by all instances, these remember the folder and file chosen last so the next dialog
    ''' opens there.
    ''' </summary>
    Private Shared savedirectory As String
    Private Shared savedfilename As String

    <DebuggerNonUserCode>
    Friend Shared Function ParseFullFileName(dlg As FileDialog, ByRef file As String, Optional defaultfilename As String = "") As Boolean
        If String.IsNullOrEmpty(file) Then
            dlg.Title = "DALDATOR SDK"
            dlg.Filter = "Configuration file|*.cfg"
            ' Falls back to the process's current directory when the remembered folder is unset or
            ' no longer exists.
            If IO.Directory.Exists(savedirectory) Then
                dlg.InitialDirectory = savedirectory
            Else
                dlg.InitialDirectory = CurDir()
            End If

            ' The suggested name drops its extension, and defaultfilename takes precedence over
            ' the remembered name.
            If String.IsNullOrEmpty(defaultfilename) Then
                If String.IsNullOrEmpty(savedfilename) Then
                    dlg.FileName = ""
                Else
                    dlg.FileName = IO.Path.GetFileNameWithoutExtension(savedfilename)
                End If
            Else
                dlg.FileName = IO.Path.GetFileNameWithoutExtension(defaultfilename)
            End If

            If dlg.ShowDialog = DialogResult.OK Then
                file = dlg.FileName
                savedfilename = file
                savedirectory = IO.Path.GetDirectoryName(file)
            Else
                Return False
            End If

        End If

        Return True
    End Function


    ''' <summary>
    ''' Shared across instances and exposed through LoadEmptyFileRunning, so code reached during the
    ''' load can tell it comes from LoadEmptyFile.
    ''' </summary>
    Private Shared _loadingemptyfile As Boolean

    ''' <summary>
    ''' Loads the device collection from file
    ''' </summary>
    ''' <param name="file">the configuration file name</param>
    ''' <returns>the loaded device collection</returns>
    ''' <remarks></remarks>
    '''
    Public Shared Function LoadEmptyFile(Optional file As String = "STANDARD.CFG") As DeviceCollection
        Try
            _loadingemptyfile = True
            ' Without the embedded resource, a new empty collection is returned and no file is
            ' written.
            If My.Resources.empty Is Nothing Then
                Return New DeviceCollection
            Else
                ' Writes the resource bytes to file, replacing any existing file of that name, and
                ' then loads that file. The flag is cleared in Finally even if writing or loading
                ' throws.
                IO.File.WriteAllBytes(file, My.Resources.empty)
                Return DeviceCollection.LoadFromFile(file)
            End If

        Finally
            _loadingemptyfile = False
        End Try
    End Function

    Public Shared ReadOnly Property LoadEmptyFileRunning As Boolean
        <DebuggerNonUserCode>
        Get
            Return _loadingemptyfile
        End Get
    End Property
    Public Shared Sub LoadFromFileAsync(Optional file As String = Nothing, Optional keepportopened As Boolean = False)

        ' The dialog is disposed before the work is queued, and a cancelled dialog exits without
        ' queuing anything.
        Using dlg As New OpenFileDialog
            dlg.Multiselect = False
            If Not ParseFullFileName(dlg, file, "") Then
                Exit Sub
            End If
        End Using

        ' The file name and keepportopened are packed in this order as the state object that
        ' LoadFromFileMethod receives.
        Dim filewithkeep = New Object() {file, keepportopened}

        ' The load runs on a thread-pool thread, so this method returns before the load has
        ' finished.
        ThreadPool.QueueUserWorkItem(AddressOf LoadFromFileMethod, filewithkeep)
    End Sub

#End Region

#Region "Custom"

#End Region

#Region " DALDATOR.API.Base.INode "


#End Region

#Region " DALDATOR.API.Base.Py "


#Region " PARAMETERS "

#End Region

#End Region

#Region " DALDATOR.API.Base.PyCollection(Of DALDATOR.Devices.Device)"
#End Region

End Class
