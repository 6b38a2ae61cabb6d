' Presents one named device parameter inside a parent control. It decides visibility from base
' visibility, the connection and parameter support, filters events from its source object and
' re-raises them as parameter-specific events, and shows tooltips and error icons on the parent.
' The parameter name lives in the presented device collection's selection, or in the
' DeviceParameterSettings held in _settings when there is no collection; the ToolSettings setter
' keeps _settings bound to the base settings. Pending error text is consumed once by
' Helper_DrawSomeEffekts, which routes UI work onto the parent's thread with Invoke.
Imports System.Threading
Imports DALDATOR.Devices

Namespace DALDATOR.Devices.Forms
    Partial Public Class DeviceParameterPresentation
        Inherits DevicePresentation

        ''' <summary>
        ''' Control on which a pending write error is shown; Helper_DrawSomeEffekts resets it to
        ''' Nothing after each display.
        ''' </summary>
        Friend _acceptsender As Control
        ''' <summary>
        ''' Pending read error text; when set it takes precedence over the write error and is
        ''' cleared after one display.
        ''' </summary>
        Friend _readerrormessage As String
        Friend _writeerrormessage As String
        ''' <summary>
        ''' The tooltip and error provider are created per instance and released in Dispose.
        ''' </summary>
        Friend _tooltip As New ToolTip
        Friend _errorprovider As New ErrorProvider

        ''' <summary>
        ''' Appends the parameter name and property, or a null marker when no name is set, so
        ''' diagnostics show which parameter an instance presents.
        ''' </summary>
        Public Overrides Function ToString() As String
            If String.IsNullOrEmpty(PresentedParameter) Then
                Return String.Format("{0} ({1})", MyBase.ToString, "<PresentedParameter=null>")
            Else
                Return String.Format("{0} ({1}, {2})", MyBase.ToString, PresentedParameter, PresentedParameterProperty.ToString)
            End If
        End Function

        ''' <summary>
        ''' The tooltip and error provider are released only on managed disposal, while the base is
        ''' disposed in both cases.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _tooltip.Dispose()
                _errorprovider.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub


        ''' <summary>
        ''' Builds default DeviceParameterSettings from the name and property, with the three
        ''' Boolean flags fixed as False, True, False.
        ''' </summary>
        Sub New(parent As Control, py As Py, presentedparameter As String, presentedparameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty)
            MyClass.New(parent, py, New Forms.Settings.DeviceParameterSettings(presentedparameter, presentedparameterproperty, False, True, False))
        End Sub

        Sub New(parent As Control, py As Py, toolsettings As Forms.Settings.DeviceParameterSettings)
            MyBase.New(parent, py, toolsettings)
            ' The Py becomes the source object whose events and parameter headers this
            ' presentation reads.
            PresentedSourceObject = py
        End Sub

        Public Overrides ReadOnly Property IsVisible As Boolean
            <DebuggerNonUserCode()>
            Get
                ' Checks run in order and stop at the first failure: base visibility, connection
                ' of the source object, a non-Nothing and non-empty name, then support of that
                ' parameter.
                If Not MyBase.IsVisible Then
                    Return False
                ElseIf Not PresentedSourceObject.IsConnected Then
                    Return False
                ElseIf PresentedParameter Is Nothing Then
                    Return False
                ElseIf PresentedParameter = "" Then
                    Return False
                ElseIf Not PresentedParameterSupported Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Private Sub DeviceParameterReadOnlyPresentation_SetVisible(ByRef value As String, e As EventArgs) Handles Me.SetVisible
            ' Answers the SetVisible event by writing the IsVisible result into the ByRef string
            ' as "True" or "False".
            value = CStr(IsVisible)
        End Sub

        Public Event SourceObjectRaisingEventForParameters(e As RaiseEventArgs)

        Private Sub DeviceParameterReadOnlyPresentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles Me.SourceObjectRaisingEvent

            ' Container tools, hidden presentations and events failing the source, parameter (with
            ' the masked setting) or settings checks are dropped without any event being raised.
            If IsContainerTool Then

            ElseIf Not IsVisible Then

            ElseIf Not Helper_eValidForMyPresentedSourceObject(e) Then
            ElseIf Not Helper_eValidForMyPresentedParameter(e, PresentedParameter, PresentedParameterProperty, ToolSettings.To.ToDeviceParameterSettings.Masked) Then
            ElseIf Not Helper_eValidForChangedSettings(e) Then
            Else
                Select Case e.EventName
                    ' Parameter read begin, completed and aborted events are dropped; every other
                    ' event is first re-raised whole and then routed to exactly one specific
                    ' event.
                    Case Enums.EventName.ParameterReadBeginn, Enums.EventName.ParameterReadCompleted, Enums.EventName.ParameterReadAborted
                    Case Else
                        RaiseEvent SourceObjectRaisingEventForParameters(e)

                        Select Case e.EventName
                            Case Enums.EventName.ParameterValueChanged
                                RaiseEvent ParameterValueChanged(e)
                            Case Enums.EventName.PresentingData
                                RaiseEvent PresentingData(e)
                            Case Enums.EventName.ReadParameterCompleted
                                ' A read completion for a different property of this parameter is
                                ' ignored, so listeners only see completions for
                                ' PresentedParameterProperty.
                                If CType(e.e, ReadParameterCompletedEventArgs).ParameterProperty <> PresentedParameterProperty Then
                                    Exit Select
                                End If
                                RaiseEvent ReadParameterCompleted(e)
                            Case Else
                                ' Any other event name is treated as a request to queue a
                                ' parameter task.
                                RaiseEvent QueueParameterTaskRequired(e)
                        End Select
                End Select
            End If
        End Sub

        Public Event QueueParameterTaskRequired(e As RaiseEventArgs)
        Public Event ReadParameterCompleted(e As RaiseEventArgs)
        Public Event PresentingData(e As RaiseEventArgs)
        Public Event ParameterValueChanged(e As RaiseEventArgs)

        Public Overrides Property PresentedDeviceCollection As DeviceCollection
            <DebuggerNonUserCode()>
            Get
                Return MyBase.PresentedDeviceCollection
            End Get
            Set(value As DeviceCollection)
                MyBase.PresentedDeviceCollection = value
            End Set
        End Property

        Public Overridable ReadOnly Property PresentedParameterSupported As Boolean
            <DebuggerNonUserCode()>
            Get
                ' With a device collection present the parameter counts as supported without a
                ' lookup; otherwise the source object must have a supported header under that
                ' short name.
                If PresentedDeviceCollection IsNot Nothing Then
                    Return True
                ElseIf PresentedSourceObject IsNot Nothing Then
                    Return PresentedSourceObject.FindSupportedParameterByShortName(PresentedParameter) IsNot Nothing
                Else
                    Return False
                End If
            End Get
        End Property

        Public Overridable Overloads Property PresentedParameter As String
            <DebuggerNonUserCode()>
            Get
                ' The name comes from the collection's SelectedParameterName when a collection is
                ' set, otherwise from the settings.
                If PresentedDeviceCollection IsNot Nothing Then
                    Return PresentedDeviceCollection.SelectedParameterName
                Else
                    Return _settings.PresentedParameter
                End If
            End Get
            Set(Value As String)
                If PresentedParameter <> Value Then
                    ' Only a real change proceeds; a non-empty new name is first passed to
                    ' DeviceCollection.CheckIfParameterAvailable, while an empty name is stored
                    ' without that call.
                    If PresentedParameter <> Value AndAlso Value <> "" Then
                        Devices.DeviceCollection.CheckIfParameterAvailable(Value)
                    End If
                    If PresentedDeviceCollection IsNot Nothing Then
                        PresentedDeviceCollection.SelectedParameterName = Value
                    Else
                        ' With neither a collection nor settings the new value is not stored
                        ' anywhere.
                        If _settings IsNot Nothing Then
                            _settings.PresentedParameter = Value
                        End If
                    End If
                End If
            End Set
        End Property

        Public Overrides Overloads Property PresentedObject As Object
            <DebuggerNonUserCode()>
            Get
                Return MyBase.PresentedObject
            End Get
            Set(Value As Object)
                ' Assigning the same object again leaves the collection, name and handler binding
                ' untouched.
                If PresentedObject Is Value Then
                Else
                    MyBase.PresentedObject = Value

                    If Not PresentedDeviceCollection Is Nothing Then
                        PresentedParameter = PresentedDeviceCollection.SelectedParameterName
                    End If

                    ' Rebinding _presenteddevs moves the SelectedParameterChanged subscription to
                    ' the collection of the new object.
                    _presenteddevs = PresentedDeviceCollection
                End If
            End Set
        End Property

        Private Sub _devices_SelectedParameterChanged(sender As Object, e As SelectedParameterChangedEventArgs) Handles _presenteddevs.SelectedParameterChanged
        End Sub

        Public Overrides Property ToolSettings As Settings.DevicePresentationSettings
            <DebuggerNonUserCode()>
            Get
                Return MyBase.ToolSettings
            End Get
            Set(Value As Settings.DevicePresentationSettings)
                MyBase.ToolSettings = Value
                ' The value is cast to DeviceParameterSettings, so other settings types throw
                ' here; rebinding _settings moves the SettingChanged subscription to the new
                ' settings object.
                _settings = CType(Value, Settings.DeviceParameterSettings)
            End Set
        End Property

        Private WithEvents _settings As Forms.Settings.DeviceParameterSettings
        Private Sub _settings_SettingChanged(sender As Object, e As Forms.Settings.DevicePresentationSettingChangedEventArgs) Handles _settings.SettingChanged
            ' A change of the presented parameter setting is pushed through the PresentedParameter
            ' setter, which writes it to the collection when one is present.
            If e.SettingName = Forms.Settings.SettingName.ParamPresentedParameter Then
                PresentedParameter = _settings.PresentedParameter
            End If
            Select Case e.SettingName
                Case Forms.Settings.SettingName.ParamPresentedParameter

            End Select
        End Sub

        Public Overridable ReadOnly Property PresentedParameterHeader As ParameterHeader
            <DebuggerNonUserCode()>
            Get
                ' Nothing when there is no source object or no name; otherwise the header found by
                ' short name, which may also be Nothing.
                If PresentedSourceObject Is Nothing Then
                    Return Nothing
                ElseIf PresentedParameter = "" Then
                    Return Nothing
                Else
                    Return PresentedSourceObject.FindSupportedParameterByShortName(PresentedParameter)
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property PresentedParameterNumber As Integer
            <DebuggerNonUserCode()>
            Get
                ' 0 when no header is found, else the header's SelectedNumber.
                If PresentedParameterHeader Is Nothing Then
                    Return 0
                Else
                    Return PresentedParameterHeader.SelectedNumber
                End If
            End Get
        End Property

        Public Overridable Overloads Property PresentedParameterProperty As DALDATOR.API.Parameter.Parameter.ParameterProperty
            <DebuggerNonUserCode()>
            Get
                ' The property is kept in the tool settings viewed as DeviceParameterSettings, not
                ' in a field of this object.
                Return ToolSettings.To.ToDeviceParameterSettings.PresentedParameterProperty
            End Get
            Set(Value As DALDATOR.API.Parameter.Parameter.ParameterProperty)
                ToolSettings.To.ToDeviceParameterSettings.PresentedParameterProperty = Value
            End Set
        End Property

        Public Overrides Sub Focus()
            MyBase.Focus()
            ' Focusing also makes this presentation's parameter the selected one in
            ' DeviceCollection.
            If DeviceCollection IsNot Nothing Then
                DeviceCollection.SelectedParameterName = PresentedParameter
            End If
        End Sub

        Friend Delegate Sub ShowErrorToolTipDelegate(sender As Control, title As String, message As String)

        Friend Overridable Sub Helper_DrawSomeEffekts(e As PresentingDataEventArgs)
            ' Without a parent nothing is shown and the pending error state stays set; off the UI
            ' thread the call re-enters itself through Invoke on the parent.
            Dim ctl As Control = Parent
            If ctl Is Nothing Then
            ElseIf ctl.InvokeRequired Then
                ctl.Invoke(New WaitCallback(AddressOf Helper_DrawSomeEffekts), e)
            Else

                ' With no pending errors the parameter tooltip is shown; a read error is shown on
                ' the parent; a write error is shown on _acceptsender, or the parameter tooltip is
                ' shown when that control is Nothing.
                If String.IsNullOrEmpty(_readerrormessage) AndAlso String.IsNullOrEmpty(_writeerrormessage) Then
                    Helper_ShowParameterToolTip(e)
                Else
                    If Not String.IsNullOrEmpty(_readerrormessage) Then
                        Helper_ShowErrorMessage(ctl, String.Format("{0}/ReadError", ctl.Name), _readerrormessage)
                    ElseIf Not String.IsNullOrEmpty(_writeerrormessage) Then
                        Dim w As Control = _acceptsender
                        If w Is Nothing Then
                            Helper_ShowParameterToolTip(e)
                        Else
                            Helper_ShowErrorMessage(w, String.Format("{0}/WriteError", w.Name), _writeerrormessage)
                        End If
                    End If
                End If

                ' Clearing after each display makes each stored message appear only once.
                _acceptsender = Nothing
                _readerrormessage = Nothing
                _writeerrormessage = Nothing
            End If
        End Sub

        Friend Overridable Sub Helper_ShowErrorMessage(sender As Control, title As String, message As String)
            ' A Nothing sender shows nothing; off the UI thread the call re-enters itself through
            ' Invoke on the sender's thread.
            If sender Is Nothing Then

            ElseIf sender.InvokeRequired Then
                sender.Invoke(New ShowErrorToolTipDelegate(AddressOf Helper_ShowErrorMessage), sender, title, message)
            Else
                Helper_ShowToolTipMessage(sender, title, message, ToolTipIcon.Error)
            End If
        End Sub

        Friend Overridable Sub Helper_ShowParameterToolTip(e As PresentingDataEventArgs)
            Dim ctl As Control = Parent
            If ctl Is Nothing Then

            ElseIf ctl.InvokeRequired Then
                ctl.Invoke(New WaitCallback(AddressOf Helper_ShowParameterToolTip), e)
            Else
                ' The title is the parameter name and value text and the body is the min/max text,
                ' both built from the PresentingData arguments.
                Helper_ShowToolTipMessage(ctl, Helper_GetToolTipParameterNameValueText(e.ParameterData), Helper_GetToolTipParameterMinMaxText(e), ToolTipIcon.Info)
            End If
        End Sub

        ''' <summary>
        ''' Must run on the UI thread with Parent set, because Parent is used directly; the sender's
        ''' text colour marks the state, red for errors and green otherwise.
        ''' </summary>
        Friend Sub Helper_ShowToolTipMessage(sender As Control, title As String, msg As String, icon As ToolTipIcon)
            _tooltip.ToolTipIcon = icon
            _tooltip.ToolTipTitle = title

            If icon = ToolTipIcon.Error Then
                sender.ForeColor = Color.Red
                _tooltip.SetToolTip(Parent, msg)
                _tooltip.Show(msg, Parent, 0)
                Dim sz As SizeF
                ' The message is measured in the parent's font so the timed tooltip can be placed
                ' using the text size and closes after 2000 ms.
                Using g = Parent.CreateGraphics
                    sz = g.MeasureString(msg, Parent.Font)
                End Using
                _tooltip.Show(msg, Parent, sz.ToSize, 2000)
                ' An error icon is shown at the left of the parent with the message as its text.
                _errorprovider.SetIconAlignment(Parent, ErrorIconAlignment.MiddleLeft)
                _errorprovider.SetError(Parent, msg)
            Else
                sender.ForeColor = Color.Green
                _tooltip.SetToolTip(Parent, msg)
                ' Setting an empty error string removes any error icon left by an earlier error
                ' display.
                _errorprovider.SetError(Parent, "")
            End If
        End Sub

    End Class
End Namespace
