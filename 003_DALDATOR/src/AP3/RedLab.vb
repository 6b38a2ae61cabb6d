' Detects MccDaq data-acquisition boards and presents each one to the host as a device: the board
' itself is sensor 0, and each analog input channel and digital line is a further sensor. The
' shared APNDLL_/AP3DLL_ entry points answer host queries for discovery, ports, parameters, images
' and configuration streaming, and most return False when the port name is not the RedLab port so
' that other modules can answer. Discovery fills the shared FoundRedLabList, which later lookups
' search by board address. The shared _errormessage carries the outcome of many steps and is read
' right after them. RedLabParameter objects store the sensor address and masked flag of the latest
' Read/Write call, and their properties depend on those two fields, so those calls must set them
' before any property is read.
Imports System.ComponentModel
Imports DALDATOR.API.Parameter.Parameter
Imports MccDaq

Namespace AP3
    ''' <summary>
    ''' One instance wraps one MccDaq board that answered the probe in Discover, together with its
    ''' 1-based device number and its own lazily built parameter set. The hardware properties
    ''' further down query the driver on every access and turn any non-success code into a
    ''' RedLabError. The debugger display calls ToString, which reads the input mode from the board.
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Class RedLab
        Implements IDisposable

#Region "Handle Windows Reg Edit Global Installer Assemblies"
        'HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\Classes\Installer\Assemblies\Global\MccDaq,Version="9.3.1366.0",PublicKeyToken="a37eefcf5c6ca10a",Culture="neutral",FileVersion="9.3.1366.0",ProcessorArchitecture="MSIL"
        ''' <summary>
        ''' Check broad if RedLab hardware or driver is installed
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Install driver from here http://vielv.meilhaus.de/softwaredownload .aspx</remarks>
        Public Shared Function RedLabInstalled() As Boolean
            ' Static keeps the result for the life of the process, so the registry is read at most
            ' once. True and False are stored as the strings "True" and "False", and the later If
            ' converts that text back to a Boolean.
            Static assemblyRegistered As String = Nothing
            If String.IsNullOrEmpty(assemblyRegistered) Then
                'https://stackoverflow.com/questions/29942403/what-is-the-format-of-the-value-in-windows-assembly-registry-keys
                Dim assemblyRegisteredNative = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\Installer\Assemblies\Global", "MccDaq,Version=""2.9.0.0"",PublicKeyToken=""A37EEFCF5C6CA10A"",Culture=""neutral"",FileVersion=""2.9.0.0"",ProcessorArchitecture=""MSIL""", "")
                Dim assemblyRegistered32 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\Classes\Installer\Assemblies\Global", "MccDaq,Version=""2.9.0.0"",PublicKeyToken=""A37EEFCF5C6CA10A"",Culture=""neutral"",FileVersion=""2.9.0.0"",ProcessorArchitecture=""MSIL""", "")
                ' A registration under either the native registry view or the 32-bit redirected
                ' view counts as installed.
                If TypeOf assemblyRegisteredNative Is Array OrElse TypeOf assemblyRegistered32 Is Array Then
                    assemblyRegistered = True
                Else
                    assemblyRegistered = False
                End If
            End If
            ' Every call rewrites the shared error text, so a failed install check leaves its
            ' message for AP3DLL_ReadLastErrorMessage to report.
            If assemblyRegistered Then
                _errormessage = ""
                Return True
            Else
                _errormessage = "RedLab not installed on this maschine"
                Return False
            End If
        End Function
#End Region

#Region "Discover RedLab"
        ''' <summary>
        ''' Replaced as a whole on each rediscovery, so older RedLab objects and their parameter
        ''' instances, including the software range tables, are dropped. Lookups by address only see
        ''' boards from the latest Discover.
        ''' </summary>
        Public Shared FoundRedLabList() As RedLab
        ''' <summary>
        ''' Shared error channel, where empty means success. It is not cleared by every method, so
        ''' GetRedLabParameter resets it at the start of each parameter request, and callers check
        ''' it right after a call.
        ''' </summary>
        Public Shared _errormessage As String
        ''' <summary>
        ''' Runs a full discovery. It adds the number of boards found to devcnt, then reports each
        ''' board and its sensors through the callbacks. If the driver is not installed it returns
        ''' at once, leaving devcnt and FoundRedLabList unchanged.
        ''' </summary>
        Public Shared Sub AP3DLL_DiscoverAll(ByRef devcnt As Integer, ondiscfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate, ondiscprogressed As API.Discover.DiscoverModule.OnDiscoverProgressedDelegate)
            If Not RedLabInstalled() Then
                Return
            End If

            'Detect all AP3 devices
            FoundRedLabList = Discover()
            ' Adds rather than assigns because the host passes in a count already gathered from
            ' other modules.
            devcnt += FoundRedLabList.Length
            For Each curRedLab In FoundRedLabList
                Try
                    ' Sensor number 0 with both flags False selects the board-level header and
                    ' devset.
                    Dim dev0 = curRedLab.SensorsHeader(0, False, False)
                    Dim devset As API.Discover.DiscoverModule.devset = curRedLab.SensorsSettings(0, False, False)
                    'Only sensor 0
                    ondiscfound?.Invoke(New API.Discover.DiscoverModule.DiscoverFoundEventArgs(True, False, False, devset, Nothing))
                    'AIs
                    For iAI = 0 To curRedLab.AIcount - 1
                        ' Sensor numbers start at 1, and the name uses senno - 1. For example, iAI
                        ' 0 gives senno 1 and the name "A_CH0", which matches the address format
                        ' parsed later by iAI.
                        Dim header = curRedLab.SensorsHeader(iAI + 1, False, True)
                        Dim senset As API.Discover.DiscoverModule.senset = curRedLab.SensorsSettings(iAI + 1, False, True)
                        'Onlx ai sensors
                        Dim bContinue = AP3Binder.AP3DLL_RaiseDiscoverFound(New API.Discover.DiscoverModule.DiscoverFoundEventArgs(True, True, False, devset, senset), ondiscfound, ondiscprogressed)
                        ' A False reply from the host ends the whole discovery at once, so the
                        ' remaining boards are skipped and the closing update of _errormessage
                        ' does not run.
                        If Not bContinue Then
                            Return
                        End If
                    Next
                    'DIOs
                    For iDIO = 0 To curRedLab.DIOcount - 1
                        ' Digital lines are also numbered from 1 and are told apart from analog
                        ' channels only by isDio. For example, iDIO 2 gives senno 3 and the name
                        ' "DIO2".
                        Dim header = curRedLab.SensorsHeader(iDIO + 1, True, False)
                        Dim senset As API.Discover.DiscoverModule.senset = curRedLab.SensorsSettings(iDIO + 1, True, False)
                        'Onlx dio sensors
                        Dim bContinue = AP3Binder.AP3DLL_RaiseDiscoverFound(New API.Discover.DiscoverModule.DiscoverFoundEventArgs(True, True, False, devset, senset), ondiscfound, ondiscprogressed)
                        If Not bContinue Then
                            Return
                        End If
                    Next
                Catch ex As Exception
                    ' An exception on one board is shown to the user, and the loop goes on with
                    ' the next board. Sensors already reported for the failing board stay
                    ' reported.
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
                End Try
            Next
            If FoundRedLabList.Length = 0 Then
                ' An empty result becomes the message "(0) RedLab", which the host can read as
                ' zero boards found.
                _errormessage = String.Format("(0) {0}", MySettings.LNG_REDLAB)
            Else
                _errormessage = ""
            End If
        End Sub
        '------------------------------------------------------------------------------
        Public Shared Function FindRedLabBySettings(devadr As String) As RedLab
            For Each RL In FoundRedLabList
                If RL.BoardAddress = devadr Then
                    Return RL
                End If
            Next
            Return Nothing
        End Function

        '------------------------------------------------------------------------------
#End Region

#Region "Communicate Supported Functions & Port & Device"

        ''' <summary>
        ''' Builds the display header for one sensor. isDio is tested before isAi, and senno 0 with
        ''' neither flag means the board itself. Any other combination gives Nothing.
        ''' </summary>
        Default Public ReadOnly Property SensorsHeader(senno As Integer, Optional isDio As Boolean = False, Optional isAi As Boolean = False) As API.Discover.DiscoverModule.header
            Get
                If isDio Then
                    Return New API.Discover.DiscoverModule.header(String.Format("{0}{1}", MySettings.LNG_DIGITAL_INPUT_OUTPUT, senno - 1), 0, 0, 0, 0, 0, 0, -1, 0)
                ElseIf isAi Then
                    Return New API.Discover.DiscoverModule.header(String.Format("{0}{1}", MySettings.LNG_ANALOG_INPUT, senno - 1), 0, 0, 0, 0, 0, 0, -1, 0)
                ElseIf senno = 0 Then
                    'RedLab
                    Return New API.Discover.DiscoverModule.header(BoardName, 0, 0, 0, 0, 0, 0, -1, 0)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the host's settings record. A sensor gets a senset named like its header, and the
        ''' board gets a devset carrying the RedLab port name and the board address. The result is
        ''' Object because the two record types differ, so callers cast it.
        ''' </summary>
        Public ReadOnly Property SensorsSettings(senno As Integer, Optional isDio As Boolean = False, Optional isAi As Boolean = False) As Object
            Get
                If isDio Then
                    Return New API.Discover.DiscoverModule.senset(String.Format("{0}{1}", MySettings.LNG_DIGITAL_INPUT_OUTPUT, senno - 1), 0, SensorsHeader(senno, isDio, isAi))
                ElseIf isAi Then
                    Return New API.Discover.DiscoverModule.senset(String.Format("{0}{1}", MySettings.LNG_ANALOG_INPUT, senno - 1), 0, SensorsHeader(senno, isDio, isAi))
                ElseIf senno = 0 Then
                    'RedLab
                    Return New API.Discover.DiscoverModule.devset(MySettings.LNG_REDLAB_PORT_NAME, BoardAddress, 0, 0, 0, 0, SensorsHeader(senno, isDio, isAi))
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Shared Function AP3DLL_ReadLastErrorMessage(ByRef result As String, port As String) As Boolean
            ' The error text is given only for the RedLab port. Returning False lets the host ask
            ' other modules.
            If Not port = RedLab.MySettings.LNG_REDLAB_PORT_NAME Then
                Return False
            End If
            If Not String.IsNullOrEmpty(_errormessage) Then
                result = _errormessage
            Else
                result = ""
            End If
            Return True
        End Function

        ''' <summary>
        ''' Part of a chained count: result arrives holding the total from earlier modules. That
        ''' total becomes the first index of this module's parameters, and the eight enum entries
        ''' are added on. For example, "12" sets ParameterStartIndex to 12 and returns 20.
        ''' Non-numeric input is left as it is.
        ''' </summary>
        Public Shared Sub APNDLL_ReadParamCount(ByRef result As String)
            If RedLabInstalled() AndAlso IsNumeric(result) Then
                ParameterStartIndex = CInt(result)
                result = CDbl(result) + AvailableParameters.Count
            End If
        End Sub


        'Returns the short name for an available sensor
        Shared Sub APNDLL_ReadParamShortNameByIndex(ByRef result As String, param_index As Integer)
            ' The index lookups use an empty sensor address and masked output, so they describe
            ' the template parameter rather than any real sensor.
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_shortname)
        End Sub

        'Returns the long name for an available sensor
        Shared Sub APNDLL_ReadParamFullNameByIndex(ByRef result As String, param_index As Integer)
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_longname)
        End Sub
        'Returns the description for an available sensor
        Shared Sub APNDLL_ReadParamDescriptionByIndex(ByRef result As String, param_index As Integer)
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_description)
        End Sub

        'Returns the group name for an available sensor
        Shared Sub APNDLL_ReadParamGroupNameByIndex(ByRef result As String, param_index As Integer)
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_groupname)
        End Sub

        'Returns the measurable state for an available sensor
        Shared Sub APNDLL_ReadParamMeasurableByIndex(ByRef result As String, param_index As Integer)
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_measurable)
        End Sub

        'Returns the function for an available sensor
        Shared Sub APNDLL_ReadParamFunctionByIndex(ByRef result As String, param_index As Integer)
            result = FindAvailableParameterByIndex(param_index, API.Parameter.Parameter.ParameterProperty.param_function)
        End Sub

        ''' <summary>
        ''' Turns a raw list position into its display name for the named parameter. Any error text
        ''' left by the lookup replaces the result. The True return means the request was handled,
        ''' not that it succeeded.
        ''' </summary>
        Public Shared Function APNDLL_ReadParamMaskBySettings(ByRef result As String,
                                                      parameter_name As String,
                                                      val2msk As String,
                                                      port As String,
                                                      devadr As String,
                                                      devbaud As Integer,
                                                      senadr As String,
                                                      brefreshSensorCount As Integer,
                                                      b7BITS As Integer,
                                                      ponfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate) As Boolean
            If Not port = RedLab.MySettings.LNG_REDLAB_PORT_NAME Then
                Return False
            End If
            If Not RedLabInstalled() Then
                Return False
            End If
            ' May trigger a discovery as a side effect if no boards are known yet. It also clears
            ' _errormessage before the lookup.
            Dim prm = GetRedLabParameter(parameter_name, port, devadr, devbaud, senadr, ponfound)
            If prm IsNot Nothing Then
                result = prm.ReadParamMaskBySettings(val2msk)
            End If
            If Not String.IsNullOrEmpty(_errormessage) Then
                result = _errormessage
            End If
            Return True
        End Function

        ''' <summary>
        ''' Reads one property of a parameter on the given board and sensor. When the lookup fails,
        ''' a param_supported query answers "False" so the host simply hides the parameter. Any
        ''' other property sets "DRV??", which then becomes the result.
        ''' </summary>
        Public Shared Function APNDLL_ReadParamPropertyBySettings(ByRef result As String,
                                                      param_property As API.Parameter.Parameter.ParameterProperty,
                                                      bmaksed As Boolean,
                                                      parameter_name As String,
                                                      port As String,
                                                      devadr As String,
                                                      devbaud As Integer,
                                                      senadr As String,
                                                      brefreshSensorCount As Boolean,
                                                      b7BITS As Boolean,
                                                      ponfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate) As Boolean
            If Not port = RedLab.MySettings.LNG_REDLAB_PORT_NAME Then
                Return False
            End If
            If Not RedLabInstalled() Then
                Return False
            End If
            Dim prm = GetRedLabParameter(parameter_name, port, devadr, devbaud, senadr, ponfound)
            If Not String.IsNullOrEmpty(_errormessage) OrElse prm Is Nothing Then
                Select Case param_property
                    Case API.Parameter.Parameter.ParameterProperty.param_supported
                        result = False.ToString
                    Case Else
                        _errormessage = "DRV??"
                End Select
            Else
                ' bmaksed is passed through as the masked flag. It therefore decides whether
                ' enumerated values come back as names or as list positions.
                result = prm.ReadPropertyValue(senadr, param_property, bmaksed)
            End If
            If Not String.IsNullOrEmpty(_errormessage) Then
                result = _errormessage
            End If
            Return True
        End Function
        ''' <summary>
        ''' Write value property of parameter
        ''' </summary>
        ''' <param name="result"></param>
        ''' <param name="parameter_name"></param>
        ''' <param name="newvalue"></param>
        ''' <param name="port"></param>
        ''' <param name="devadr"></param>
        ''' <param name="devbaud"></param>
        ''' <param name="senadr"></param>
        ''' <param name="brefreshSensorCount"></param>
        ''' <param name="b7BITS"></param>
        ''' <param name="ponfound"></param>
        ''' <param name="pReloadRequired">Causes that sensor/value must rediscovered</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function APNDLL_WriteParamValBySettings(ByRef result As String,
                                                      parameter_name As String,
                                                      newvalue As String,
                                                      port As String,
                                                      devadr As String,
                                                      devbaud As Integer,
                                                      senadr As String,
                                                      brefreshSensorCount As Integer,
                                                      b7BITS As Integer,
                                                      ponfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate,
                                                      pReloadRequired As API.Cfg.Cfg.OnReloadRequiredDelegate,
                                                      masked As Integer) As Boolean
            ' Writes a parameter only when it differs from the current value, re-reads the result,
            ' then tells the host which dependent items need reloading. Here the install check
            ' runs before the port check, so a missing driver returns False even for other ports.
            If Not RedLabInstalled() Then
                Return False
            End If
            If Not port = RedLab.MySettings.LNG_REDLAB_PORT_NAME Then
                Return False
            End If

            Dim bsupportedparam = True
            Dim RL = FindRedLabBySettings(devadr)
            If RL Is Nothing Then
                ' Once the port matches, True is returned even when the board or the write fails.
                ' Failures reach the host only through _errormessage.
                Return bsupportedparam
            End If
            Dim prm = GetRedLabParameter(parameter_name, port, devadr, devbaud, senadr, ponfound)

            ' Reading first makes the comparison below possible and shows up read errors before
            ' any write is tried.
            Dim oldvalue = prm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, masked <> 0)
            'Mögliche Fehler bei Read:
            If Not _errormessage = "" Then
                Return bsupportedparam
            End If
            ' Values are compared as text, so "3" and "03" count as different and would cause a
            ' write.
            If oldvalue = newvalue Then
                result = oldvalue
                Return bsupportedparam
            End If
            ' The write result is replaced by a fresh read below, so result ends up holding the
            ' value the hardware actually reports.
            result = prm.WriteParameterValue(newvalue, senadr, masked <> 0)
            If Not _errormessage = "" Then
                Return bsupportedparam
            End If
            result = prm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, masked <> 0)
            If pReloadRequired Is Nothing Then
                Return bsupportedparam
            End If
            ' Each entry names something the host must reload after this change. An empty list
            ' means nothing else depends on the parameter.
            Dim rlist As New List(Of String)
            Select Case parameter_name
                ' Changing the input mode changes AIcount between 4 and 8, so the whole device is
                ' named for reload through its formatted port and address string.
                Case RedLabParameterName.ai_inputmode.ToString
                    Dim rvv = API.Str.Str.PySettingsToFormattedString(port, RL.BoardAddress, 0, Nothing)
                    rlist.Add(rvv)
                ' The range decides how ai_reading is converted and what its limits are. Likewise,
                ' the direction decides whether io_state is writable and reports as DI or DO.
                Case RedLabParameterName.ai_range.ToString
                    rlist.Add(RedLabParameterName.ai_reading.ToString)
                Case RedLabParameterName.io_direction.ToString
                    rlist.Add(RedLabParameterName.io_state.ToString)
            End Select
            If rlist.Count = 0 Then
                Return bsupportedparam
            End If
            ' Only an input-mode change asks the host for a reload with digits. No case asks for
            ' units.
            Dim bhasdigits = (parameter_name = RedLabParameterName.ai_inputmode.ToString)
            Dim bneedsunit = False
            Dim devlen = FoundRedLabList.Length
            Dim senlen = RL.AIcount + RL.DIOcount
            Dim devno = RL.DeviceNumber
            ' Taken from the sensor address given to the last read. For example, "A_CH2" gives 3,
            ' and the board address "" gives the board's SensorNumber, 0.
            Dim senno = prm.SensorNumber
            Dim sv As API.Discover.DiscoverModule.senset
            For Each rvv In rlist
                Dim dv As API.Discover.DiscoverModule.devset = RL.SensorsSettings(0)
                ' For the board (senno 0) no sensor record is built, so sv stays Nothing in the
                ' event.
                If senno > 0 Then
                    sv = RL.SensorsSettings(senno, prm.IsDIO, prm.IsAI)
                End If
                Dim rreq = New API.Cfg.Cfg.ReloadRequiredEventArgs(devno, senno, bhasdigits, bneedsunit, parameter_name, newvalue, rvv, dv, sv)
                pReloadRequired(rreq)
                ' The host sets discoverhandled once it has reloaded, and that stops any further
                ' notices.
                If rreq.discoverhandled Then
                    Exit For
                End If
            Next
            Return bsupportedparam
        End Function
        ''' <summary>
        ''' Resolves the named parameter on the board at devadr, after clearing _errormessage. If no
        ''' boards are known yet (for example after a configuration reload), it first runs a silent
        ''' discovery. It returns Nothing when the driver is missing, discovery fails, the address
        ''' matches no board, or the name is unknown.
        ''' </summary>
        Public Shared Function GetRedLabParameter(parameter_name As String,
                                                      port As String,
                                                      devadr As String,
                                                      devbaud As Integer,
                                                      senadr As String,
                                                      ponfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate) As RedLabParameter

            If Not RedLabInstalled() Then
                Return Nothing
            End If
            _errormessage = ""
            If FoundRedLabList Is Nothing OrElse FoundRedLabList.Length = 0 Then
                'When reloading a cfg file and editing or scanning a device, then a new device instance must be created.
                'There is no other chance as delete the old ones.
                Dim tmpAllCnt As Integer = 0
                ' A throwaway counter is used so the host's own device count is not changed by
                ' this implicit discovery.
                AP3DLL_DiscoverAll(tmpAllCnt, ponfound, Nothing)
                If Not String.IsNullOrEmpty(_errormessage) Then
                    Return Nothing
                End If
            End If

            Dim RL As RedLab = FindRedLabBySettings(devadr)
            If RL Is Nothing OrElse Not String.IsNullOrEmpty(_errormessage) Then
                Return Nothing
            End If
            ' Returns the board's own parameter instance, whose state is shared by every later
            ' call for that board.
            Return RL.FindSupportedParameterByShortName(parameter_name)
        End Function

        ''' <summary>
        ''' The body is empty, so the list passed in comes back unchanged.
        ''' </summary>
        Public Shared Sub APNDLL_ReadForbiddenParameters(ByRef li As List(Of String))
        End Sub

        ''' <summary>
        ''' Picks an icon key and bitmap for the port, device, sensor or parameter. Sensors are told
        ''' apart by address prefix, and only ai_reading and io_state have parameter icons. Every
        ''' other case returns False so the host can use a default.
        ''' </summary>
        Public Shared Function APNDLL_GetImageBySettings(ByRef imagekey As String,
                                                         ByRef image As Bitmap,
                                                         port As String,
                                                         devadr As String,
                                                         devbaud As Integer,
                                                         senadr As String,
                                                         paramname As String,
                                                         wantedimage As API.Image.Image.WantedImage) As Boolean
            If Not port = RedLab.MySettings.LNG_REDLAB_PORT_NAME Then
                Return False
            End If
            Select Case wantedimage
                Case API.Image.Image.WantedImage.port
                    imagekey = "port_redlab"
                    image = API.Resources22.Resources22.redlab16
                    Return True
                Case API.Image.Image.WantedImage.device
                    imagekey = "dev_redlab"
                    image = API.Resources22.Resources22.redlab16
                    Return True
                Case API.Image.Image.WantedImage.sensor
                    ' The prefixes come from MySettings, so renaming them there changes which
                    ' addresses get the analog and digital icons.
                    If senadr.StartsWith(MySettings.LNG_ANALOG_INPUT) Then
                        imagekey = "sen_redlab_ai"
                        image = API.Resources22.Resources22.ana16
                        Return True
                    Else
                        If senadr.StartsWith(MySettings.LNG_DIGITAL_INPUT_OUTPUT) Then
                            imagekey = "sen_redlab_dio"
                            image = API.Resources22.Resources22.dig16
                            Return True
                        End If
                    End If
                    Return False

                Case API.Image.Image.WantedImage.parameter
                    Select Case paramname

                        Case RedLabParameterName.ai_reading.ToString
                            imagekey = paramname
                            image = API.Resources22.Resources22.adc16
                            Return True
                        Case RedLabParameterName.io_state.ToString
                            imagekey = paramname
                            image = API.Resources22.Resources22.of16
                            Return True
                    End Select
            End Select
            Return False
        End Function
#End Region

#Region "Communicate Port Routines"
        ''' <summary>
        ''' Both start indexes are recorded during the host's chained count calls. Later lookups by
        ''' index compare against them, so the count calls must come first.
        ''' </summary>
        Public Shared PortStartIndex As Integer
        Public Shared ParameterStartIndex As Integer
        ''' <summary>
        ''' This module adds exactly one virtual port to the chained count. For example, "3" records
        ''' PortStartIndex 3 and returns 4.
        ''' </summary>
        Public Shared Sub APNDLL_ReadAvailablePortCount(ByRef result As String, porttype As API.Port.Port.PORT_TYPE)
            If IsNumeric(result) Then
                PortStartIndex = CInt(result)
                result = CDbl(result) + 1
            End If
        End Sub

        Public Shared Sub APNDLL_ReadAvailablePortByIndex(ByRef result As String, portindex As Long, porttype As API.Port.Port.PORT_TYPE)
            ' Only the index recorded during counting yields the RedLab port name, and every other
            ' index leaves result unchanged.
            If portindex = PortStartIndex Then
                result = MySettings.LNG_REDLAB_PORT_NAME
            End If
        End Sub

        Public Shared Function APNDLL_OpenPort(ByRef result As String, port As String, n As Integer) As Boolean
            ' Opening, checking and closing the virtual port do nothing on the hardware. They only
            ' confirm that the port name belongs to this module.
            If port = MySettings.LNG_REDLAB_PORT_NAME Then
                result = ""
                Return True
            Else
                Return False
            End If
        End Function

        Public Shared Function APNDLL_PortOpened(ByRef result As String, port As String) As Object
            If port = MySettings.LNG_REDLAB_PORT_NAME Then
                result = ""
                Return True
            Else
                Return False
            End If
        End Function

        '------------------------------------------------------------------------------
        Public Shared Function APNDLL_ClosePort(ByRef result As String, port As String, onportclosing As API.Port.Port.OnPortClosingDelegate, onportclosed As API.Port.Port.OnPortClosedDelegate, checkwasopened As Integer) As Boolean
            If port = MySettings.LNG_REDLAB_PORT_NAME Then
                result = ""
                Return True
            Else
                Return False
            End If
        End Function
#End Region

#Region "Communicate AvailableParams"

        ''' <summary>
        ''' Per-board convenience wrappers used by file streaming. They look up the parameter by
        ''' short name and return Nothing for an unknown name.
        ''' </summary>
        Public Overridable Function ReadPropertyValue(senadr As String, paramname As String, prop As API.Parameter.Parameter.ParameterProperty, bmasked As Boolean) As String
            Dim param = FindSupportedParameterByShortName(paramname)
            If param IsNot Nothing Then
                Return param.ReadPropertyValue(senadr, prop, bmasked)
            End If
            Return Nothing
        End Function

        Public Overridable Function WritePropertyValue(newvalue As String, senadr As String, paramname As String, bmasked As Boolean) As String
            Dim param = FindSupportedParameterByShortName(paramname)
            If param IsNot Nothing Then
                Return param.WriteParameterValue(newvalue, senadr, bmasked)
            End If
            Return Nothing
        End Function

#End Region

#Region "Subclasses"
        ''' <summary>
        ''' The declaration order defines each parameter's offset from ParameterStartIndex, since
        ''' both parameter lists are built by walking the enum values. For example, ai_range is at
        ''' offset 4, so reordering members changes the indexes the host sees.
        ''' </summary>
        Public Enum RedLabParameterName
            RL_name 'Board name
            RL_sn 'Board serial number
            RL_fw 'Board firmware version
            ai_inputmode 'Analog input mode
            ai_range 'Analog input range
            ai_reading 'Analog input reading
            io_direction 'Digital direction
            io_state 'Digital state
        End Enum

        ''' <summary>
        ''' One object per parameter name, tied to a board, or to none for the shared templates. Its
        ''' answers depend on _senadr and _masked, which every Read/Write call overwrites, so a
        ''' single instance serves every sensor of its board one call at a time.
        ''' </summary>
        Public Class RedLabParameter : Inherits AP3Binder.DaldatorCompatibleParameter
            Public ReadOnly Property RedLab As RedLab
                Get
                    Return _redlab
                End Get
            End Property
            ''' <summary>
            ''' Nothing for the templates in AvailableParameters. Value, Maximum, Minimum and
            ''' Enabled reach through it to the hardware, so they need a board-bound instance.
            ''' </summary>
            Friend WithEvents _redlab As RedLab
            Friend _paramenum As RedLabParameterName
            ''' <summary>
            ''' Ranges are kept only in software, one slot per analog channel number (0 to 20). Each
            ''' reading passes its channel's range to the driver, and since only the board's
            ''' ai_range instance writes here, that instance holds the ranges for the board.
            ''' </summary>
            Private _ai_range(0 To 20) As Range
            'Parameter specific
            Friend _masked As Boolean
            ''' <summary>
            ''' The sensor address of the current call: "" for the board, an "A_CH" or "DIO" prefix
            ''' plus a channel number for sensors.
            ''' </summary>
            Private _senadr As String
            Public Const NOTFOUND As Integer = -1
            Public Sub New(paramname As String)
                Call Me.New(Nothing, paramname)
            End Sub

            Public Sub New(redlab As RedLab, paramname As String)
                _redlab = redlab
                ' Enum.Parse throws for a name that is not a RedLabParameterName member, so only
                ' enum names can build a parameter.
                Me._paramenum = [Enum].Parse(GetType(RedLabParameterName), paramname)
                ctr()
            End Sub

            ''' <summary>
            ''' Writes through the Value setter and returns the value read back afterwards. Errors
            ''' are not thrown; they go into _errormessage, and the method does not clear that field
            ''' first, because GetRedLabParameter already has.
            ''' </summary>
            Public Overridable Function WriteParameterValue(newvalue As String, senadr As String, bmasked As Boolean) As String
                'Check if RedLab installed
                If Not RedLabInstalled() Then
                    Return Nothing
                End If
                ' These fields must be set before touching Value, because the setter uses them to
                ' pick the channel and to decide between names and list positions.
                Me._senadr = senadr
                Me._masked = bmasked
                Try
                    Me.Value = newvalue
                Catch ex As Exception
                    _errormessage = ex.Message
                End Try
                If String.IsNullOrEmpty(_errormessage) Then
                    Return ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, bmasked)
                Else
                    ' The read-back may fail too and overwrite the shared message. The first
                    ' error, from the write, is saved and restored so it is the one reported.
                    Dim savedmsg = _errormessage
                    Dim tmp = ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, bmasked)
                    _errormessage = savedmsg
                    Return tmp
                End If
            End Function

            ''' <summary>
            ''' Dispatches a property request after storing the call's sensor address and masked
            ''' flag. Any exception, including the ones thrown for hexaddress and senadr, becomes
            ''' _errormessage and a Nothing result, so callers see no exceptions from here.
            ''' </summary>
            Public Overrides Function ReadPropertyValue(senadr As String, prop As API.Parameter.Parameter.ParameterProperty, bmasked As Boolean) As Object
                If Not RedLabInstalled() Then
                    Return Nothing
                End If
                Me._senadr = senadr
                Me._masked = bmasked

                Try
                    Select Case prop
                        Case ParameterProperty.param_supported : Return Supported

                        Case ParameterProperty.param_description : Return Description
                        Case ParameterProperty.param_digits : Return Digits

                        Case ParameterProperty.param_enabled : Return Enabled

                        Case ParameterProperty.param_factor : Return Factor
                        Case ParameterProperty.param_longname : Return FullName

                        Case ParameterProperty.param_groupname : Return GroupName
                        Case ParameterProperty.param_function : Return [Function]
                        Case ParameterProperty.param_hexaddress : Throw New NotImplementedException
                        Case ParameterProperty.param_masked : Return Masked
                        Case ParameterProperty.param_maximum : Return Maximum

                        Case ParameterProperty.param_measurable : Return Measurable
                        Case ParameterProperty.param_minimum : Return Minimum
                        Case ParameterProperty.param_shortname : Return ShortName
                        Case ParameterProperty.param_readonly : Return [ReadOnly]
                        Case ParameterProperty.param_senadr : Throw New NotImplementedException
                        Case ParameterProperty.param_signed : Return Signed
                        Case ParameterProperty.param_type : Return Type

                        Case ParameterProperty.param_unit : Return Unit

                        Case ParameterProperty.param_value : Return Value

                        Case ParameterProperty.param_visible : Return Visible
                        Case Else
                            _errormessage = "DRV??"
                            Return Nothing
                    End Select
                Catch ex As Exception
                    _errormessage = ex.Message
                    Return Nothing
                End Try
            End Function

            ''' <summary>
            ''' The enum member name doubles as the short name, which is the key used by every
            ''' lookup by name.
            ''' </summary>
            Public Overrides ReadOnly Property ShortName As String
                Get
                    Return Me._paramenum.ToString
                End Get
            End Property

            Public Overrides ReadOnly Property FullName As String
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name : Return "Board name"
                        Case RedLabParameterName.RL_fw : Return "Board firmware version"
                        Case RedLabParameterName.RL_sn : Return "Board serial number"
                        Case RedLabParameterName.ai_inputmode : Return "Analog input mode"
                        Case RedLabParameterName.ai_range : Return "Analog input range"
                        Case RedLabParameterName.ai_reading : Return "Analog input reading"
                        Case RedLabParameterName.io_direction : Return "Digital direction"
                        Case RedLabParameterName.io_state : Return "Digital state"
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Description As String
                Get
                    Return Me.FullName
                End Get
            End Property

            ''' <summary>
            ''' Board information is grouped under the RedLab label from MySettings, while channel
            ''' settings use the fixed "Analog" and "Digital" groups.
            ''' </summary>
            Public Overrides ReadOnly Property GroupName As String
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return MySettings.LNG_REDLAB
                        Case RedLabParameterName.ai_inputmode : Return "Analog"
                        Case RedLabParameterName.ai_range : Return "Analog"
                        Case RedLabParameterName.ai_reading : Return "Analog"
                        Case RedLabParameterName.io_direction : Return "Digital"
                        Case RedLabParameterName.io_state : Return "Digital"
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property [Function] As String
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return ""
                        Case RedLabParameterName.ai_inputmode : Return ""
                        Case RedLabParameterName.ai_range : Return ""
                        Case RedLabParameterName.ai_reading : Return "AI"
                        Case RedLabParameterName.io_direction : Return ""
                        ' A digital line reports "DI" or "DO" according to its current direction,
                        ' which is read through the board's io_direction parameter at the same
                        ' sensor address. An unmasked position is first turned back into a
                        ' direction name, so both forms compare against the enum names.
                        Case RedLabParameterName.io_state
                            If _redlab Is Nothing Then Return ""
                            Dim dioprm = _redlab.FindSupportedParameterByShortName(RedLabParameterName.io_direction.ToString)
                            If dioprm Is Nothing Then Return ""
                            Dim msk = dioprm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, Masked).ToString
                            If Not Masked Then
                                msk = DIODirectionList(CInt(msk))
                            End If
                            Select Case msk
                                Case DigitalPortDirection.DigitalIn.ToString : Return "DI"
                                Case DigitalPortDirection.DigitalOut.ToString : Return "DO"
                                Case Else
                                    Return ""
                            End Select
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Index is the position in the owning list plus ParameterStartIndex, or -1 if the
            ''' object is not in the list. Both lists follow enum order, so for example, with a
            ''' start of 12, io_state at position 7 gets 19 whether or not it has a board.
            ''' </summary>
            Public Overrides ReadOnly Property Index As Integer
                Get
                    Dim lIndex = If(_redlab Is Nothing, AvailableParameters.IndexOf(Me), _redlab.SupportedParameters.IndexOf(Me))
                    If lIndex > -1 Then lIndex += ParameterStartIndex
                    Return lIndex
                End Get
            End Property

            ''' <summary>
            ''' Maps a raw list position to its name for enumerated parameters, and passes readings
            ''' through unchanged. CInt and the list indexer throw on non-numeric or out-of-range
            ''' input, for example position 4 for ai_range, whose list holds four entries.
            ''' </summary>
            Public Overridable Function ReadParamMaskBySettings(val2msk As String) As String
                Select Case Me._paramenum
                    Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return ""
                    Case RedLabParameterName.ai_inputmode : Return AInputModeList(CInt(val2msk))
                    Case RedLabParameterName.ai_range : Return AInputRangeList(CInt(val2msk))
                    Case RedLabParameterName.ai_reading : Return val2msk
                    Case RedLabParameterName.io_direction : Return DIODirectionList(CInt(val2msk))
                    Case RedLabParameterName.io_state : Return DIOStateList(CInt(val2msk))
                    Case Else
                        Throw New NotImplementedException
                End Select
            End Function

            Public Overrides ReadOnly Property Measurable As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return False
                        Case RedLabParameterName.ai_inputmode : Return False
                        Case RedLabParameterName.ai_range : Return False
                        Case RedLabParameterName.ai_reading : Return True
                        Case RedLabParameterName.io_direction : Return False
                        Case RedLabParameterName.io_state : Return True
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Digits As Integer
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return 0
                        Case RedLabParameterName.ai_inputmode : Return 0
                        Case RedLabParameterName.ai_range : Return 0
                        ' Three digits matches the "0.000" format used when an analog reading is
                        ' turned into text.
                        Case RedLabParameterName.ai_reading : Return 3
                        Case RedLabParameterName.io_direction : Return 0
                        Case RedLabParameterName.io_state : Return 0
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Factor As Single
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return 1
                        Case RedLabParameterName.ai_inputmode : Return 1
                        Case RedLabParameterName.ai_range : Return 1
                        Case RedLabParameterName.ai_reading : Return 1
                        Case RedLabParameterName.io_direction : Return 1
                        Case RedLabParameterName.io_state : Return 1
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Signed As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return False
                        Case RedLabParameterName.ai_inputmode : Return False
                        Case RedLabParameterName.ai_range : Return False
                        Case RedLabParameterName.ai_reading : Return True
                        Case RedLabParameterName.io_direction : Return False
                        Case RedLabParameterName.io_state : Return False
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Unit As String
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return ""
                        Case RedLabParameterName.ai_inputmode : Return ""
                        Case RedLabParameterName.ai_range : Return ""
                        Case RedLabParameterName.ai_reading : Return "V"
                        Case RedLabParameterName.io_direction : Return ""
                        Case RedLabParameterName.io_state : Return ""
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Limits follow the masked flag: names or units when masked, list positions when not.
            ''' For example, an unmasked ai_range gives 3, the last position of the four-entry range
            ''' list, and a masked one gives "Bip10Volts". Sensors for which the parameter does not
            ''' apply report "n.s.".
            ''' </summary>
            Public Overrides ReadOnly Property Maximum As String
                Get
                    If Not Supported Then
                        Return "n.s."
                    End If
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return ""
                        Case RedLabParameterName.ai_inputmode : Return If(Masked, AInputModeList(AInputModeList.Count - 1), AInputModeList.Count - 1)
                        Case RedLabParameterName.ai_range : Return If(Masked, AInputRangeList(AInputRangeList.Count - 1), AInputRangeList.Count - 1)
                        Case RedLabParameterName.ai_reading
                            'AI
                            Dim rngmsk As String = Nothing
                            ' The reading's limit follows the channel's current range, read from
                            ' the board's ai_range parameter at the same sensor address.
                            ' Bip10Volts is assumed if that parameter cannot be found.
                            Dim rngprm = Me._redlab.FindSupportedParameterByShortName(RedLabParameterName.ai_range.ToString)
                            Dim rng As Range
                            If rngprm IsNot Nothing Then
                                rngmsk = rngprm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, Masked).ToString
                                If Not Masked Then
                                    rngmsk = AInputRangeList(CInt(rngmsk))
                                End If
                                ' Masked text is already an enum name, and unmasked text is first
                                ' turned from a list position into a name, so Enum.Parse gets a
                                ' name in both cases.
                                rng = [Enum].Parse(GetType(Range), rngmsk)
                            Else
                                rng = Range.Bip10Volts
                            End If
                            Dim ret As String = 0
                            ' The bound is the range's magnitude in volts. For example, Bip5Volts
                            ' gives "5", or "5V" when masked. The two fractional ranges match a
                            ' Case with no body, so the result stays at 0.
                            Select Case rng
                                Case Range.Bip1Volts : ret = 1
                                Case Range.Bip2Volts : ret = 2
                                Case Range.Bip5Volts : ret = 5
                                Case Range.Bip10Volts : ret = 10
                                Case Range.Bip2Pt5Volts
                                Case Range.Bip1Pt25Volts
                            End Select
                            If Masked Then
                                ret = ret & Unit
                            End If
                            Return ret

                        Case RedLabParameterName.io_direction : Return If(Masked, DIODirectionList(DIODirectionList.Count - 1), DIODirectionList.Count - 1)
                        Case RedLabParameterName.io_state : Return If(Masked, DIOStateList(DIOStateList.Count - 1), DIOStateList.Count - 1)
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Mirrors Maximum, using the first list entry or position 0 for enumerated parameters
            ''' and the negative magnitude for readings. For example, Bip2Volts gives "-2V" when
            ''' masked.
            ''' </summary>
            Public Overrides ReadOnly Property Minimum As String
                Get
                    If Not Supported Then
                        Return "n.s."
                    End If
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return ""
                        Case RedLabParameterName.ai_inputmode : Return If(Masked, AInputModeList(0), 0)
                        Case RedLabParameterName.ai_range : Return If(Masked, AInputRangeList(0), 0)
                        Case RedLabParameterName.ai_reading
                            'AI
                            Dim rngmsk As String = Nothing
                            Dim rngprm = Me._redlab.FindSupportedParameterByShortName(RedLabParameterName.ai_range.ToString)
                            Dim rng As Range
                            If rngprm IsNot Nothing Then
                                rngmsk = rngprm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, Masked).ToString
                                If Not Masked Then
                                    rngmsk = AInputRangeList(CInt(rngmsk))
                                End If
                                rng = [Enum].Parse(GetType(Range), rngmsk)
                            Else
                                rng = Range.Bip10Volts
                            End If
                            Dim ret As String = 0
                            Select Case rng
                                Case Range.Bip1Volts : ret = -1
                                Case Range.Bip2Volts : ret = -2
                                Case Range.Bip5Volts : ret = -5
                                Case Range.Bip10Volts : ret = -10
                                Case Range.Bip2Pt5Volts
                                Case Range.Bip1Pt25Volts
                            End Select
                            If Masked Then
                                ret = ret & Unit
                            End If
                            Return ret


                        Case RedLabParameterName.io_direction : Return If(Masked, DIODirectionList(0), 0)
                        Case RedLabParameterName.io_state : Return If(Masked, DIOStateList(0), 0)
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Every analog channel starts at the ±10 V range until a range is written or loaded
            ''' from a configuration.
            ''' </summary>
            Private Sub ctr()
                For index As Integer = 0 To _ai_range.Length - 1
                    _ai_range(index) = Range.Bip10Volts
                Next
            End Sub

            ''' <summary>
            ''' Reads the live value for the current sensor. When masked it returns names and
            ''' readings with unit; when not, it returns list positions and bare numbers. Sensors
            ''' for which the parameter does not apply answer "n.s." without touching the hardware.
            ''' </summary>
            Public Overrides Property Value As String
                Get
                    If Not Supported Then
                        Return "n.s."
                    End If
                    Dim rngmsk As String = ""
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name : Return _redlab.BoardName
                        Case RedLabParameterName.RL_sn : Return _redlab.BoardSerialNum
                        Case RedLabParameterName.RL_fw : Return _redlab.BoardVersion
                        ' Unmasked, the current mode's position in AInputModeList is returned as
                        ' text, which is the form ReadParamMaskBySettings and the setter accept
                        ' back.
                        Case RedLabParameterName.ai_inputmode : Return If(Masked, _redlab.AInputMode.ToString, AInputModeList.IndexOf(_redlab.AInputMode.ToString))
                        ' The range is taken from the software table for this channel, not from
                        ' the board.
                        Case RedLabParameterName.ai_range : Return If(Masked, _ai_range(iAI).ToString, AInputRangeList.IndexOf(_ai_range(iAI).ToString))
                        Case RedLabParameterName.ai_reading
                            'AI
                            Dim rngprm = _redlab.FindSupportedParameterByShortName(RedLabParameterName.ai_range.ToString)
                            Dim rng As Range
                            If rngprm IsNot Nothing Then
                                ' Finds the channel's range the same way as Maximum, so a reading
                                ' and its limits always use the same range.
                                rngmsk = rngprm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, Masked).ToString
                                If Not Masked Then
                                    rngmsk = AInputRangeList(CInt(rngmsk))
                                End If
                                rng = [Enum].Parse(GetType(Range), rngmsk)
                            Else
                                rng = Range.Bip10Volts
                            End If
                            ' The driver converts the raw count using the same range that was used
                            ' to sample it, and the result is formatted with three decimals.
                            Dim ret = _redlab.AI(iAI, rng).ToString("0.000")
                            If Masked Then
                                Return ret & Unit
                            Else
                                Return ret
                            End If

                        Case RedLabParameterName.io_direction : Return If(Masked, _redlab.DIOdirection(iDIO).ToString, DIODirectionList.IndexOf(_redlab.DIOdirection(iDIO).ToString))
                        Case RedLabParameterName.io_state
                            ' The line is read even if it is configured as an output. Unmasked,
                            ' High becomes "1" and any other state "0".
                            Dim ret = _redlab.DI(iDIO).ToString
                            If Masked = False Then
                                If ret = DigitalLogicState.High.ToString Then
                                    ret = 1
                                Else
                                    ret = 0
                                End If
                            End If
                            Return ret
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
                Set(newvalue As String)
                    ' Masked input must be an enum name, and unmasked input a position in the
                    ' matching list. Read-only parameters throw NotSupportedException, which
                    ' WriteParameterValue turns into an error message.
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Throw New NotSupportedException
                        ' Changing the input mode on the board changes AIcount, which is why a
                        ' write triggers a device reload notice.
                        Case RedLabParameterName.ai_inputmode : _redlab.AInputMode = [Enum].Parse(GetType(AInputMode), If(Masked, newvalue, AInputModeList(CInt(newvalue))))
                        ' Only the software table changes here. The new range takes effect at the
                        ' next reading of this channel.
                        Case RedLabParameterName.ai_range : _ai_range(iAI) = [Enum].Parse(GetType(Range), If(Masked, newvalue, AInputRangeList(CInt(newvalue))))
                        Case RedLabParameterName.ai_reading : Throw New NotSupportedException
                        ' The DIOdirection setter reads the current direction first and skips the
                        ' driver call when nothing changes.
                        Case RedLabParameterName.io_direction : _redlab.DIOdirection(iDIO) = [Enum].Parse(GetType(DigitalPortDirection), If(Masked, newvalue, DIODirectionList(CInt(newvalue))))
                        ' This ignores the masked flag. Enum.Parse accepts a member name or a
                        ' numeric string matching a member's value.
                        Case RedLabParameterName.io_state : _redlab.DO(iDIO, [Enum].Parse(GetType(DigitalLogicState), newvalue))

                    End Select
                End Set
            End Property

            ''' <summary>
            ''' Only io_state can be disabled: a digital line is editable when its direction is
            ''' DigitalOut, and when no direction parameter exists it stays enabled.
            ''' </summary>
            Public Overrides ReadOnly Property Enabled As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return True
                        Case RedLabParameterName.ai_inputmode : Return True
                        Case RedLabParameterName.ai_range : Return True
                        Case RedLabParameterName.ai_reading : Return True
                        Case RedLabParameterName.io_direction : Return True
                        Case RedLabParameterName.io_state
                            Dim diostateprm = Me._redlab.FindSupportedParameterByShortName(RedLabParameterName.io_direction.ToString)
                            If diostateprm Is Nothing Then
                                Return True
                            Else
                                Dim dirval = CStr(diostateprm.ReadPropertyValue(senadr, API.Parameter.Parameter.ParameterProperty.param_value, Masked))
                                If Not Masked Then
                                    dirval = DIODirectionList(CInt(dirval))
                                End If
                                ' Both sides are compared as integer enum values after parsing the
                                ' direction name.
                                Return CInt([Enum].Parse(GetType(DigitalPortDirection), dirval)) =
                                                       DigitalPortDirection.DigitalOut
                            End If
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property [ReadOnly] As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return True
                        Case RedLabParameterName.ai_inputmode : Return False
                        Case RedLabParameterName.ai_range : Return False
                        Case RedLabParameterName.ai_reading : Return True
                        Case RedLabParameterName.io_direction : Return False
                        Case RedLabParameterName.io_state : Return False
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Supported is decided purely by the sensor address of the current call: board
            ''' parameters apply to "", analog ones to addresses with the analog prefix, and digital
            ''' ones to addresses with the digital prefix. This is the gate behind every "n.s."
            ''' answer.
            ''' </summary>
            Public Overrides ReadOnly Property Supported As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return IsBoard
                        Case RedLabParameterName.ai_inputmode : Return IsBoard
                        Case RedLabParameterName.ai_range : Return IsAI
                        Case RedLabParameterName.ai_reading : Return IsAI
                        Case RedLabParameterName.io_direction : Return IsDIO
                        Case RedLabParameterName.io_state : Return IsDIO
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Only ai_reading is read-only among the channel parameters, and its type reflects
            ''' that. The board information is typed as a line value.
            ''' </summary>
            Public Overrides ReadOnly Property Type As Integer
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return API.Parameter.Parameter.ParameterType.read_write_line
                        Case RedLabParameterName.ai_inputmode : Return API.Parameter.Parameter.ParameterType.read_write_val_and_limits
                        Case RedLabParameterName.ai_range : Return API.Parameter.Parameter.ParameterType.read_write_val_and_limits
                        Case RedLabParameterName.ai_reading : Return API.Parameter.Parameter.ParameterType.read_val_and_limits
                        Case RedLabParameterName.io_direction : Return API.Parameter.Parameter.ParameterType.read_write_val_and_limits
                        Case RedLabParameterName.io_state : Return API.Parameter.Parameter.ParameterType.read_write_val_and_limits
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            Public Overrides ReadOnly Property Visible As Boolean
                Get
                    Select Case Me._paramenum
                        Case RedLabParameterName.RL_name, RedLabParameterName.RL_sn, RedLabParameterName.RL_fw : Return True
                        Case RedLabParameterName.ai_inputmode : Return True
                        Case RedLabParameterName.ai_range : Return True
                        Case RedLabParameterName.ai_reading : Return True
                        Case RedLabParameterName.io_direction : Return True
                        Case RedLabParameterName.io_state : Return True
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End Get
            End Property

            ''' <summary>
            ''' Set by each Read/Write call from its bmasked argument, and read by the Value,
            ''' Maximum, Minimum, Function and Enabled paths.
            ''' </summary>
            Public Overrides Property Masked As Boolean
                Get
                    Return _masked
                End Get
                Set(value As Boolean)
                    _masked = value
                End Set
            End Property

            Friend Overrides ReadOnly Property senadr As String
                Get
                    Return _senadr
                End Get
            End Property

#Region "Specialparts"
            ''' <summary>
            ''' The board itself is addressed with an empty sensor address.
            ''' </summary>
            Friend ReadOnly Property IsBoard As Boolean
                Get
                    Return senadr = ""
                End Get
            End Property

            ''' <summary>
            ''' Matching is by prefix only, so any address starting with the analog label counts,
            ''' whatever follows.
            ''' </summary>
            Friend ReadOnly Property IsAI As Boolean
                Get
                    Return senadr.StartsWith(MySettings.LNG_ANALOG_INPUT)
                End Get
            End Property
            Friend ReadOnly Property IsDIO As Boolean
                Get
                    Return senadr.StartsWith(MySettings.LNG_DIGITAL_INPUT_OUTPUT)
                End Get
            End Property
            Friend ReadOnly Property iAI As Integer
                Get
                    Dim i As Integer
                    ' The prefix is removed and the rest parsed as an integer. For example,
                    ' "A_CH12" gives 12, while "DIO3" and "" fail to parse and give -1.
                    If Not Integer.TryParse(senadr.Replace(MySettings.LNG_ANALOG_INPUT, ""), i) Then
                        Return -1
                    End If
                    Return i
                End Get
            End Property
            Friend ReadOnly Property iDIO As Integer
                Get
                    Dim i As Integer
                    If Not Integer.TryParse(senadr.Replace(MySettings.LNG_DIGITAL_INPUT_OUTPUT, ""), i) Then
                        Return -1
                    End If
                    Return i
                End Get
            End Property

            ''' <summary>
            ''' Maps the address to the host's sensor number: the board's own number for "", channel
            ''' + 1 for analog inputs, and line + 1 + AIcount for digital lines. For example, with 8
            ''' analog inputs "A_CH2" gives 3 and "DIO2" gives 11. The digital case reads AIcount
            ''' from the hardware.
            ''' </summary>
            Public ReadOnly Property SensorNumber As Integer
                Get
                    If iAI = -1 AndAlso iDIO = -1 Then
                        If RedLab Is Nothing Then
                            Return -1
                        Else
                            Return RedLab.SensorNumber
                        End If
                    ElseIf iAI > -1 Then
                        Return iAI + 1
                    ElseIf iDIO > -1 Then
                        Return iDIO + 1 + (RedLab.AIcount)
                    Else
                        Return -1
                    End If
                End Get
            End Property
#End Region
        End Class

        ''' <summary>
        ''' Signals use of a board that is closed. RedLabOpened below signals opening a board twice.
        ''' </summary>
        Public Class RedLabClosed : Inherits Exception
            Public Sub New()
                MyBase.New("RedLab closed")
            End Sub
        End Class
        Public Class RedLabOpened : Inherits Exception
            Public Sub New()
                MyBase.New("RedLab already opened")
            End Sub
        End Class

        ''' <summary>
        ''' Wraps a non-success MccDaq error code together with the driver's message for that code.
        ''' </summary>
        Public Class RedLabError : Inherits Exception
            Public Sub New(errinfo As MccDaq.ErrorInfo)
                MyBase.New(String.Format("RedLab error: {0}", errinfo.Message))
            End Sub
        End Class

        ''' <summary>
        ''' Signals that no hardware answered at the board number given.
        ''' </summary>
        Public Class RedLabNotPresented : Inherits Exception
            Public Sub New()
                MyBase.New("RedLab hardware not presented or bad board number")
            End Sub
        End Class
#End Region

#Region "Settings"

        ''' <summary>
        ''' A single shared instance of display labels and address prefixes. The prefixes are used
        ''' both to build and to parse sensor addresses, and they also appear in the saved
        ''' configuration keys, so changing them breaks matching with existing files.
        ''' </summary>
        Public Shared MySettings As New MySettingsBase

        Public Class MySettingsBase
            Friend Sub New()
            End Sub
            Public LNG_REDLAB As String = "RedLab"
            Public LNG_REDLAB_PORT_NAME As String = "RedLab (Meilhaus)"

            ''' <summary>
            ''' Analog sensors are addressed as this prefix plus a channel number, for example
            ''' "A_CH0", and digital lines the same way with "DIO".
            ''' </summary>
            Public LNG_ANALOG_INPUT As String = "A_CH"
            Public LNG_DIGITAL_INPUT_OUTPUT As String = "DIO"
        End Class

        ''' <summary>
        ''' Loading needs boards to apply settings to, so discovery runs first if none are known.
        ''' The stored settings are then applied.
        ''' </summary>
        Shared Sub APNDLL_FileStreamLoadBegin(ByVal e As DALDATOR.Devices.FileStreamLoadBeginEventArgs)
            If FoundRedLabList Is Nothing OrElse FoundRedLabList.Length = 0 Then
                FoundRedLabList = Discover()
            End If
            APNDLL_FileStreaming(e)
        End Sub

        Shared Sub APNDLL_FileStreamLoading(ByVal e As DALDATOR.Devices.FileStreamLoadingEventArgs)
        End Sub
        ''' <summary>
        ''' Save-begin arguments match neither type tested in APNDLL_FileStreaming, so the settings
        ''' are read without being stored. The actual save happens during the Saving event.
        ''' </summary>
        Shared Sub APNDLL_FileStreamSaveBegin(ByVal e As DALDATOR.Devices.FileStreamSaveBeginEventArgs)
            APNDLL_FileStreaming(e)
        End Sub
        Shared Sub APNDLL_FileStreamSaving(ByVal e As DALDATOR.Devices.FileStreamSavingEventArgs)
            APNDLL_FileStreaming(e)
        End Sub
        ''' <summary>
        ''' Streams the writable settings of every known board: the input mode once per board, the
        ''' range of each analog channel and the direction of each digital line. Loading or saving
        ''' is chosen by the type of the event arguments.
        ''' </summary>
        Friend Shared Sub APNDLL_FileStreaming(ByVal e As EventArgs)
            If FoundRedLabList Is Nothing OrElse FoundRedLabList.Length = 0 Then
                Return
            End If
            Dim senadr As String
            Dim eL As DALDATOR.Devices.FileStreamLoadBeginEventArgs = Nothing
            Dim eS As DALDATOR.Devices.FileStreamSavingEventArgs = Nothing
            If TypeOf e Is DALDATOR.Devices.FileStreamLoadBeginEventArgs Then
                eL = DirectCast(e, DALDATOR.Devices.FileStreamLoadBeginEventArgs)
            ElseIf TypeOf e Is DALDATOR.Devices.FileStreamSavingEventArgs Then
                eS = DirectCast(e, DALDATOR.Devices.FileStreamSavingEventArgs)
            End If
            'Regarding to FileLists
            For Each RL In FoundRedLabList
                ' The input mode comes first because loading it can change AIcount, which bounds
                ' the range loop that follows.
                For Each paramname As RedLabParameterName In {
                            RedLabParameterName.ai_inputmode,
                            RedLabParameterName.ai_range,
                            RedLabParameterName.io_direction
                            }
                    Select Case paramname
                        Case RedLabParameterName.ai_inputmode
                            senadr = ""
                            APNDLL_FileStreaming_RW(RL, senadr, paramname, eL, eS)
                        Case RedLabParameterName.ai_range
                            For iAI = 0 To RL.AIcount - 1
                                senadr = String.Format("{0}{1}", MySettings.LNG_ANALOG_INPUT, iAI)
                                APNDLL_FileStreaming_RW(RL, senadr, paramname, eL, eS)
                            Next
                        Case RedLabParameterName.io_direction
                            For iDIO = 0 To RL.DIOcount - 1
                                senadr = String.Format("{0}{1}", MySettings.LNG_DIGITAL_INPUT_OUTPUT, iDIO)
                                APNDLL_FileStreaming_RW(RL, senadr, paramname, eL, eS)
                            Next
                    End Select
                Next
            Next
        End Sub

        ''' <summary>
        ''' Reads the current masked value of one setting, then either stores it under the setting's
        ''' key or loads the stored value with the current one as the default. The hardware is
        ''' written only when the loaded text differs.
        ''' </summary>
        Friend Shared Sub APNDLL_FileStreaming_RW(RL As RedLab, senadr As String, RL_param As RedLabParameterName, eL As DALDATOR.Devices.FileStreamLoadBeginEventArgs, eS As DALDATOR.Devices.FileStreamSavingEventArgs)
            Dim Ruid = GetUniqueNameForRedLabSetting(RL, RL_param, senadr)
            Dim newvalue = RL.ReadPropertyValue(senadr, RL_param.ToString, ParameterProperty.param_value, True)
            If eS IsNot Nothing Then
                eS.Save(Ruid, newvalue)
            ElseIf eL IsNot Nothing Then
                ' Passing the current value as the default means a key missing from the file
                ' leaves the hardware unchanged.
                Dim cfgvalue = eL.Load(Ruid, newvalue)
                If Not cfgvalue = newvalue Then
                    RL.WritePropertyValue(cfgvalue, senadr, RL_param.ToString, True)
                End If
            End If
        End Sub
        Friend Shared Function GetUniqueNameForRedLabSetting(RL As RedLab, param As RedLabParameterName) As String
            Return GetUniqueNameForRedLabSetting(RL, param, "")
        End Function
        ''' <summary>
        ''' Builds a key from the board's serial number, the optional sensor address and the
        ''' parameter name, so settings follow the physical board rather than its board number. For
        ''' example, "RedLab_{serial}_A_CH2_ai_range", or "RedLab_{serial}_ai_inputmode" for the
        ''' board itself.
        ''' </summary>
        Friend Shared Function GetUniqueNameForRedLabSetting(RL As RedLab, param As RedLabParameterName, senadr As String) As String
            If Not senadr = "" Then
                senadr = String.Format("_{0}", senadr)
            End If
            Return String.Format("RedLab_{0}{1}_{2}", RL.BoardSerialNum, senadr, param.ToString)
        End Function

#End Region

#Region "Available Parameters Tools"
        Public Shared ReadOnly Property AvailableParameterNames As String()
            Get
                Return [Enum].GetNames(GetType(RedLabParameterName))
            End Get
        End Property
        Private Shared _availableparams As List(Of RedLabParameter)
        ''' <summary>
        ''' One template parameter per enum member, with no board, created on first use in enum
        ''' order. The host's index-based queries run against these.
        ''' </summary>
        Public Shared ReadOnly Property AvailableParameters As List(Of RedLabParameter)
            Get
                If _availableparams Is Nothing Then
                    _availableparams = New List(Of RedLabParameter)
                    For Each paramname As RedLabParameterName In [Enum].GetValues(GetType(RedLabParameterName))
                        _availableparams.Add(New RedLabParameter(paramname.ToString))
                    Next
                End If
                Return _availableparams
            End Get
        End Property
        Public Shared Function FindAvailableParameterByIndex(paramindex As Integer, prop As API.Parameter.Parameter.ParameterProperty) As String
            Return FindAvailableParameterByIndex(String.Empty, paramindex, prop)
        End Function
        Public Shared Function FindAvailableParameterByIndex(senadr As String, paramindex As Integer, prop As API.Parameter.Parameter.ParameterProperty) As String
            ' Indexes below this module's start belong to other modules and give Nothing.
            ' Otherwise the templates are scanned for a matching Index.
            If paramindex >= ParameterStartIndex Then
                For Each prm In AvailableParameters
                    If prm.Index = paramindex Then
                        Return prm.ReadPropertyValue(senadr, prop, True)
                    End If
                Next
            End If
            Return Nothing
        End Function

        Private Shared _AInputModes As List(Of String)
        ''' <summary>
        ''' Built from the names of MccDaq's input-mode enum. An unmasked input-mode value is a
        ''' position in this list.
        ''' </summary>
        Public Shared ReadOnly Property AInputModeList As List(Of String)
            Get
                If _AInputModes Is Nothing Then
                    _AInputModes = New List(Of String)
                    For Each value In [Enum].GetNames(GetType(AInputMode))
                        _AInputModes.Add(value)
                    Next
                End If
                Return _AInputModes
            End Get
        End Property

        Private Shared _AInputRanges As List(Of String)
        ''' <summary>
        ''' Only four ranges are offered, so unmasked range values run from 0 to 3. For example, 3
        ''' means Bip10Volts.
        ''' </summary>
        Public Shared ReadOnly Property AInputRangeList As List(Of String)
            Get
                If _AInputRanges Is Nothing Then
                    _AInputRanges = New List(Of String)
                    _AInputRanges.Add(Range.Bip1Volts.ToString)
                    _AInputRanges.Add(Range.Bip2Volts.ToString)
                    _AInputRanges.Add(Range.Bip5Volts.ToString)
                    _AInputRanges.Add(Range.Bip10Volts.ToString)
                End If
                Return _AInputRanges
            End Get
        End Property

        Private Shared _DIOstates As List(Of String)
        ''' <summary>
        ''' Built from the names of the MccDaq logic-state enum, in the order Enum.GetNames returns
        ''' them (by underlying value).
        ''' </summary>
        Public Shared ReadOnly Property DIOStateList As List(Of String)
            Get
                If _DIOstates Is Nothing Then
                    _DIOstates = New List(Of String)
                    For Each value In [Enum].GetNames(GetType(MccDaq.DigitalLogicState))
                        _DIOstates.Add(value)
                    Next
                End If
                Return _DIOstates
            End Get
        End Property

        Private Shared _DIOdirections As List(Of String)
        ''' <summary>
        ''' Built from the names of the MccDaq direction enum. Unmasked direction values are
        ''' positions in this list.
        ''' </summary>
        Public Shared ReadOnly Property DIODirectionList As List(Of String)
            Get
                If _DIOdirections Is Nothing Then
                    _DIOdirections = New List(Of String)
                    For Each value In [Enum].GetNames(GetType(MccDaq.DigitalPortDirection))
                        _DIOdirections.Add(value)
                    Next
                End If
                Return _DIOdirections
            End Get
        End Property

#End Region

#Region "Support only ONE parameter"
        Private _parameterlist As List(Of RedLabParameter)
        ''' <summary>
        ''' Created on first use with one board-bound parameter per template, in the same order, so
        ''' Index is the same in both lists.
        ''' </summary>
        Public ReadOnly Property SupportedParameters As List(Of RedLabParameter)
            Get
                If _parameterlist Is Nothing Then
                    _parameterlist = New List(Of RedLabParameter)
                    For Each tprm In AvailableParameters
                        _parameterlist.Add(New RedLabParameter(Me, tprm.ShortName))
                    Next
                End If
                Return _parameterlist
            End Get
        End Property

        ''' <summary>
        ''' Linear search by short name over the board's parameters. Nothing for an unknown name.
        ''' </summary>
        Public Function FindSupportedParameterByShortName(paramname As String) As RedLabParameter
            For Each prm In Me.SupportedParameters
                If prm.ShortName = paramname Then
                    Return prm
                End If
            Next
            Return Nothing
        End Function
#End Region

        Private _devno As Integer
        Private _senno As Integer
        ''' <summary>
        ''' The 1-based slot from Discover (board number + 1), fixed when the object is created.
        ''' </summary>
        Public ReadOnly Property DeviceNumber As Integer
            Get
                Return _devno
            End Get
        End Property

        ''' <summary>
        ''' Always 0 for a board object, because the board is sensor 0.
        ''' </summary>
        Public ReadOnly Property SensorNumber As Integer
            Get
                Return Me._senno
            End Get
        End Property

        ''' <summary>
        ''' Reads the input mode from the hardware, so it throws RedLabError if the board stops
        ''' answering.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0} ({1})", Me.BoardName, Me.AInputMode.ToString)

        End Function

        ''' <summary>
        ''' Probes board numbers 0 through 10 and wraps each one that answers. Each device number is
        ''' its board number + 1, so boards at 0 and 3 become devices 1 and 4, and list order
        ''' follows board number.
        ''' </summary>
        Public Shared Function Discover() As RedLab()
            Dim foundList As New List(Of RedLab)
            Dim idx = 0
            Do
                Dim curRedLab = RedLab.OpenByDaqBoard(New MccDaq.MccBoard(idx), False)
                'BoardNum changes order of FoundRedLabList!
                If curRedLab IsNot Nothing Then
                    foundList.Add(New RedLab(curRedLab, idx + 1))
                End If
                idx += 1
            Loop Until idx > 10
            Return foundList.ToArray
        End Function

        ''' <summary>
        ''' Treats a board as present when reading analog channel 0 in the ±5 V range succeeds, and
        ''' discards the sample. throwexception selects between raising the driver's error and
        ''' returning Nothing.
        ''' </summary>
        Friend Shared Function OpenByDaqBoard(daqboard As MccDaq.MccBoard, throwexception As Boolean) As MccDaq.MccBoard
            Dim ret As MccDaq.ErrorInfo = Nothing
            If throwexception Then
                ret = daqboard.AIn(0, MccDaq.Range.Bip5Volts, Nothing)
            Else
                Try
                    ret = daqboard.AIn(0, MccDaq.Range.Bip5Volts, Nothing)
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            If ret.Value = MccDaq.ErrorInfo.ErrorCode.NoErrors Then
                Return daqboard
            Else
                If throwexception Then
                    Throw New RedLabError(ret)
                Else
                    Return Nothing
                End If
            End If
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ''' <summary>
        ''' Dropping the board reference means later hardware properties on this object fail. The
        ''' flag makes repeated calls harmless.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _daqBoard = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region ""
        ''' <summary>
        ''' The digital port used by every bit read, bit write and direction change on this board.
        ''' It starts at AuxPort and is not changed anywhere in the class.
        ''' </summary>
        Public _digitalporttype As MccDaq.DigitalPortType = MccDaq.DigitalPortType.AuxPort

        Public Property DigitalPortType As MccDaq.DigitalPortType
            Get
                Return Me._digitalporttype
            End Get
            Set(ByVal value As MccDaq.DigitalPortType)
                Me._digitalporttype = value
            End Set
        End Property

        ''' <summary>
        ''' Reads or sets the board's analog input mode directly on the hardware. Any driver error
        ''' becomes a RedLabError.
        ''' </summary>
        Public Property AInputMode As MccDaq.AInputMode
            Get
                Dim ainmode As MccDaq.AInputMode
                CheckError(_daqBoard.BoardConfig.GetAIMode(ainmode))
                Return ainmode
            End Get
            Set(value As MccDaq.AInputMode)
                CheckError(_daqBoard.AInputMode(value))
            End Set
        End Property

        ''' <summary>
        ''' Used as the stable part of the saved configuration keys.
        ''' </summary>
        Public ReadOnly Property BoardSerialNum As String
            Get
                Dim ret As String = Nothing
                CheckError(_daqBoard.BoardConfig.GetDeviceSerialNum(ret))
                Return ret
            End Get
        End Property
        Public ReadOnly Property BoardVersion As String
            Get
                Dim ret As String = Nothing
                CheckError(_daqBoard.BoardConfig.GetDeviceVersion(MccDaq.VersionType.FwMain, ret))
                Return ret
            End Get
        End Property
        Public ReadOnly Property BoardID As String
            Get
                Dim ret As String = Nothing
                CheckError(_daqBoard.BoardConfig.GetUserDeviceId(ret))
                Return ret
            End Get
        End Property

        Public ReadOnly Property BoardName As String
            Get
                Return _daqBoard.BoardName
            End Get
        End Property

        Public ReadOnly Property BoardNum As Integer
            Get
                Return _daqBoard.BoardNum
            End Get
        End Property

        ''' <summary>
        ''' The two-digit board number, for example "03", is the device address the host stores and
        ''' passes back in lookups.
        ''' </summary>
        Public ReadOnly Property BoardAddress As String
            Get
                Return Me.BoardNum.ToString("00")
            End Get
        End Property

        ''' <summary>
        ''' Queries the input mode each time: differential mode gives 4 channels, and any other mode
        ''' gives 8.
        ''' </summary>
        Public ReadOnly Property AIcount As Integer
            Get
                Select Case AInputMode
                    Case MccDaq.AInputMode.Differential : Return 4
                    Case Else : Return 8
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Asks the driver for the number of digital bits on this board.
        ''' </summary>
        Public ReadOnly Property DIOcount As Integer
            Get
                Dim ret As Integer
                CheckError(_daqBoard.DioConfig.GetNumBits(BoardNum, ret))
                Return ret
            End Get
        End Property

        Public Property DIOdirection(ByVal io_index As Integer) As MccDaq.DigitalPortDirection
            Get
                Dim dir As Integer
                Dim outdir As MccDaq.DigitalPortDirection
                CheckError(_daqBoard.DioConfig.GetDInMask(BoardNum, dir))
                If (dir And CInt(Math.Pow(2, io_index))) Then
                    outdir = MccDaq.DigitalPortDirection.DigitalIn
                Else
                    outdir = MccDaq.DigitalPortDirection.DigitalOut
                End If
                Return outdir
            End Get
            Set(value As MccDaq.DigitalPortDirection)
                ' Reconfigures the bit only when the direction actually changes.
                If value = DIOdirection(io_index) Then Return
                CheckError(_daqBoard.DConfigBit(Me.DigitalPortType, io_index, value))
            End Set
        End Property

#End Region

#Region "Communication"

        Public _daqBoard As MccDaq.MccBoard

        ''' <summary>
        ''' Friend, so new objects come only from Discover, which supplies a board that has already
        ''' answered the probe.
        ''' </summary>
        Friend Sub New(ByVal daqboard As MccDaq.MccBoard, ByVal devno As Integer)
            _daqBoard = daqboard
            _devno = devno
            _senno = 0
        End Sub

        ''' <summary>
        ''' Every driver call is routed through here, so driver failures surface as exceptions,
        ''' which the parameter layer turns into _errormessage text.
        ''' </summary>
        Protected Overridable Sub CheckError(ByVal errinfo As MccDaq.ErrorInfo)
            If errinfo.Value <> MccDaq.ErrorInfo.ErrorCode.NoErrors Then
                Throw New RedLabError(errinfo)
            End If
        End Sub
#End Region

#Region "Analog"
        ''' <summary>
        ''' Samples one channel as a raw count, then has the driver convert it to volts with the
        ''' same range. Negative indexes and indexes above AIcount throw before the hardware is
        ''' touched.
        ''' </summary>
        Public Function AI(io_index As Integer, range As MccDaq.Range) As Single
            If io_index < 0 OrElse io_index > Me.AIcount Then
                Throw New IndexOutOfRangeException(String.Format("io_index must be greater/equal 0 or smaller/equal {0}", AIcount))
            End If
            Dim value = 0S
            Dim ret = 0.0F
            CheckError(_daqBoard.AIn(io_index, range, value))
            CheckError(_daqBoard.ToEngUnits(range, value, ret))
            Return ret
        End Function
#End Region

#Region "Digital"
        ''' <summary>
        ''' Reads or drives a single bit on DigitalPortType. The line's configured direction is not
        ''' checked here.
        ''' </summary>
        Public Function DI(io_index As Integer) As MccDaq.DigitalLogicState
            Dim state As MccDaq.DigitalLogicState
            CheckError(_daqBoard.DBitIn(Me.DigitalPortType, io_index, state))
            Return state
        End Function
        Public Sub [DO](io_index As Integer, state As MccDaq.DigitalLogicState)
            CheckError(_daqBoard.DBitOut(Me.DigitalPortType, io_index, state))
        End Sub
#End Region

    End Class

End Namespace
