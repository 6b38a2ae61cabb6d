' Provides a wait notice that is shown while a Devcon or DPInst wrapper runs a command that
' changes devices or drivers. The device manager's process-starting and process-completed events
' drive it. For commands that EventSupported accepts, the starting event stores its arguments and
' raises the running flag, and the completed event clears both; each then calls setState. Shown
' reports that flag. OnShowing builds the label from the verb cached by EventSupported, the target
' in the stored arguments and a translated please-wait text, so it depends on a starting event
' having run first.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Namespace Classes
Friend Class DeviceManagerNotifyWindow__WaitSignal__Wrapper
    Inherits DeviceManagerNotifyWindow__WaitSignal__base
    ''' <summary>
    ''' Only its Type is read here; the process events arrive through _deviceManager instead.
    ''' </summary>
    Friend WithEvents _wrapper As INTERFACEs.IExeWrapper
    Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager
    Private _wrapperRunning As Boolean
    ''' <summary>
    ''' Arguments of the current supported process, which OnShowing reads for its target; set to
    ''' Nothing on completion.
    ''' </summary>
    Private _e As ExeWrapperProcessStartingEventArgs
    Private _command As String
    ''' <summary>
    ''' Both fields are filled by EventSupported as a side effect when it accepts a command.
    ''' </summary>
    Private _commandText As String
    Public Sub New(ByVal parent As System.Windows.Forms.Control, ByVal wrapper As INTERFACEs.IExeWrapper)
        MyBase.New(parent, wrapper.DeviceManager)
        Me._wrapper = wrapper
        Me._deviceManager = wrapper.DeviceManager
        ' Called last so that the state is computed with both references already set.
        Me.setState()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Setting the WithEvents fields to Nothing also detaches the process event handlers.
        Me._wrapper = Nothing
        Me._deviceManager = Nothing
    End Sub
    Private Sub _wrapper__ProcessStarting(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ExeWrapperProcessStartingEventArgs) Handles _deviceManager._ProcessStarting
        Dim deviceManagerIsBusy As Boolean
        If Me.invokable Then
            deviceManagerIsBusy = Me._deviceManager.IsBusy
            ' Besides filtering, this call records the command name and its translated verb for
            ' the label.
            If Me.EventSupported(e.Command) Then
                Me._e = e
                Me._wrapperRunning = True
                Me.setState()
            End If
        End If
    End Sub
    Private Sub _wrapper__ProcessCompleted(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ExeWrapperProcessCompletedEventArgs) Handles _deviceManager._ProcessCompleted
        Dim deviceManagerIsBusy As Boolean
        If Me.invokable Then
            deviceManagerIsBusy = Me._deviceManager.IsBusy
            ' When an unsupported command completes, the running flag is left untouched.
            If Me.EventSupported(e.Command) Then
                Me._e = Nothing
                Me._wrapperRunning = False
                Me.setState()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts a command only if it matches the wrapper's type, and caches its name and verb. For
    ''' example, a Devcon wrapper given ExeDevconCommand.Remove sets _command to "Remove" and
    ''' _commandText to the translated removing text, then returns True. A DPInst wrapper given any
    ''' value other than Remove or Install returns False and leaves both fields unchanged.
    ''' </summary>
    Private ReadOnly Property EventSupported(ByVal command As Integer) As Boolean
        Get
            Dim enum_devcon_command As ExeDevconCommand
            Dim enum_dpinst_command As ExeDPInstCommand
            Dim restarting As String = "Restarting"
            Dim removing As String = "Removing"
            Dim enabling As String = "Enabling"
            Dim disabling As String = "Disabling"
            Dim updating As String = "Updating"
            Dim installing As String = "Installing"
            ' All six verbs are translated on every call, with the English text as the default.
            If Me.DeviceManager__lng IsNot Nothing AndAlso Me.DeviceManager__lng.Language IsNot Nothing Then
                restarting = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Restarting, restarting)
                removing = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Removing, removing)
                enabling = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Enabling, enabling)
                disabling = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Disabling, disabling)
                updating = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Updating, updating)
                installing = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.Installing, installing)
            End If
            Select Case Me._wrapper.Type
                Case ExeWrapperType.Devcon
                    Select Case command
                        Case ExeDevconCommand.Restart, _
                             ExeDevconCommand.Remove, _
                             ExeDevconCommand.Enable, _
                             ExeDevconCommand.Disable, _
                             ExeDevconCommand.Update, _
                             ExeDevconCommand.Install
                            ' Converting to the enum makes ToString give the member's name instead
                            ' of the number.
                            enum_devcon_command = command
                            Me._command = enum_devcon_command.ToString
                            Select Case command
                                Case ExeDevconCommand.Restart
                                    Me._commandText = restarting
                                Case ExeDevconCommand.Remove
                                    Me._commandText = removing
                                Case ExeDevconCommand.Enable
                                    Me._commandText = enabling
                                Case ExeDevconCommand.Disable
                                    Me._commandText = disabling
                                Case ExeDevconCommand.Update
                                    ' Update shows its own verb.
                                    Me._commandText = updating
                                Case ExeDevconCommand.Install
                                    Me._commandText = installing
                            End Select
                            Return True
                    End Select
                Case ExeWrapperType.DPInst
                    Select Case command
                        ' For DPInst only Remove and Install are supported.
                        Case ExeDPInstCommand.Remove, _
                             ExeDPInstCommand.Install
                            enum_dpinst_command = command
                            Me._command = enum_dpinst_command.ToString
                            Select Case command
                                Case ExeDPInstCommand.Remove
                                    Me._commandText = removing
                                Case ExeDPInstCommand.Install
                                    Me._commandText = installing
                            End Select
                            Return True
                    End Select
            End Select
            Return False
        End Get
    End Property
    Public Overrides Sub OnShowing()
        Call MyBase.OnShowing()
        Dim item As String = Nothing
        Dim pleaseWaitText As String = "Please wait"
        If Me._deviceManager IsNot Nothing AndAlso Me._deviceManager.Language IsNot Nothing Then pleaseWaitText = Me._deviceManager.Language.Get(TranslateDeviceManager.PleaseWait, pleaseWaitText)
        ' Reads the arguments stored by the starting event; when they have no T, the item falls
        ' back to a generic name below.
        If Me._e.T IsNot Nothing Then
            item = Me._e.T.ToString
            If Me._e.Argument Is Nothing Then
            End If
        End If
        ' The fallback name depends on the wrapper type: a USB device for Devcon, a driver package
        ' for DPInst.
        Select Case Me._wrapper.Type
            Case ExeWrapperType.Devcon
                If item Is Nothing Then
                    item = "USB device"
                    If Me._deviceManager IsNot Nothing AndAlso Me._deviceManager.Language IsNot Nothing Then item = Me._deviceManager.Language.Get(TranslateDeviceManager.UsbDevice, item)
                End If


            Case ExeWrapperType.DPInst
                If item Is Nothing Then
                    item = "Driver package"
                    If Me._deviceManager IsNot Nothing AndAlso Me._deviceManager.Language IsNot Nothing Then item = Me._deviceManager.Language.Get(TranslateDeviceManager.DriverPackage, item)
                End If
        End Select
        ' For example, Installing, Driver package and Please wait give: Installing "Driver
        ' package". Please wait..
        Me._label.Text = String.Format("{0} ""{1}"". {2}..", Me._commandText, item, pleaseWaitText)
    End Sub
    Public Overrides Sub OnHiding()
        Call MyBase.OnHiding()
    End Sub
    ''' <summary>
    ''' Follows only the running flag, which the process events set and clear.
    ''' </summary>
    Public Overrides ReadOnly Property Shown() As Boolean
        Get
            Return Me._wrapperRunning
        End Get
    End Property
End Class
End Namespace
