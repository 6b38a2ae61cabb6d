' A WinForms user control runs a PI6000 device over a serial connection from one background loop.
' Button and combobox handlers never call the device; they only store values in the shared
' Pi6000ParametersClass or raise request flags on the shared Pi6000ControllingClass. The
' BackgroundWorker started in Load polls those flags about every 10 ms, serves at most one request
' per pass, and updates the controls through Invoke. After every pass setState recomputes which
' panels are enabled. The host loads and saves settings through events that carry the parameters
' object, and closing works by raising the abort and disconnect flags, which makes the loop
' disconnect and exit.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class pi6000Control
#Region "events"
    ''' <summary>
    ''' Started, Stopped, Connected, Disconnected, ActualTempAvailable and SaveMySettingsRequired
    ''' are raised inside DoWork, so their handlers run on the worker thread and must Invoke before
    ''' touching UI.
    ''' </summary>
    Public Event _ManualOperatingStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _ManualOperatingStopped(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event _Connected(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _Disconnected(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Both carry the very Pi6000ParametersClass instance this control uses, so a load handler
    ''' fills it in place and a save handler reads the live values.
    ''' </summary>
    Public Event _LoadMySettingsRequired(sender As Object, e As MySettingsEventArgs)
    Public Event _SaveMySettingsRequired(sender As Object, e As MySettingsEventArgs)

    ''' <summary>
    ''' Raised from RunWorkerCompleted once the loop has exited, which is how a caller of
    ''' ClosePi6000Control learns that shutdown is done.
    ''' </summary>
    Public Event _Closed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _SetState(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _ActualTempAvailable(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region
#Region "events raisers"
#End Region
#Region "fields"
    ''' <summary>
    ''' The only place device I/O happens; started once in Load and exits only through the abort
    ''' branch of the disconnect request.
    ''' </summary>
    Friend WithEvents _bgw As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' These three objects are read and written by both the UI thread and the worker thread without
    ''' locking; the flag objects act as one-shot requests from UI to worker.
    ''' </summary>
    Friend _pi6000 As pi6000
    Friend _pi6000Param As Pi6000ParametersClass
    Friend _pi6000Controlling As Pi6000ControllingClass

    Friend _image_stop As Bitmap
    Friend _image_start As Bitmap
    Friend _image_laserOn_16 As Bitmap
    Friend _image_laserOff_16 As Bitmap
    ''' <summary>
    ''' True only while Load refreshes the comboboxes, so that eventHanding applies their change
    ''' events even when ComPort.bEventRaised is True.
    ''' </summary>
    Friend _force2Change As Boolean
#End Region

#Region "ctor"

    Public Sub New()
        MyBase.New()
        Me._bgw = New ComponentModel.BackgroundWorker

        Me._pi6000 = New pi6000
        ' The parameters wrapper writes Kp, Ti, Ymax and Address straight into this pi6000
        ' instance, so it must be built after it and share it.
        Me._pi6000Param = New Pi6000ParametersClass(Me._pi6000)
        Me._pi6000Controlling = New Pi6000ControllingClass

        Me._image_stop = Global.DALDATOR.Core.My.Resources.Resources.stop_x32
        Me._image_start = Global.DALDATOR.Core.My.Resources.Resources.play_x32
        Me._image_laserOn_16 = Global.DALDATOR.Core.My.Resources.Resources.laserOn_16
        Me._image_laserOff_16 = Global.DALDATOR.Core.My.Resources.Resources.laserOff_16

        InitializeComponent()

        Me._button_refresh.Image = Global.DALDATOR.Core.My.Resources.Resources.refresh12x12

        ' Range labels read from the pi6000 property, which returns _pi6000, so the device object
        ' must exist before InitializeComponent's labels are filled.
        Me._label_Kp_range.Text = String.Format("Kp  ({0}..{1})", Me.pi6000.KpRange.Min, Me.pi6000.KpRange.Max)
        Me._label_Ti_range.Text = String.Format("Ti  ({0}..{1})", Me.pi6000.TiRange.Min, Me.pi6000.TiRange.Max)
        Me._label_Ymax_range.Text = String.Format("Ymax  ({0}..{1})", Me.pi6000.YmaxRange.Min, Me.pi6000.YmaxRange.Max)

        ' The focus button stays focusable but off-screen; Load and eventHanding move focus to it
        ' so no visible control keeps the focus rectangle after a click.
        Me._button_focus.Location = New Point(-1000, -1000)
        Me.setState()
    End Sub

#End Region

    ''' <summary>
    ''' IsBusy guards against a second Load starting the worker twice. Settings are requested from
    ''' the host before the comboboxes are refreshed, so they show loaded values.
    ''' </summary>
    Private Sub Adc600Test_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me._bgw.IsBusy = True Then
            Exit Sub
        End If

        RaiseEvent _LoadMySettingsRequired(Me, New MySettingsEventArgs(Me.pi6000Parameters))

        Me._force2Change = True
        Me.setState_connection_ComBoxs()
        Me._force2Change = False

        ' The designer also raises Load, and starting the device loop there must be avoided.
        If Me.DesignMode = False Then
            Me._bgw.RunWorkerAsync()
        End If

        Me._button_focus.Focus()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and only records intent; every device action happens later in DoWork.
    ''' _ignore_setStateRequired is raised so parameter changes made here do not schedule a combobox
    ''' refresh that would write back the value the user just picked.
    ''' </summary>
    Private Sub eventHanding(sender As Object, e As System.EventArgs) Handles _
            _button_startStop.Click, _
            _button_refresh.Click, _
            _button_connection.Click, _
            _button_aimingLight.Click, _
            _combox_Address.SelectedIndexChanged, _
            _combox_Baudrate.SelectedIndexChanged, _
            _combox_Portname.SelectedIndexChanged, _
            _button_focus.Click

        Try
            Me.pi6000Parameters._ignore_setStateRequired = True
            If ComPort.bEventRaised = True AndAlso Me._force2Change = False Then  ' dont change anything -> only state-changed when bEventRaised = False
                Exit Sub
            End If
            If sender Is Me._combox_Address Then
                Me.pi6000Parameters.Address = _combox_Address.Address
            ElseIf sender Is Me._combox_Baudrate Then
                Me.pi6000Parameters.Baudrate = Me._combox_Baudrate.Baudrate
            ElseIf sender Is Me._combox_Portname Then
                Me.pi6000Parameters.Portname = Me._combox_Portname.Portname
            ElseIf sender Is Me._button_refresh Then
                Me.Pi6000Controlling.bRefreshComPortList = True
            ElseIf sender Is Me._button_startStop Then
                ' Disabling at once stops repeated clicks from queueing both start and stop;
                ' setState re-enables the panel on the next loop pass once the flag is cleared, or
                ' immediately if nothing was queued because the device is not connected.
                Me._panel_pi6000manualControlling.Enabled = False
                If Me._pi6000.Connected = True Then
                    If Me.pi6000.Running = True Then
                        Me.Pi6000Controlling.bStop = True
                    Else
                        Me.Pi6000Controlling.bStart = True
                    End If
                End If
            ElseIf sender Is Me._button_aimingLight Then
                Me._button_aimingLight.Enabled = False
                If Me._pi6000.Connected = True Then
                    ' The desired aiming-light state is flipped locally first; the flag then makes
                    ' the worker send it with WritePyroParam_AimingLight.
                    Me.pi6000.PyroAimingLight = Not Me.pi6000.PyroAimingLight
                    Me.Pi6000Controlling.bAimingLightEnabled = True
                End If
            ElseIf sender Is Me._button_connection Then
                Me._panel_connection.Enabled = False
                If Me._pi6000.Connected = True Then
                    Me.Pi6000Controlling.bDisconnect = True
                Else
                    Me.Pi6000Controlling.bConnect = True
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        Finally
            ' Runs even when the bEventRaised check exits early, so the ignore flag is never left
            ' set.
            Me._button_focus.Focus()
            Me.pi6000Parameters._ignore_setStateRequired = False
        End Try

    End Sub

    ''' <summary>
    ''' The ElseIf chain fixes request priority: start, stop, accept settings, wanted temperature,
    ''' aiming light, connect, disconnect, combobox refresh, then polling. Start waits while a
    ''' connect is pending, so connecting to a running device takes two passes: the connect pass
    ''' sets bStart and the next pass restarts manual operation.
    ''' </summary>
    Private Sub _bgw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles _bgw.DoWork
        ' Starts at DateTime.MinValue, so the first polling pass refreshes the display
        ' immediately.
        Dim dtNextRefresh As DateTime
        Dim bWasConnected As Boolean = False
        ' Static, so the 200 ms write throttle for the wanted temperature survives across passes
        ' and across calls.
        Static dt As DateTime

        Do
            Try
                If Me.Pi6000Controlling.bStart = True AndAlso Me.Pi6000Controlling.bConnect = False Then
                    Me.Pi6000Controlling.bStart = False
                    ' The input boxes are UI controls, so they are committed and read on the UI
                    ' thread before StartManualOperating runs here on the worker.
                    Me.Invoke(New System.Threading.ThreadStart(Sub()
                                                                   Me._inputTextBox_Kp.Accept()
                                                                   Me._inputTextBox_Ti.Accept()
                                                                   Me._inputTextBox_Ymax.Accept()
                                                                   Me._pi6000.Kp = Me._inputTextBox_Kp.Value
                                                                   Me._pi6000.Ti = Me._inputTextBox_Ti.Value
                                                                   Me._pi6000.Ymax = Me._inputTextBox_Ymax.Value
                                                               End Sub))
                    SdkLogger.Log(SdkLogTask.adc600Test, "Kp, Ti und Ymax von InputBox's übernommen")
                    Me._pi6000.StartManualOperating()
                    SdkLogger.Log(SdkLogTask.adc600Test, "PI6000 started.")
                    RaiseEvent _ManualOperatingStarted(Me, System.EventArgs.Empty)
                ElseIf Me.Pi6000Controlling.bStop = True Then
                    Me.Pi6000Controlling.bStop = False
                    Me._pi6000.StopManualOperating()
                    SdkLogger.Log(SdkLogTask.adc600Test, "PI6000 stoped.")
                    RaiseEvent _ManualOperatingStopped(Me, System.EventArgs.Empty)
                ElseIf Me.Pi6000Controlling.bAcceptPi6000Settings = True Then
                    Me.Pi6000Controlling.bAcceptPi6000Settings = False
                    Me._inputTextBox_Kp.Accept()
                    Me._inputTextBox_Ti.Accept()
                    Me._inputTextBox_Ymax.Accept()
                    Me._pi6000.Kp = Me._inputTextBox_Kp.Value
                    Me._pi6000.Ti = Me._inputTextBox_Ti.Value
                    Me._pi6000.Ymax = Me._inputTextBox_Ymax.Value
                    Me._pi6000.WriteSettings()
                ElseIf (Me.pi6000Parameters.WantedTemperatureChanged = True AndAlso DateTime.Now > dt) Then
                    dt = DateTime.Now.AddMilliseconds(200)
                    Me.pi6000Parameters.WantedTemperatureChanged = False
                    Me._pi6000.WriteSettings()
                ElseIf Me.Pi6000Controlling.bAimingLightEnabled = True Then
                    Me.Pi6000Controlling.bAimingLightEnabled = False
                    Me._pi6000.WritePyroParam_AimingLight()
                ElseIf Me.Pi6000Controlling.bConnect = True Then
                    Me.Pi6000Controlling.bConnect = False

                    ' Set before Connect so that a failure inside Connect itself still queues a
                    ' disconnect in the Catch block.
                    bWasConnected = True
                    Me._pi6000.Connect(Me.pi6000Parameters.Portname, Me.pi6000Parameters.Baudrate, Me.pi6000Parameters.Address)
                    SdkLogger.Log(SdkLogTask.adc600Test, "PI6000 connected.")
                    Me.Invoke(New System.Threading.ThreadStart(AddressOf setState_pi6000_InputText))

                    RaiseEvent _Connected(Me, System.EventArgs.Empty)
                    ' Saving only after a successful connect keeps the port, baudrate and address
                    ' that actually worked.
                    RaiseEvent _SaveMySettingsRequired(Me, New MySettingsEventArgs(Me.pi6000Parameters))

                    ' If the device was already running, manual operation is restarted on the next
                    ' pass with the input-box values.
                    If Me._pi6000.Running = True Then
                        Me.Pi6000Controlling.bStart = True
                    End If
                ElseIf Me.Pi6000Controlling.bDisconnect = True Then
                    Me.Pi6000Controlling.bDisconnect = False
                    If Me.pi6000.Connected = True Then
                        Me._pi6000.Disconnect()
                        Me.Invoke(New System.Threading.ThreadStart(AddressOf setState_pi6000_clearInputBoxs))
                        SdkLogger.Log(SdkLogTask.adc600Test, "PI6000 disconnected.")
                        RaiseEvent _Disconnected(Me, System.EventArgs.Empty)
                    End If

                    ' Checked after the connected test, so a close also completes when the device
                    ' was never connected. Exit Sub still runs the Finally, then ends DoWork and
                    ' leads to _Closed.
                    If Me.Pi6000Controlling.bAbortBGW = True Then
                        Me.Pi6000Controlling.bAbortBGW = False
                        Me.Invoke(New System.Threading.ThreadStart(AddressOf setState_pi6000_clearInputBoxs))
                        RaiseEvent _SaveMySettingsRequired(Me, New MySettingsEventArgs(Me.pi6000Parameters))
                        Exit Sub
                    End If
                ElseIf Me.Pi6000Controlling.bRefreshComPortList = True OrElse Me.pi6000Parameters.SetStateRequired = True Then
                    Me.pi6000Parameters.SetStateRequired = False
                    Me.Pi6000Controlling.bRefreshComPortList = False
                    Me.Invoke(New System.Threading.ThreadStart(AddressOf setState_connection_ComBoxs))

                ElseIf Me.pi6000.Connected = True Then
                    If Me._pi6000.Running = True Then
                        bWasConnected = True
                        Me._pi6000.TryThrowPi6000NoPyroFoundException() 'first check before getting current values
                        Me._pi6000.ReadCurStates()
                        RaiseEvent _ActualTempAvailable(Me, System.EventArgs.Empty)
                        If DateTime.Now > dtNextRefresh Then
                            dtNextRefresh = DateTime.Now.AddMilliseconds(1000)
                            Me.Invoke(New System.Threading.ThreadStart(AddressOf setState_wanted_actual_ycur))
                        End If
                    End If
                End If
                ' Paces the loop so idle passes do not spin a core.
                Threading.Thread.Sleep(10)
            Catch ex As Exception
                Dim Caption As String = ""
                Dim mType As MsgBoxStyle = MsgBoxStyle.Critical

                ' A timeout is turned into the more specific lost-device exception when
                ' TryThrowPi6000LostException throws one; otherwise the timeout itself is
                ' reported.
                If TypeOf (ex) Is System.TimeoutException Then
                    Try
                        Me._pi6000.TryThrowPi6000LostException()
                    Catch exx As Exception
                        ex = exx
                    End Try
                End If

                ' The warm-up case leaves Caption empty, so no message box appears and polling
                ' simply tries again.
                If TypeOf (ex) Is pi6000WaitException Then
                    Me.Invoke(New System.Threading.ThreadStart(AddressOf setState__WAIT))
                ElseIf TypeOf (ex) Is pi6000LostException Then
                    Caption = ex.Message
                    Me.Pi6000Controlling.bDisconnect = True
                ElseIf TypeOf (ex) Is pi6000NoPyroFoundException Then
                    Caption = ex.Message
                    bWasConnected = True
                ElseIf TypeOf (ex) Is pi6000AnswerNoException Then
                    Dim msg As String = Nothing
                    Dim format As String = "  value must be between {0}{2} and max={1}{2}"
                    If Not Me._pi6000.YmaxRange.Contains(Me._pi6000.Ymax) Then
                        msg = String.Concat(msg, String.Format(vbTab & "- Ymax = {0}%", Me._pi6000.Ymax), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab & format, Me._pi6000.YmaxRange.Min, Me._pi6000.YmaxRange.Max, Me._pi6000.YmaxUnit), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab), ControlChars.NewLine)
                    End If
                    If Not Me._pi6000.KpRange.Contains(Me._pi6000.Kp) Then
                        msg = String.Concat(msg, String.Format(vbTab & "- Kp = {0}%", Me._pi6000.Kp), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab & format, Me._pi6000.KpRange.Min, Me._pi6000.KpRange.Max, Me._pi6000.KpUnit), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab), ControlChars.NewLine)
                    End If
                    If Not Me._pi6000.TiRange.Contains(Me._pi6000.Ti) Then
                        msg = String.Concat(msg, String.Format(vbTab & "- Ti = {0}ms", Me._pi6000.Ti), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab & format, Me._pi6000.TiRange.Min, Me._pi6000.TiRange.Max, Me._pi6000.TiUnit), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab), ControlChars.NewLine)
                    End If
                    If Not Me._pi6000.PyroSubRange.Contains(Me._pi6000.TemperatureWanted) Then
                        msg = String.Concat(msg, String.Format(vbTab & "- Temp (wanted) = {0}°C", Me._pi6000.TemperatureWanted, Me._pi6000.TemperatureUnit), ControlChars.NewLine)
                        msg = String.Concat(msg, String.Format(vbTab & format, Me._pi6000.PyroSubRange.Min, Me._pi6000.PyroSubRange.Max, Me._pi6000.TemperatureUnit), ControlChars.NewLine)
                    End If
                    ' The exception message heads the text, followed by a colon and a blank line.
                    msg = String.Format("{0}{1}", String.Concat(ex.Message, ":" & ControlChars.NewLine & ControlChars.NewLine), msg)
                    Caption = msg
                    mType = MsgBoxStyle.Exclamation
                Else
                    Caption = ex.Message
                End If

                ' bWasConnected is never reset once set, so after the first connect any failure
                ' queues a disconnect. A disconnect already queued, such as for
                ' pi6000LostException or a close, is kept. bStart is cleared so a failed start is not retried.
                Me.Pi6000Controlling.bDisconnect = Me.Pi6000Controlling.bDisconnect OrElse bWasConnected
                Me.Pi6000Controlling.bStart = False

                If String.IsNullOrEmpty(Caption) = False Then
                    ' Invoke is synchronous, so the worker pauses until the user closes the
                    ' message box and no further device calls happen meanwhile.
                    Me.Invoke(Function() MsgBox(Caption, mType))
                End If

            Finally
                ' Runs after every pass, including errors and the abort exit, so the enabled
                ' states always follow the current flags.
                Me.Invoke(New System.Threading.ThreadStart(AddressOf setState))
            End Try
        Loop
    End Sub

    Private Sub _bgw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _bgw.RunWorkerCompleted
        SdkLogger.Log(SdkLogTask.adc600Test, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        RaiseEvent _Closed(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns True only if the device was already disconnected at the moment of the call; the
    ''' disconnect, clearing of the input boxes, final settings save and loop exit happen
    ''' asynchronously and end with _Closed.
    ''' </summary>
    Public Function ClosePi6000Control() As Boolean
        SdkLogger.Log(SdkLogTask.adc600Test, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        ClosePi6000Control = Not Me._pi6000.Connected

        Me.Pi6000Controlling.bAbortBGW = True
        Me.Pi6000Controlling.bDisconnect = True
    End Function

#Region "Parameters & Controlling Helper Classes"

    Public ReadOnly Property pi6000 As pi6000
        Get
            Return Me._pi6000
        End Get
    End Property
    Public ReadOnly Property pi6000Parameters As Pi6000ParametersClass
        Get
            Return Me._pi6000Param
        End Get
    End Property
    Public ReadOnly Property Pi6000Controlling As Pi6000ControllingClass
        Get
            Return Me._pi6000Controlling
        End Get
    End Property
    ''' <summary>
    ''' Reports False while a connect or disconnect is pending, so callers do not act on a state
    ''' that is about to change.
    ''' </summary>
    Public ReadOnly Property pi6000Connected As Boolean
        Get
            If Me.Pi6000Controlling.bConnect = True OrElse Me.Pi6000Controlling.bDisconnect = True Then Return False
            Return Me._pi6000.Connected
        End Get
    End Property
    ''' <summary>
    ''' Likewise False while start or stop is pending, or when the device is not connected.
    ''' </summary>
    Public ReadOnly Property pi6000Running As Boolean
        Get
            If Me.Pi6000Controlling.bStart = True OrElse Me.Pi6000Controlling.bStop = True Then Return False
            If Me._pi6000.Connected = False Then Return False
            Return Me._pi6000.Running
        End Get
    End Property
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class Pi6000ControllingClass
        Public bAbortBGW As Boolean
        Public bDisconnect As Boolean
        Public bConnect As Boolean
        Public bAimingLightEnabled As Boolean
        Public bStart As Boolean
        Public bStop As Boolean
        Public bAcceptPi6000Settings As Boolean
        Public bRefreshComPortList As Boolean
    End Class
    ''' <summary>
    ''' Kp, Ti, Ymax and Address pass straight through to the device object, while Baudrate and
    ''' Portname are kept here because they are needed only for Connect. Because the constructor
    ''' sets them through Accept, SetStateRequired starts as True.
    ''' </summary>
    Public Class Pi6000ParametersClass
        Friend _pi6000 As pi6000
        Public SetStateRequired As Boolean
        Friend _ignore_setStateRequired As Boolean

        Public Sub New(pi6000 As pi6000)
            Me._pi6000 = pi6000
            Me.Portname = "COM1"
            Me.Address = "00"
            Me.Baudrate = 19200
        End Sub

        Public ReadOnly Property pi6000 As pi6000
            Get
                Return Me._pi6000
            End Get
        End Property
        Public Property Kp As Double
            Get
                Return Me._pi6000.Kp
            End Get
            Set(value As Double)
                ' A property passed ByRef is copied in, and VB writes the result back through the
                ' device setter after Accept returns.
                Me.Accept(Me._pi6000.Kp, value)
            End Set
        End Property
        Public Property Ti As Integer
            Get
                Return Me._pi6000.Ti
            End Get
            Set(value As Integer)
                Me.Accept(Me._pi6000.Ti, value)
            End Set
        End Property
        Public Property Ymax As Double
            Get
                Return Me._pi6000.Ymax
            End Get
            Set(value As Double)
                Me.Accept(Me._pi6000.Ymax, value)
            End Set
        End Property
        Public Property Address As String
            Get
                Return Me._pi6000.piAddress
            End Get
            Set(value As String)
                Me.Accept(Me._pi6000.piAddress, value)
            End Set
        End Property
        Dim _baudrate As Integer
        Public Property Baudrate As Integer
            Get
                Return Me._baudrate
            End Get
            Set(value As Integer)
                Me.Accept(Me._baudrate, value)
            End Set
        End Property
        Dim _portname As String
        Public Property Portname As String
            Get
                Return Me._portname
            End Get
            Set(value As String)
                Me.Accept(Me._portname, value)
            End Set
        End Property

        ''' <summary>
        ''' Bypasses Accept, so it never triggers a combobox refresh; it flags
        ''' WantedTemperatureChanged, which DoWork turns into a throttled WriteSettings. Setting the
        ''' same value does nothing.
        ''' </summary>
        Public Property WantedTemperature As Single
            Get
                Return Me.pi6000.TemperatureWanted
            End Get
            Set(value As Single)
                If Me.pi6000.TemperatureWanted = value Then Exit Property
                Me.pi6000.TemperatureWanted = value
                Me.WantedTemperatureChanged = True
            End Set

        End Property
        Private _wantedTemperatureChanged As Boolean
        Public Property WantedTemperatureChanged As Boolean
            Get
                Return Me._wantedTemperatureChanged
            End Get
            Set(value As Boolean)
                Me._wantedTemperatureChanged = value
            End Set
        End Property

        ''' <summary>
        ''' Compares the boxed values with Equals. For example, Baudrate 19200 set to 19200 exits
        ''' early, while 9600 is assigned and marks SetStateRequired. Nothing to Nothing is ignored,
        ''' and a value to Nothing is assigned.
        ''' </summary>
        Public Sub Accept(ByRef obj1 As Object, obj2 As Object)
            If obj1 Is Nothing AndAlso obj2 Is Nothing Then Exit Sub
            If obj1 IsNot Nothing AndAlso obj1.Equals(obj2) Then Exit Sub
            obj1 = obj2
            Me.SetStateRequired = Not Me._ignore_setStateRequired ' _ignore_setStateRequired = False wenn Eventraising -> setStateRequired = True
        End Sub
    End Class
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class MySettingsEventArgs
        Inherits System.EventArgs
        Private _pi6000Param As Pi6000ParametersClass

        Public Sub New(pi6000Param As Pi6000ParametersClass)
            MyBase.New()
            Me._pi6000Param = pi6000Param
        End Sub

        Public ReadOnly Property pi6000Param As Pi6000ParametersClass
            Get
                Return Me._pi6000Param
            End Get
        End Property
    End Class
#End Region

#Region "SetState"
    ''' <summary>
    ''' Must run on the UI thread and is called through Invoke from the worker. It derives
    ''' everything from the request flags and the device state, and leaves the device-settings panel
    ''' as it was while the device is disconnected.
    ''' </summary>
    Public Sub setState()
        If Me.Pi6000Controlling.bConnect = True OrElse Me.Pi6000Controlling.bDisconnect = True Then Me._panel_connection.Enabled = False Else Me._panel_connection.Enabled = True
        ' Manual controls need a connection; a pending start or stop overrides this until the
        ' worker clears it.
        If Me.Pi6000Controlling.bStart = True OrElse Me.Pi6000Controlling.bStop = True Then Me._panel_pi6000manualControlling.Enabled = False Else Me._panel_pi6000manualControlling.Enabled = Me._pi6000.Connected

        If Me.Pi6000Controlling.bAimingLightEnabled = True Then
            Me._button_aimingLight.Enabled = False
        Else
            Me._button_aimingLight.Enabled = True
        End If

        If Me._pi6000.Connected = True Then
            Me._panel_connection_settings.Enabled = False
            Me._button_refresh.Enabled = False

            If Me.pi6000.Running = True Then
                Me._panel_pi6000_settings.Enabled = False
            Else
                Me._panel_pi6000_settings.Enabled = True
            End If
        Else
            Me._panel_connection_settings.Enabled = True
            Me._button_refresh.Enabled = True
        End If

        Me._button_startStop.Text = ""
        If Me._pi6000.Connected = True Then
            Me._button_connection.Text = "Disconnect"
        Else
            Me._button_connection.Text = "Connect"
        End If

        ' The button shows the action it would take: the stop image while running, the start image
        ' otherwise.
        If Me._pi6000.Running = True Then
            Me._button_startStop.Image = Me._image_stop
        Else
            Me._button_startStop.Image = Me._image_start
        End If

        If Me._pi6000.PyroAimingLight = True Then
            Me._button_aimingLight.Image = Me._image_laserOn_16
        Else
            Me._button_aimingLight.Image = Me._image_laserOff_16
        End If


        RaiseEvent _SetState(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Any SelectedIndexChanged these refreshes raise goes to eventHanding, which ignores it while
    ''' ComPort.bEventRaised is True unless _force2Change is set.
    ''' </summary>
    Public Sub setState_connection_ComBoxs()
        SdkLogger.Log(SdkLogTask.adc600Test, "ComBox's für Connection aktualisiert.")

        Me._combox_Address.Refresh(Me.pi6000Parameters.Address)
        Me._combox_Baudrate.Refresh(Me.pi6000Parameters.Baudrate)
        Me._combox_Portname.Refresh(Me.pi6000Parameters.Portname)

    End Sub
    Public Sub setState_pi6000_InputText()
        SdkLogger.Log(SdkLogTask.adc600Test, "InputText's aktualisiert.")

        ' Cancel drops any uncommitted edits so the device values below are not overwritten by
        ' them.
        Me._inputTextBox_Kp.Cancel() : Me._inputTextBox_Ti.Cancel() : Me._inputTextBox_Ymax.Cancel()

        Me._inputTextBox_Kp.Value = Me.pi6000Parameters.Kp
        Me._inputTextBox_Ti.Value = Me.pi6000Parameters.Ti
        Me._inputTextBox_Ymax.Value = Me.pi6000Parameters.Ymax
    End Sub
    Public Sub setState_pi6000_clearInputBoxs()
        SdkLogger.Log(SdkLogTask.adc600Test, "InputText's Cleared.")

        Me._inputTextBox_Kp.Cancel() : Me._inputTextBox_Ti.Cancel() : Me._inputTextBox_Ymax.Cancel()

        ' Zeroing marks the boxes as holding no device values after a disconnect or close.
        Me._inputTextBox_Kp.Value = 0
        Me._inputTextBox_Ti.Value = 0
        Me._inputTextBox_Ymax.Value = 0
    End Sub
    ''' <summary>
    ''' Called at most once per second from the polling branch on the UI thread.
    ''' </summary>
    Public Sub setState_wanted_actual_ycur()
    End Sub
    Public Sub setState__WAIT()
        SdkLogger.Log(SdkLogTask.adc600Test, "WAIT... Pyrometer noch in Aufwärmungsphase.")
    End Sub

#End Region

End Class
End Namespace
