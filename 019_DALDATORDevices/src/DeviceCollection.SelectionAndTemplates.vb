' Loads and saves the collection as a BinaryFormatter file and keeps track of which device, sensor
' and parameter are selected. LoadFromFile and SaveToFile resolve the file name through
' ParseFullFileName, set shared running flags and raise begin and completed events around the
' stream work. They reset the flags in Finally blocks. Deserializing goes through a binder that
' admits only DeviceCollection types, and serializing goes through GetObjectData, which delegates
' to SaveToStream. Selection uses 1-based device and sensor numbers, with 0 meaning none. The
' template properties decide which runtime types new devices, sensors and settings get.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Windows.Forms
Imports DALDATOR.MyLogger

Partial Public Class DeviceCollection
	Inherits PyCollection(Of Device)
	Implements System.Runtime.Serialization.ISerializable, DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject, Interfaces.IErrorHandler

#Region "METHODS"

#Region "LOAD, SAVE, SAVE-AS"

#Region "LOAD"

#Region "FROM FILE"

	'''<summary>Loads deviceexlist from file</summary>
	Private Shared Sub LoadFromFileMethod(ByVal obj As Object)
		' obj is the two-element array built by LoadFromFileAsync and is indexed late-bound:
		' obj(0) is the file name and obj(1) the keep-port flag. The collection that LoadFromFile
		' returns is discarded here.
		LoadFromFile(obj(0), obj(1))
	End Sub

	'''<summary>Loads deviceexlist from file</summary>
	'''<param name="file">file name</param>
	Shared Function LoadFromFile(ByVal file As String) As DeviceCollection
		' Loading through this overload never keeps the ports open.
		Return LoadFromFile(file, False)
	End Function

	'''<summary>Loads deviceexlist from file</summary>
	'''<param name="file">file name</param>
	'''<param name="keepportopened"></param>
	Shared Function LoadFromFile(ByVal file As String,
															 ByVal keepportopened As Boolean) As DeviceCollection
		'log
		DllApiDebugger.WriteLine(DllApiDebugger.Filter.OpenAndClosePort,
														 "LoadFromFile(ByVal file={0} As String, ByVal keepportopened={1} As Boolean)",
														 file,
														 keepportopened.ToString)

		Try
			' LoadFromStream reads this shared flag to decide whether ports are closed and
			' reopened before devices are rediscovered. The Finally block puts it back to False.
			__keepportopened = keepportopened
			' A thread's name can be set only once, so only an unnamed background thread, such as
			' the pool thread queued by LoadFromFileAsync, is named here.
			If Thread.CurrentThread.IsBackground AndAlso Thread.CurrentThread.Name Is Nothing Then
				Thread.CurrentThread.Name = "thread_loadfromfile"
			End If
			Using dlg As New OpenFileDialog
				' A name that is already given skips the dialog. If the dialog is cancelled, the
				' method returns Nothing, but the Finally block still runs and raises
				' FileLoadCompleted.
				If Not ParseFullFileName(dlg, file, "") Then Return Nothing
			End Using
			' The second argument is the empty-file flag as text, "True" or "False".
			RaiseEvent FileSaveBeforeLoadingRequired(Nothing, New FileSaveBeforeLoadingRequiredEventArgs(file, CStr(LoadEmptyFileRunning)))
			' LoadFileName is shared and is set before deserializing, so the stream load can put
			' this name into its event arguments.
			_loadfilename = file
			' While this flag is set, CancelLoadFileStream reports True and records a cancel
			' request.
			_loadfromfilerunning = True
			StopAllDoEvents()
			RaiseEvent FileLoadBegin(Nothing, New FileLoadBeginEventArgs(LoadFileName))
			Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
				Dim formatter As New BinaryFormatter With {.Binder = New ConfigurationFileBinder}
				' Deserialize asks ConfigurationFileBinder for every type in the stream. If the
				' root object is not a DeviceCollection, the cast throws and the Catch returns
				' Nothing.
				Dim devcoll As DeviceCollection = CType(formatter.Deserialize(fs), DeviceCollection)
				' After this, a parameterless SaveToFile on the loaded collection writes back to
				' the file it came from.
				devcoll._savefilename = file
				Return devcoll
			End Using
		Catch ex As Exception
			'handle exception
			HandleException(Nothing, ex)
			' Failures reach the caller only as Nothing. The exception itself goes to the shared
			' handler.
			Return Nothing
		Finally
			_loadfromfilerunning = False
			TryRunAllDoEvents()
			' This is raised on every path, including a cancelled dialog and a failed load.
			RaiseEvent FileLoadCompleted(Nothing, New FileLoadCompletedEventArgs(LoadFileName))
			__keepportopened = False
		End Try

	End Function

	'''<summary>Admits only the type SaveToFile writes, the collection itself (its values are strings
	'''and primitives). Any other type in the file is refused before it is created.</summary>
	Private NotInheritable Class ConfigurationFileBinder
		Inherits System.Runtime.Serialization.SerializationBinder
		''' <summary>
		''' The formatter calls this for each type name found in the stream.
		''' </summary>
		Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
			' With throwOnError False, an unknown name gives Nothing instead of an exception, so
			' it falls through to the refusal below.
			Dim type As Type = System.Type.GetType(typeName & ", " & assemblyName, False)
			' IsAssignableFrom admits DeviceCollection and any class derived from it.
			If type IsNot Nothing AndAlso GetType(DeviceCollection).IsAssignableFrom(type) Then Return type
			Throw New System.Runtime.Serialization.SerializationException("Type not allowed in a configuration file: " & typeName)
		End Function
	End Class

	Public Sub SaveToFileAsync(Optional ByVal file As String = Nothing,
														 Optional ByVal reason As FileSaveReason = FileSaveReason.SaveToFile)
		Using dlg As New SaveFileDialog
			' The current SaveFileName is the default the dialog is pre-filled with. A cancelled
			' dialog queues nothing.
			If Not ParseFullFileName(dlg, file, SaveFileName) Then Exit Sub
		End Using
		' The single state object carries the file name and the reason together, and
		' SaveToFileMethod unpacks them by index.
		ThreadPool.QueueUserWorkItem(AddressOf SaveToFileMethod, New Object() {file, reason})
	End Sub

	Friend Sub SaveToFileMethod(ByVal obj As Object)
		Try
			' SaveToFile has no Catch of its own, so errors from a save on a pool thread are
			' reported here.
			SaveToFile(obj(0), obj(1))
		Catch ex As Exception
			Me.HandleException(ex)
		End Try
	End Sub

	Public Sub SaveToFile(Optional ByVal reason As FileSaveReason = FileSaveReason.SaveToFile)
		' If SaveFileName is empty, SaveToFile asks for a name through the dialog.
		SaveToFile(SaveFileName, reason)
	End Sub

#End Region

	Public Shared Function CancelLoadFileStream() As Boolean
		' This assigns as well as reports, so calling it while no load runs clears an earlier
		' cancel request.
		_cancelloadfilestream = DeserializeFromStreamRunning OrElse LoadFromFileRunning
		Return _cancelloadfilestream
	End Function

	Sub SaveToFile(ByVal file As String,
								 Optional ByVal reason As FileSaveReason = FileSaveReason.SaveToFile)
		Try
			' While LoadEmptyFile runs, a save to the standard configuration file name is skipped.
			' The file name is compared without its folder and without case.
			If LoadEmptyFileRunning AndAlso Path.GetFileName(file).ToLower = StandardCfgFile.ToLower Then Exit Sub
			' The call always happens first. During a load it raises the cancel flag, so a save
			' requested mid-load cancels that load. The save itself is skipped only when it
			' targets the file being loaded.
			If CancelLoadFileStream() AndAlso file = LoadFileName Then Exit Sub
			DllApiDebugger.WriteLine(DllApiDebugger.Filter.OpenAndClosePort,
															 "SaveToFile(ByVal file={0} As String, ByVal reason={1} As FileSaveReason)",
															 file,
															 reason.ToString)
			Using dlg As New SaveFileDialog
				If Not ParseFullFileName(dlg, file, SaveFileName) Then Exit Sub
			End Using
			' The name is stored before writing, so FileSaveBegin and FileSaveCompleted both
			' report it.
			_savefilename = file
			_savetofilerunning = True
			RaiseEvent FileSaveBegin(Me, New FileSaveBeginEventArgs(SaveFileName, reason))
			' FileMode.Open below needs the file to exist, so a missing file is first created
			' empty.
			If Not System.IO.File.Exists(file) Then
				Using New StreamWriter(file)
				End Using
			End If
			Using fs As New FileStream(file, FileMode.Open, FileAccess.Write)
				Dim formatter As New BinaryFormatter
				' Serializing Me calls GetObjectData, which writes every key through SaveToStream.
				formatter.Serialize(fs, Me)
			End Using
			' After a save, the shared LoadFileName points at the saved file, and later saves
			' compare against it.
			_loadfilename = file
		Finally
			_savetofilerunning = False
			' This is raised even when the early checks above skipped the save.
			RaiseEvent FileSaveCompleted(Me, New FileSaveCompletedEventArgs(SaveFileName, reason))
		End Try
	End Sub

#End Region

#End Region

#End Region

#Region "PROPERTIES"

#Region "LOAD"

	''' <summary>
	''' This is shared, so there is one load file name for the whole process, while SaveFileName
	''' belongs to each instance.
	''' </summary>
	Public Shared ReadOnly Property LoadFileName() As String
		Get
			Return _loadfilename
		End Get
	End Property

#End Region

#Region "SAVE"

	Public ReadOnly Property SaveFileName() As String
		Get
			Return _savefilename
		End Get
	End Property

#End Region

#End Region

#Region "SERIALIZE"

	Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo,
																					ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		' The key layout is defined entirely by SaveToStream, and LoadFromStream reads the same
		' keys back.
		SaveToStream(info, context)

	End Sub

#End Region

#Region "INTERNALS"

	Public Overridable ReadOnly Property StatusMessage() As String
		Get
			' Priority order: a non-empty message from the last device wins, then a pending
			' discover, then discover progress. For example, a running discover at 40 shows
			' "DISCOVER 40%".
			If LastDevice IsNot Nothing AndAlso LastDevice.StatusMessage <> "" Then
				Return LastDevice.StatusMessage

			ElseIf DiscoverPending Then
				Return "DISCOVER ..."

			ElseIf DiscoverRunning Then
				If _ediscprog IsNot Nothing Then
					Return String.Format("DISCOVER {0}%", _ediscprog.ProgressValue)
				ElseIf SelectedSourceObject IsNot Nothing Then
					Return SelectedSourceObject.StatusMessage
				End If
			End If

			' This is also returned while a discover runs without a progress object or a selected
			' source.
			Return ""

		End Get
	End Property

#End Region

#Region "DO-EVENTS-GENERATOR"

	Public Overridable ReadOnly Property DoEventThreadRunning() As Boolean Implements DoEventsGenerator.IDoEventsGenerator.DoEventThreadRunning
		Get
			' Without a generator this reports False, and the thread methods below do nothing.
			If _doeventsgenerator Is Nothing Then
				Return False
			Else : Return _doeventsgenerator.DoEventThreadRunning
			End If
		End Get
	End Property

	Protected ReadOnly Property DoEventsGeneratorObject() As DoEventsGenerator.IDoEventsGenerator
		Get
			Return _doeventsgenerator
		End Get
	End Property

	''' <summary>Tries to restart thread</summary>
	Protected Friend Overridable Sub TryRunDoEventThread() Implements DoEventsGenerator.IDoEventsGenerator.TryRunDoEventThread
		If _doeventsgenerator IsNot Nothing Then
			_doeventsgenerator.TryRunDoEventThread()
		End If
	End Sub

	''' <summary>Terminates thread</summary>
	Protected Friend Overridable Sub StopDoEventThread() Implements DoEventsGenerator.IDoEventsGenerator.StopDoEventThread
		If _doeventsgenerator IsNot Nothing Then
			_doeventsgenerator.StopDoEventThread()
		End If
	End Sub

	Protected Friend Overridable Sub StopDoEventThreadAndWait(ByVal tout As Integer) Implements DoEventsGenerator.IDoEventsGenerator.StopDoEventThreadAndWait
		If _doeventsgenerator IsNot Nothing Then
			_doeventsgenerator.StopDoEventThreadAndWait(tout)
		End If
	End Sub

	'methods
	Protected Friend Overridable Sub DoEvents() Implements DoEventsGenerator.IDoEventsGenerator.DoEvents
		' The count is taken before the loop. If a device's DoEvents adds or removes devices, the
		' loop stops, and the remaining devices wait for the next call.
		Dim mycount As Integer = Me.Count
		For Each dev As Device In Me
			'do events from current dev
			dev.DoEvents()
			If mycount <> Me.Count Then Exit Sub
		Next
	End Sub

#End Region

#Region "PARAMETER-NAMES"

	Public Overridable ReadOnly Property SelectedParameters() As Classes.SelectedParameterCollection
		Get
			' The same list object is cleared and refilled on every read, so a reference kept from
			' an earlier read changes with the next one.
			_selectedparameternames.Clear()
			For Each dev As Device In Me
				_selectedparameternames.AddRange(dev.SelectedParameters)
				' Its sensors' parameters are selected on their own headers (AllSupportedParameters
				' takes them too).
				For Each sen As Sensor In dev.Sensors
					_selectedparameternames.AddRange(sen.SelectedParameters)
				Next
			Next
			' The order comes from the comparer shared by Py.
			_selectedparameternames.Sort(Py._selectedparameternamescomparer)
			Return _selectedparameternames
		End Get
	End Property

	Public Overridable ReadOnly Property MeasurableParameters() As ParameterData()
		Get
			' Only devices contribute here, not their sensors. ToArray hands out a separate array
			' on each read.
			_measurableparameters.Clear()
			For Each dev As Device In Me
				_measurableparameters.AddRange(dev.MeasurableParameters)
			Next
			Return _measurableparameters.ToArray
		End Get
	End Property

#End Region

#Region "PORT"

	Public ReadOnly Property IsPortBlocked() As Boolean
		Get
			For Each dev As Device In Me
				' True as soon as any device reports a blocked port. An empty collection gives
				' False.
				If dev.IsPortBlocked Then Return True
			Next
			Return False
		End Get
	End Property

#End Region

#Region "ERRORHANDLING"

	Public Shared Event UnhandledException As UnhandledExceptionEventHandler

	Public Shared Sub HandleException(ByVal sender As Object, ByVal ex As Exception)
		' The shared handler delegates to Py, while the instance HandleException below raises
		' through OnException.
		Py.HandleException(sender, ex)
	End Sub

	Friend Shared Sub HandleUnhandledException(ByVal sender As Object, ByVal e As ExceptionEventArgs)
		Py.HandleUnhandledException(sender, e)
	End Sub

	Friend Shared Sub RaiseUnhandledException(ByVal sender As Object, ByVal e As ExceptionEventArgs)
		' Subscribers get the event before Py tries to show a message box.
		RaiseEvent UnhandledException(sender, e)
		Py.TryShowMsgBox(e)
	End Sub

	Public Sub HandleException(ByVal ex As Exception) Implements Interfaces.IErrorHandler.HandleException
		OnException(New ExceptionEventArgs(ex))
	End Sub

#End Region

#Region "TEMPLATES"

	Public Overridable Property SensorTemplate() As Sensor
		Get
			Return _sensortemplate
		End Get
		Set(ByVal value As Sensor)
			_sensortemplate = value
		End Set
	End Property

	''' <summary>
	''' With a template, the new sensor takes the template's runtime type and is built through its
	''' (Settings, header) constructor. Activator throws if that type has no such constructor.
	''' </summary>
	Protected Overridable Function CreateSensorInstanceFromTemplate(ByVal settings As Settings,
																																	ByVal header As DALDATOR.API.Discover.DiscoverModule.header) As Sensor
		If Me.SensorTemplate Is Nothing Then
			Return New Sensor(settings, header)

		Else : Return CType(Activator.CreateInstance(Me.SensorTemplate.GetType, settings, header), Sensor)
		End If
	End Function

	Public Overridable Property DeviceTemplate() As Device
		Get
			Return _devicetemplate
		End Get
		Set(ByVal value As Device)
			_devicetemplate = value
		End Set
	End Property

	''' <summary>
	''' This follows the same rule as the sensor factory. Without a template a plain Device is
	''' created.
	''' </summary>
	Protected Overridable Function CreateDeviceInstanceFromTemplate(ByVal settings As Settings, ByVal header As DALDATOR.API.Discover.DiscoverModule.header) As Device
		If Me.DeviceTemplate Is Nothing Then
			Return New Device(settings, header)

		Else : Return CType(Activator.CreateInstance(Me.DeviceTemplate.GetType, settings, header), Device)

		End If
	End Function

	Public Overridable Property DeviceSettingsTemplate() As Settings
		Get
			Return _devicesettingstemplate
		End Get
		Set(ByVal value As Settings)
			_devicesettingstemplate = value
		End Set
	End Property

	''' <summary>
	''' Without a template, the given settings object is returned as it is. With one, a new object
	''' of the template's type is built from it.
	''' </summary>
	Protected Overridable Function CreateDeviceSettingsInstanceFromTemplate(ByVal settingsinstance As Settings) As Settings
		If DeviceSettingsTemplate Is Nothing Then
			Return settingsinstance

		Else : Return CType(Activator.CreateInstance(Me.DeviceSettingsTemplate.GetType, settingsinstance), Settings)

		End If
	End Function

	Public Overridable Property SensorSettingsTemplate() As Settings
		Get
			Return _sensorsettingstemplate
		End Get
		Set(ByVal value As Settings)
			_sensorsettingstemplate = value
		End Set
	End Property

	Protected Overridable Function CreateSensorSettingsInstanceFromTemplate(ByVal settingsinstance As Settings) As Settings
		If SensorSettingsTemplate Is Nothing Then
			Return settingsinstance

		Else : Return CType(Activator.CreateInstance(Me.SensorSettingsTemplate.GetType, settingsinstance), Settings)

		End If
	End Function

	Public Overridable Property ParameterDataTemplate() As ParameterData
		Get
			Return _parameterdatatemplate
		End Get
		Set(ByVal value As ParameterData)
			' Assigning the same reference does nothing. A new template is pushed down to every
			' existing device and to each of its sensors.
			If _parameterdatatemplate IsNot value Then
				_parameterdatatemplate = value
				For Each dev As Device In Me
					dev.ParameterDataTemplate = value
					For Each sen As Sensor In dev.Sensors
						sen.ParameterDataTemplate = value
					Next
				Next
			End If
		End Set
	End Property

#End Region

#Region "SELECTED-DEVICE"

#Region "SOURCE"

	Protected Overridable Sub SelectSourceObject()
		' Defaults come from the DLL settings and are applied only when auto-selection is on and
		' devices exist.
		If _autoselectsourceobject AndAlso Me.Devices IsNot Nothing AndAlso Me.Devices.Count <> 0 Then
			SelectedDeviceNumber = MySettings.DllDeviceSettings.DefaultDeviceNumber
			SelectedSensorNumber = MySettings.DllDeviceSettings.DefaultSensorNumber
		End If
	End Sub

	'''<summary>Checks given number</summary>
	''' <param name="devno"></param>
	''' <param name="senno"></param>
	Protected Overridable Sub CheckUserInputDeviceAndSensorNumbers(ByVal devno As UInteger,
																																	ByVal senno As UInteger)
		' Device 0 passes this check, and sensor 0 means the device itself. With two devices where
		' the second has three sensors, (2,3) passes, (2,4) throws and (3,0) throws.
		If Me.Count = 0 Then Throw New Exception("Device list is empty")
		If devno > Me.Count Then Throw New IndexOutOfRangeException(String.Format("Device number must be between 1 and {0}", Me.Count))
		If senno > 0 Then
			Dim sencount As Integer = Me(devno - 1).Sensors.Count
			If sencount = 0 Then Throw New IndexOutOfRangeException(String.Format("Device has no sensors"))
			If senno > sencount Then Throw New IndexOutOfRangeException(String.Format("Sensor number must be between 1 and {0}", sencount))

		End If
	End Sub

	Public Overridable Property SelectedDeviceNumber(Optional ByVal disbaleEvent As Boolean = False) As UInteger
		Get
			Return _selecteddevicenumber
		End Get
		Set(ByVal value As UInteger)
			' The flag is held in a field only for this call and is cleared in Finally.
			_disableeventfromproperty = disbaleEvent
			Try
				If value <> _selecteddevicenumber Then
					' While SelectedSourceObject's setter runs, the number is stored without a
					' check and its event is deferred. Device and sensor numbers change one after
					' the other, and checking each against the other's old value could reject a
					' valid pair.
					If _selectedsourceobject_busy Then
						_selecteddevicenumber = value
						_onselecteddevicenumberchangedrequired = True
						Exit Property
					End If
					' The new device is checked against the current sensor number. For example,
					' moving from device 1, sensor 2 to a device without sensors throws and leaves
					' the number unchanged.
					CheckUserInputDeviceAndSensorNumbers(value, SelectedSensorNumber)
					_selecteddevicenumber = value
					OnSelectedDeviceNumberChanged(New SelectedDeviceNumberChangedEventArgs(Me))
					OnSelectedSourceObjectChanged(New SelectedSourceObjectChangedEventArgs(Me))
				End If
			Finally
				_disableeventfromproperty = False
			End Try
		End Set
	End Property

	Public Overridable Property SelectedSensorNumber(Optional ByVal disbaleEvent As Boolean = False) As UInteger
		Get
			Return _selectedsensornumber
		End Get
		Set(ByVal value As UInteger)
			_disableeventfromproperty = disbaleEvent
			Try
				If _selectedsensornumber <> value Then
					If _selectedsourceobject_busy Then
						_selectedsensornumber = value
						_onselectedsensornumberchangedrequired = True
						Exit Property
					End If
					' The new sensor number is checked against the current device. Sensor 0 always
					' passes.
					CheckUserInputDeviceAndSensorNumbers(SelectedDeviceNumber, value)
					_selectedsensornumber = value
					OnSelectedSensorNumberChanged(New SelectedSensorNumberChangedEventArgs(Me))
					OnSelectedSourceObjectChanged(New SelectedSourceObjectChangedEventArgs(Me))
				End If
			Finally
				_disableeventfromproperty = False
			End Try
		End Set
	End Property

	Public Overridable Property Selected() As Boolean
		Get
			Return _selected
		End Get
		Set(ByVal value As Boolean)
			If _selected <> value Then
				_selected = value
				OnSelectedChanged(EventArgs.Empty)
			End If
		End Set
	End Property

	Public Overridable Property SelectedSourceObject(Optional ByVal disbaleEvent As Boolean = False) As Py
		Get
			' The result is Nothing when the device number is 0 or past the end, or when the
			' sensor number exceeds that device's sensor count. Device 2 with sensor 0 gives the
			' device, and device 2 with sensor 1 gives its first sensor.
			If SelectedDeviceNumber <> 0 AndAlso SelectedDeviceNumber <= Me.Count AndAlso Me(SelectedDeviceNumber - 1).Sensors IsNot Nothing AndAlso SelectedSensorNumber <= Me(SelectedDeviceNumber - 1).Sensors.Count Then
				If SelectedSensorNumber > 0 Then
					Return Me(SelectedDeviceNumber - 1).Sensors(SelectedSensorNumber - 1)
				Else : Return Me(SelectedDeviceNumber - 1)
				End If
			Else : Return Nothing
			End If
		End Get
		Set(ByVal value As Py)
			If SelectedSourceObject IsNot value Then
				_disableeventfromproperty = disbaleEvent
				Try
					' This flag makes the number setters store values unchecked and defer their
					' events.
					_selectedsourceobject_busy = True
					If value IsNot SelectedSourceObject Then
						If value Is Nothing Then
							SelectedSensorNumber = 0
							SelectedDeviceNumber = 0
						Else
							' Devices and sensors are matched by reference. The inner Exit For
							' leaves only the sensor loop, so the search goes on through later
							' devices. A value not found here leaves both numbers as they were.
							For Each dev As Device In Me
								If value Is dev Then
									SelectedSensorNumber = dev.SensorNumber
									SelectedDeviceNumber = dev.DeviceNumber
									Exit For
								End If
								For Each sen As Py In dev.Sensors
									If value Is sen Then
										SelectedSensorNumber = sen.SensorNumber
										SelectedDeviceNumber = sen.DeviceNumber
										Exit For
									End If
								Next
							Next
						End If
						' The source event is raised once, and the number events follow only if a
						' setter recorded a deferred change.
						OnSelectedSourceObjectChanged(New SelectedSourceObjectChangedEventArgs(Me))
						If _onselecteddevicenumberchangedrequired Then
							OnSelectedDeviceNumberChanged(New SelectedDeviceNumberChangedEventArgs(Me))
						End If
						If _onselectedsensornumberchangedrequired Then
							OnSelectedSensorNumberChanged(New SelectedSensorNumberChangedEventArgs(Me))
						End If
					End If
				Finally
					' Clearing these in Finally means a failed selection does not leave the
					' setters deferring.
					_selectedsourceobject_busy = False
					_onselecteddevicenumberchangedrequired = False
					_onselectedsensornumberchangedrequired = False
					_disableeventfromproperty = False
				End Try
			End If
		End Set
	End Property

#End Region

#Region "PARAMETER"

	Protected Overridable Sub SelectParameterName()
		If _autoselectparameter AndAlso SelectedSourceObject IsNot Nothing Then
			If SelectedSourceObject.SupportedParameterHeaders IsNot Nothing AndAlso SelectedSourceObject.SupportedParameterHeaders.Length > 0 Then
				' Fallback order: the configured default name if the source has parameter headers,
				' then the temperature header, then the "name" header.
				SelectedParameterHeader = MySettings.DllDeviceSettings.FindAvailableParameterHeaderByShortName(MySettings.DllDeviceSettings.DefaultParameterName)
			End If
			If SelectedSourceObject.TemperaturePresented AndAlso SelectedParameterHeader Is Nothing Then
				SelectedParameterHeader = MySettings.DllDeviceSettings.AvailableTempratureHeader
			End If
			If SelectedParameterHeader Is Nothing Then
				SelectedParameterHeader = MySettings.DllDeviceSettings.FindAvailableParameterHeaderByShortName("name")
			End If
		End If
	End Sub

	Public Overridable Property SelectedParameterHeader() As ParameterHeader
		Get
			If SelectedSourceObject Is Nothing Then Return Nothing
			' The header is looked up again on each read, so changing the source can make it
			' Nothing even though the name stays.
			Return SelectedSourceObject.FindSupportedParameterByShortName(SelectedParameterName)
		End Get
		Set(ByVal value As ParameterHeader)
			' Nothing is ignored here. Clearing the selection needs SelectedParameterName set to
			' "".
			If value Is Nothing Then Exit Property
			SelectedParameterName = value.ShortName
		End Set
	End Property

	Public Overridable Property SelectedParameterName() As String
		Get
			Return _selectedparametername
		End Get
		Set(ByVal value As String)
			If _selectedparametername <> value Then
				' An empty name skips the availability check. Other names are checked before
				' anything is stored or raised.
				If value <> "" Then CheckIfParameterAvailable(value)
				_selectedparametername = value
				OnSelectedParameterChanged(New SelectedParameterChangedEventArgs(Me))
			End If
		End Set
	End Property

	Public Overridable Sub PresentAllSupportedParameters()
		For Each dev As Device In Me
			dev.PresentAllSupportedParameters()
			' The inner loop runs for every outer device, so each device is asked n+1 times. With
			' three devices, each presents four times.
			For Each otherdev As Device In Me
				otherdev.PresentAllSupportedParameters()
			Next
		Next
	End Sub

	Public Overridable Sub PresentAllSelectedParameterNames()
		PresentParameter(SelectedParameterName)
	End Sub

	Public Overridable Sub PresentParameter(ByVal paramname As String)
		For Each dev As Device In Me
			dev.PresentParameter(paramname)
			' This has the same nesting as above: with n devices, each gets paramname n+1 times.
			For Each otherdev As Device In Me
				otherdev.PresentParameter(paramname)
			Next
		Next
	End Sub

#End Region

#End Region

#Region "PYROMETER"

	'''<summary>Gets Pyrometer</summary>
	''' <param name="devno">Device number</param>
	''' <param name="senno">Sensor number</param>
	Public Overridable ReadOnly Property Pyrometer(ByVal devno As UInteger,
																								 ByVal senno As UInteger) As Py
		Get
			' Numbers are 1-based, and sensor 0 selects the device itself.
			If devno = 0 Then Throw New Exception("Device number must be greater than 0")
			If devno > Me.Count Then Throw New ArgumentOutOfRangeException("Device number")
			If senno > Me(devno - 1).Sensors.Count Then Throw New ArgumentOutOfRangeException("Sensor number")
			If senno = 0 Then
				Return Me(devno - 1)
			Else : Return Me(devno - 1).Sensors(senno - 1)
			End If

		End Get
	End Property

	Public Overridable Function ReadParameter(ByVal devno As UInteger,
																						ByVal senno As UInteger,
																						ByVal paramname As String,
																						ByVal paramproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty) As String
		' Pyrometer is resolved and checked twice. The masked flag is the target's own.
		Return Pyrometer(devno, senno).ReadParameterProperty(paramname, paramproperty, Pyrometer(devno, senno).Masked)
	End Function

	Public Overridable Function WriteParameter(ByVal devno As UInteger,
																						 ByVal senno As UInteger,
																						 ByVal paramname As String,
																						 ByVal newvalue As String) As String
		Return Pyrometer(devno, senno).WriteParameterValue(paramname, newvalue)
	End Function

	Public Overridable Sub QueueReadParameterProperty(ByVal devno As UInteger,
																										ByVal senno As UInteger,
																										ByVal paramname As String,
																										ByVal paramproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty)
		Pyrometer(devno, senno).QueueReadParameterProperty(paramname, paramproperty)
	End Sub

	Public Overridable Sub QueueWriteParameter(ByVal devno As UInteger,
																						 ByVal senno As UInteger,
																						 ByVal paramname As String,
																						 ByVal newvalue As String)
		Pyrometer(devno, senno).QueueWriteParameter(paramname, newvalue)
	End Sub

	Public Overridable Sub QueuePresentParameter(ByVal devno As UInteger,
																							 ByVal senno As UInteger,
																							 ByVal paramname As String)
		Pyrometer(devno, senno).QueuePresentParameter(paramname)
	End Sub

	Public Overridable Sub QueuePresentSupportedParameters(ByVal devno As UInteger,
																												 ByVal senno As UInteger)
		Pyrometer(devno, senno).QueuePresentSupportedParameters()
	End Sub

#End Region

#Region "PUBLIC"

	Public Overrides Function ToString() As String
		' The first state that is true decides the prefix. With none set, the base text is
		' returned unchanged.
		If CancelDiscoverPending Then
			Return String.Format("CancelDiscoverPending {0} ...", MyBase.ToString)
		ElseIf SkipDiscoverPending Then
			Return String.Format("SkipDiscoverPending {0} ...", MyBase.ToString)
		ElseIf RemoveAllRunning Then
			Return String.Format("Release {0} ...", MyBase.ToString)
		ElseIf LoadFromStreamRunning Then
			Return String.Format("LoadFromStreamRunning {0} ...", MyBase.ToString)
		ElseIf DiscoverRunning Then
			Return String.Format("DiscoverRunning {0} ...", MyBase.ToString)
		Else : Return MyBase.ToString()
		End If
	End Function

	Public Shared Widening Operator CType(ByVal obj As DeviceCollection) As Py
		' The conversion gives the current selection, which is Nothing when no device is selected.
		Return obj.SelectedSourceObject
	End Operator

	Public Overridable Property Tag() As Object
		Get
			Return _tag
		End Get
		Set(ByVal value As Object)
			_tag = value
		End Set
	End Property

#End Region

End Class
