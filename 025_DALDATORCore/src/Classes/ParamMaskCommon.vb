' Binds one parameter to one Windows Forms control and keeps the control's ErrorProvider state in
' step with the parameter. Device events (loaded, uploaded, mask refresh) and parameter setting
' changes all funnel into SetState, which picks an icon and message and then calls the owner back
' through _control_setStateAddress. Setting ParamValue writes the value to the device and opens
' the port only for the duration of the write. While a measurement is running, the write is
' deferred instead: the measurement is paused, its MeasurementPaused event triggers the owner's
' upload callback on the control's thread, and a later ParamUploadedEx for this parameter restarts
' the measurement.
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums


Namespace Classes
Public Class ParamMaskCommon
    Implements IDisposableEx
    Public WithEvents _control As System.Windows.Forms.Control
    Public WithEvents _param As IPARAM
    Public WithEvents _device As IDevice
    Public _errorProvider As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Owner callbacks: _control_accept runs in Accept, _control_setStateAddress at the end of
    ''' SetState, and _control_ElementUploadEvent on the control's thread once a measurement pause
    ''' is confirmed.
    ''' </summary>
    Public _control_accept As WaitCallback
    Public _control_ElementUploadEvent As ElementUploadEvent
    Public _control_setStateAddress As WaitCallback

    Sub New(ByVal param As IPARAM,
            ByVal control As System.Windows.Forms.Control,
            ByVal errorProvider As System.Windows.Forms.ErrorProvider,
            ByVal control_setStateAddress As WaitCallback,
            ByVal control_accept As WaitCallback,
            ByVal control_ElementUploadEvent As ElementUploadEvent)
        ' The info icon comes from resources and the provider's current icon is remembered, so
        ' SetState can switch between the two; errorProvider must not be Nothing here because its
        ' Icon is read.
        _info_icon = Global.DALDATOR.Core.My.Resources.info_icon
        _errorProvider = errorProvider
        _err_icon = errorProvider.Icon
        Me._param = param
        Me._device = param.Device
        Me._control = control
        Me._control_accept = control_accept
        Me._control_ElementUploadEvent = control_ElementUploadEvent
        Me._control_setStateAddress = control_setStateAddress
    End Sub
#Region "IDisposableEx"
    Friend _info_icon As System.Drawing.Icon
    Friend _err_icon As System.Drawing.Icon
    Private _isDisposed As Boolean      ' To detect redundant calls

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                ' Undoes the shared-event subscription added by TryPauseMeasurement; a shared
                ' event holds its handler's instance, so without this the disposed mask would
                ' still be called.
                RemoveHandler DALDATOR.Core.Classes.Param.ParamUploadedEx, AddressOf _measurement_device__onUploaded_ParamUploaded
                _measurement = Nothing
                ' Restores the original icon before the info icon is disposed, so the provider is
                ' not left holding a disposed icon.
                If _errorProvider IsNot Nothing AndAlso _errorProvider.Icon Is _info_icon Then
                    _errorProvider.Icon = _err_icon
                End If
                If _info_icon IsNot Nothing Then
                    _info_icon.Dispose()
                    _info_icon = Nothing
                End If
                _device = Nothing
                _param = Nothing
                _control = Nothing
                _errorProvider = Nothing
            End If
        End If
        ' The flag is set even when called with disposing False, so a later Dispose(True) skips
        ' the managed cleanup.
        Me._isDisposed = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#Region " _device EVENTS handles "
    Private Sub _device_ParamLoaded(sender As Object, e As Core.EventArgs.ParamLoadEventArgs) Handles _device.ParamLoaded
        handle__device_EVENT(e)
    End Sub
    Private Sub _device_ParamMaskRefreshRequired(sender As Object, e As Core.EventArgs.ParamEventArgs) Handles _device.ParamMaskRefreshRequired
        handle__device_EVENT(e)
    End Sub
    Private Sub _device_ParamUploaded(sender As Object, e As Core.EventArgs.ParamLoadEventArgs) Handles _device.ParamUploaded

        handle__device_EVENT(e)
    End Sub
    ''' <summary>
    ''' Device events arrive for every parameter; only those for this mask's parameter on its
    ''' currently selected sensor refresh the state.
    ''' </summary>
    Private Sub handle__device_EVENT(e As Core.EventArgs.ParamEventArgs)
        If e.Param IsNot Me.Param Then
            Exit Sub
        End If
        If e.Param.Sensornumber <> Me.Param.SelectedSensornumber Then
            Exit Sub
        End If
        SetState()
    End Sub

#End Region
#Region " _param EVENTS handles "
    Private Sub _param_ParamSettingChanged(sender As Object, e As Core.EventArgs.ParamSettingChangedEventArgs) Handles _param.ParamSettingChanged
        If e.Param IsNot Me.Param Then
            Exit Sub
        End If
        If e.Param.Sensornumber <> Me.Param.SelectedSensornumber Then
            Exit Sub
        End If
        ' Only changes to the image, read-only, supported or measurable settings alter what
        ' SetState shows; other setting changes are ignored.
        Select Case e.SettingName
            Case ParamSettingName.Image,
                 ParamSettingName.ParamReadOnly,
                 ParamSettingName.ParamSupported,
                 ParamSettingName.ValueIsMeasurable
                SetState()
        End Select
    End Sub

#End Region

    Private Sub DaldatorParamMaskComboBox_ParentChanged(sender As Object, e As System.EventArgs) Handles _control.ParentChanged
        If _errorProvider Is Nothing Then
            'Errorprovider kann auch Nothing sein!
        Else
            ' Points the provider at the control's current top-level form each time the control is
            ' re-parented; a control not yet on a form gives Nothing here.
            _errorProvider.ContainerControl = CType(_control.TopLevelControl, System.Windows.Forms.ContainerControl)
        End If
    End Sub


    Public Sub Accept()
        _control_accept.Invoke(_param)
    End Sub

    Public Sub SetState()

        ' The provider and the control are touched only on the form's thread, so calls from other
        ' threads re-run SetState there synchronously through Invoke.
        If Param IsNot Nothing AndAlso Param.InvokableForm IsNot Nothing AndAlso Param.InvokableForm.InvokeRequired Then
            Param.InvokableForm.Invoke(New ThreadStart(AddressOf SetState))
            Exit Sub
        End If
        ' States in priority order: no parameter, unsupported and not loaded, not loaded, loaded.
        ' While the device's param panel is loading, both not-loaded cases show a non-blinking
        ' WAIT.. info instead of an error; a loaded parameter shows its tooltip as info or clears
        ' the provider.
        If _param Is Nothing Then
            _errorProvider.Icon = _err_icon
            _errorProvider.SetError(_control, "Param is null")
            _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError
        ElseIf Not _param.ParamSupported AndAlso _param.LoadRequired Then
            If _param.Device IsNot Nothing AndAlso _param.Device.ParamPanel IsNot Nothing AndAlso _param.Device.ParamPanel.LoadRunning Then
                _errorProvider.Icon = _info_icon
                _errorProvider.SetError(_control, "WAIT..")
                _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.NeverBlink
            Else
                _errorProvider.Icon = _err_icon
                _errorProvider.SetError(_control, "Parameter not supported")
                _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError
            End If
        ElseIf _param.LoadRequired Then
            If _param.Device IsNot Nothing AndAlso _param.Device.ParamPanel IsNot Nothing AndAlso _param.Device.ParamPanel.LoadRunning Then
                _errorProvider.Icon = _info_icon
                _errorProvider.SetError(_control, "WAIT..")
                _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.NeverBlink
            Else
                _errorProvider.Icon = _err_icon
                _errorProvider.SetError(_control, Param.ParamText & " not loaded")
                _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError
            End If
        Else
            Dim s = Param.ToolTipText
            If Not String.IsNullOrEmpty(s) Then
                _errorProvider.Icon = _info_icon
                _errorProvider.SetError(_control, s)
                _errorProvider.BlinkStyle = Windows.Forms.ErrorBlinkStyle.NeverBlink
            Else
                ' SetError with an empty string removes this control's message; Clear then removes
                ' every message, and any exception it throws is swallowed.
                _errorProvider.SetError(_control, "")
                Try
                    _errorProvider.Clear()
                Catch ex As Exception

                End Try
            End If
        End If

        ' A mismatch between the parameter's sensor and the selected one is only logged as a
        ' warning; it does not change the state shown.
        If Param.Sensornumber <> Param.SelectedSensornumber Then
            SdkLogger.Log(SdkLogTask.Gui, "MASK: #####WARNING --> #{0} <> #{1}_selected für {2}-Maske", Param.Sensornumber, Param.SelectedSensornumber, Param.ParamText)
        Else
            SdkLogger.Log(SdkLogTask.Gui, "MASK: #{0} : {1}.Text={2}", Param.Sensornumber, Param.ParamText, Param.ParamValueToDisplayText)
        End If
        Param.ParamImage = Param.ParamImage
        ' The owner's callback runs last, after the provider already reflects the new state.
        _control_setStateAddress.Invoke(_param)
    End Sub

    Public Property Param() As IPARAM
        Get
            Return _param
        End Get
        Set(ByVal value As IPARAM)
            ' Reassigning the same parameter does nothing. A new one also replaces _device, and
            ' because _device is WithEvents, device events are then taken from the new parameter's
            ' device before the state is refreshed.
            If _param Is value Then Exit Property
            If value Is Nothing Then Throw New ArgumentNullException
            _param = value
            _device = value.Device
            SetState()
        End Set
    End Property

    Public Property ParamValue As Object
        Get
            If Param Is Nothing Then Return Nothing
            Return Param.ParamValue
        End Get
        Set(value As Object)
            ' If a running measurement was just paused, nothing is written here; the upload is
            ' left to the owner's ElementUploadEvent, which fires once the pause is confirmed.
            ' With no callback, parameter or measurement, or with measuring already paused, the
            ' value is written directly.
            Dim pause = TryPauseMeasurement()
            If pause = True Then
                Exit Property
            End If
            Dim closedToOpen As Boolean

            ' The port is opened only if it was closed, and Finally closes it only in that case,
            ' so a port the caller already had open stays open.
            closedToOpen = Not Me.Param.Device.PORT.IsOpen
            Try
                If closedToOpen = True Then
                    Me.Param.Device.PORT.Open()
                End If
                ' Points the parameter at the sensor selected in the mask before writing, so the
                ' value goes to that sensor.
                Me.Param.Sensornumber = Me.Param.SelectedSensornumber


                Me.Param.ParamValue = value

            Catch ex As Exception
                SdkLogger.LogError(ex)
                ' A measurement still held from an earlier pause is restarted and its subscription
                ' dropped before the exception is rethrown.
                If _measurement IsNot Nothing Then restartMeasurement()
                Throw
            Finally
                If closedToOpen = True Then
                    Me.Param.Device.PORT.Close()
                End If
                ' Runs after both success and failure, so the mask reflects the outcome of the
                ' write.
                SetState()
            End Try
        End Set
    End Property
    Public Property ParamValueWithMsgBoxOnErr As Object
        Get
            Return ParamValue
        End Get
        Set(value As Object)
            ' Errors are logged again and swallowed so the caller continues; ParamValue has
            ' already logged them and restarted any held measurement.
            Try
                ParamValue = value
            Catch ex As Exception
                SdkLogger.LogError(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Diese Funktionen übernehmen das pausieren der Messung, bevor die Parameterwerte uploaded werden.
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents _measurement As IPointStreamMeasurement
    Public Delegate Sub ElementUploadEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Function TryPauseMeasurement() As Boolean
        If _control_ElementUploadEvent Is Nothing Then
            Return False
        ElseIf Param Is Nothing Then
            Return False
        ElseIf Param.Measurement Is Nothing Then
            Return False
        ElseIf Param.Measurement.MeasuringPaused Then
            Return False
        End If

        ' The measurement and the shared ParamUploadedEx handler are taken once per pause cycle;
        ' restartMeasurement clears _measurement, so the next pause subscribes again. Assigning
        ' the WithEvents field also hooks MeasurementPaused.
        If _measurement Is Nothing Then
            _measurement = Param.Measurement
            AddHandler DALDATOR.Core.Classes.Param.ParamUploadedEx, AddressOf _measurement_device__onUploaded_ParamUploaded
        End If
        _measurement.MeasuringPause()

        Return True
    End Function
    ''' <summary>
    ''' Ignored when the pause has already been undone; otherwise the upload callback is queued to a
    ''' pool thread, so this handler returns without waiting for the control's thread.
    ''' </summary>
    Private Sub _measurement_MeasurementPaused(sender As Object, e As System.EventArgs) Handles _measurement.MeasurementPaused
        If _measurement Is Nothing Then Exit Sub
        If _measurement.MeasuringPaused = False Then Exit Sub

        ThreadPool.QueueUserWorkItem(AddressOf invokethread)
    End Sub

    Private Sub invokethread()
        _control.Invoke(_control_ElementUploadEvent, _control, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' ParamUploadedEx is shared by all parameters, so only an upload of this mask's parameter
    ''' restarts its own paused measurement.
    ''' </summary>
    Private Sub _measurement_device__onUploaded_ParamUploaded(ByVal sender As Object, ByVal e As Core.EventArgs.ParamLoadEventArgs)
        If e.Param IsNot Param Then Exit Sub
        If _measurement Is Nothing Then Exit Sub
        If _measurement.MeasuringPaused = False Then Exit Sub
        restartMeasurement()
    End Sub

    ''' <summary>
    ''' Starts the paused measurement again and drops the upload subscription.
    ''' </summary>
    Private Sub restartMeasurement()
        ' Starts the measurement only if it is still paused, then releases it; removing the shared
        ' handler ends the pause cycle begun in TryPauseMeasurement.
        If _measurement.MeasuringPaused Then _measurement.MeasuringStart()
        _measurement = Nothing
        RemoveHandler DALDATOR.Core.Classes.Param.ParamUploadedEx, AddressOf _measurement_device__onUploaded_ParamUploaded
    End Sub

End Class
End Namespace
