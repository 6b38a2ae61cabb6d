' Builds a panel of parameter editing masks for the current device and sensor, and can then read
' each parameter's value from the device. The LoadParameters overloads all go through AddMasks.
' AddMasks raises a cancelable begin event, rebuilds the masks, and opens the device port only
' when it is closed. It then loads each parameter that needs it, updates the progress bar, and
' raises progress and completion events. If a measurement is running, the load first asks it to
' pause and returns. The MeasurementPaused handler then reruns the load on the UI thread, and the
' completion handler restarts the measurement.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Structures
Imports System.Threading

Namespace Classes
Partial Public Class ParamPanel
    Implements DALDATOR.Core.INTERFACEs.IParamPanel
    ''' <summary>
    ''' LoadParametersBegin can cancel a load before any mask is touched; LoadParametersProgress
    ''' fires once per element of the loaded collection; LoadParametersCompleted fires from the
    ''' Finally of the loading pass, so it also fires when a load throws.
    ''' </summary>
    Public Event LoadParametersBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParametersBegin
    Public Event LoadParametersProgress(ByVal sender As Object, ByVal e As System.EventArgs) Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParametersProgress
    Public Event LoadParametersCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParametersCompleted

    Public WithEvents _device As DALDATOR.Core.INTERFACEs.IDevice

    ''' <summary>
    ''' Set while AddMasks runs; LoadRunning exposes it and setState uses it to disable the load
    ''' button.
    ''' </summary>
    Friend _loadingParameterRunning As Boolean
    ''' <summary>
    ''' Starts empty, so the device's own ParamList is used until a caller assigns a non-empty
    ''' collection.
    ''' </summary>
    Dim _specialParamArrayToLoad As New ParamCollection
    Public Sub New(ByVal newDevice As DALDATOR.Core.INTERFACEs.IDevice)
        MyBase.New()
        InitializeComponent()

        ' Moved off screen so focus can be taken away from the masks without a visible button.
        Me.Button_focus.Location = New System.Drawing.Point(-1000, -1000)
        Me.Button_load.Image = Global.DALDATOR.Core.My.Resources.refresh_x32
        Me.Button_load.Text = ""
        Me.ProgressBar1.Visible = False
        Me.ProgressBar1.Dock = DockStyle.Fill
        Me.ProgressBar1.Parent = Me.PictureBox_progressbar
        _device = newDevice
        ' Toggling either option checkbox rebuilds and reloads through the same path as the load
        ' button.
        AddHandler Me.CheckBox_bLoad.CheckedChanged, AddressOf Button_load_Click
        AddHandler Me.CheckBox_bShowOnlySupported.CheckedChanged, AddressOf Button_load_Click
    End Sub

    Private Sub _device_ParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs) Handles _device.ParamUploaded
        ' Marshals onto the device's form thread before moving focus to the off-screen button.
        Me.Device.InvokableForm.Invoke(Sub() Me.Button_focus.Focus())
    End Sub
    Private Sub _device_ParamLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs) Handles _device.ParamLoaded
    End Sub

    Private Sub Button_load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_load.Click
        Try
            LoadParameters()
        Catch ex As Exception
            ' Errors from a user-started load are logged instead of propagating out of the UI
            ' event.
            DALDATOR.Core.SdkLogger.LogError(ex)
        End Try
    End Sub


    Public Sub CloseParameters() Implements DALDATOR.Core.INTERFACEs.IParamPanel.CloseParameters
        ' Iterates over an array copy because the loop removes controls from the collection being
        ' enumerated.
        For Each o As Control In Me.Panel_parameter.Controls.Cast(Of Control)().ToArray()
            With o
                ' Clearing the wrapper panel first detaches the parameter's mask, so disposing the
                ' wrapper does not dispose a mask that addParam will reuse.
                .Controls.Clear()
                Me.Controls.Remove(o)
                .Dispose()
            End With
        Next
    End Sub

    Public Function LoadParameters() As PortResponse Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParameters
        Return LoadParameters(Me.Device.SelectedSensornumber)
    End Function
    ''' <summary>
    ''' Without explicit values, the sensor defaults to Device.SelectedSensornumber, the load and
    ''' filter flags come from the two checkboxes, and stopping on the first failure is off.
    ''' </summary>
    Public Function LoadParameters(ByVal nSensor As Integer) As PortResponse Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParameters
        Return AddMasks(nSensor, Me.CheckBox_bLoad.Checked, Me.CheckBox_bShowOnlySupported.Checked, False)
    End Function
    Public Function LoadParameters(ByVal bExitOnParamLoadFailed As Boolean) As PortResponse Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParameters
        Return LoadParameters(Me.Device.SelectedSensornumber, bExitOnParamLoadFailed)
    End Function
    Public Function LoadParameters(ByVal nSensor As Integer, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse Implements DALDATOR.Core.INTERFACEs.IParamPanel.LoadParameters
        Return AddMasks(nSensor, Me.CheckBox_bLoad.Checked, Me.CheckBox_bShowOnlySupported.Checked, bExitOnParamLoadFailed)
    End Function

    Friend Function AddMasks(ByVal nSensor As Integer, ByVal bLoadParam As Boolean, ByVal bShowOnlySupported As Boolean, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse
        Static lastParamList As ParamCollection
        Static lastSensornumber As Integer
        ' Returned unchanged when values are not loaded, or when no parameter was loaded, for
        ' example an empty collection.
        Dim ret As New PortResponse("Reason is unknown", PortRequestResult.FAILED)

        Me.Device.Sensornumber = nSensor
        Me.Device.SelectedSensornumber = nSensor

        PictureBox_deviceImage.BackgroundImage = Me.Device.DeviceImage

        Dim pAr As ParamCollection
        ' The special collection replaces the device's list only when it has at least one entry.
        Dim bUseSpecialParamToLoad As Boolean = SpecialParamToLoad IsNot Nothing AndAlso SpecialParamToLoad.Count > 0
        If bUseSpecialParamToLoad Then
            pAr = SpecialParamToLoad
        Else
            pAr = Me.Device.ParamList
        End If
        _loadingParameterRunning = True
        setState()
        Dim e As New System.ComponentModel.CancelEventArgs
        RaiseEvent LoadParametersBegin(Me, e)
        ' A canceled begin event restores the button state and returns before the progress bar or
        ' masks change.
        If e.Cancel Then
            _loadingParameterRunning = False
            setState()
            Return New PortResponse("Cancel", PortRequestResult.FAILED)
        End If
        Me.PictureBox_progressbar.Enabled = False
        ' The maximum is the full count because the loop below increments once per element,
        ' including skipped ones.
        Me.ProgressBar1.Maximum = pAr.Count
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Visible = True
        Application.DoEvents()
        If 0 = 1 AndAlso pAr Is lastParamList AndAlso lastSensornumber = nSensor Then
            For Each p In pAr
                If bShowOnlySupported AndAlso Not p.ParamSupported Then Continue For
                p.LoadRequired = True
            Next
        Else
            lastParamList = pAr
            lastSensornumber = nSensor
            CloseParameters()

            ' Opens the port only if it was closed, and the Finally closes only a port opened
            ' here, so a caller's open port stays open.
            Dim b As Boolean = Not Me.Device.PORT.IsOpen
            If b Then Me.Device.PORT.Open()
            Try
                Dim pr As PortResponse = Me.Device.ToDaldatorDevice.DeviceFirmwareVersion.LoadParam
            Catch
                ' On a firmware-version load failure, the UI is restored and the exception is
                ' rethrown to the caller.
                Me.PictureBox_progressbar.Enabled = True
                Me.ProgressBar1.Visible = False
                _loadingParameterRunning = False
                setState()
                Throw
            Finally
                If b Then Me.Device.PORT.Close()
            End Try

            ' Skips unsupported parameters when filtering and skips measurable ones; every other
            ' parameter is marked for loading and gets a mask.
            For Each p In pAr
                If bShowOnlySupported AndAlso Not p.ParamSupported Then Continue For
                If p.ParamValueIsMeasurable Then Continue For
                p.LoadRequired = True
                addParam(p, nSensor)
            Next
        End If

        Application.DoEvents()
        If bLoadParam Then
            ' When a pause is requested, nothing is loaded now; the MeasurementPaused handler
            ' reruns LoadParameters, and that rerun proceeds because the measurement is then
            ' paused.
            If TryPauseMeasurement() Then
                Return New PortResponse("Measurement running", PortRequestResult.FAILED)
            End If

            Dim b As Boolean = Not Me.Device.PORT.IsOpen
            Try
                If b Then Me.Device.PORT.Open()

                For Each p In pAr
                    If Not (bShowOnlySupported AndAlso Not p.ParamSupported) AndAlso p.LoadRequired Then
                        ' Without bExitOnParamLoadFailed, ret keeps only the last result. For
                        ' example, if three parameters give failed, failed and success, the call
                        ' returns success.
                        ret = loadParam(p, nSensor)
                        If ret.Result = PortRequestResult.FAILED Then
                            If bExitOnParamLoadFailed Then Exit For
                        End If
                    End If

                    RaiseEvent LoadParametersProgress(Me, System.EventArgs.Empty)
                    Me.ProgressBar1.Value += 1
                    Application.DoEvents()
                Next
                Me.ProgressBar1.Visible = False
                Application.DoEvents()
                Return ret

            Finally
                If b Then Me.Device.PORT.Close()
                Me.PictureBox_progressbar.Enabled = True
                _loadingParameterRunning = False
                setState()
                If Not e.Cancel Then
                    For Each p In Me.Device.ParamList
                        If TypeOf p Is Param Then
                            CType(p, Param).RaisMaskSetSateRequired()
                        End If
                    Next
                    RaiseEvent LoadParametersCompleted(Me, System.EventArgs.Empty)
                End If
            End Try
        Else
            ' When loading is not requested, only the masks are rebuilt, and the default failed
            ' response is returned.
            Me.PictureBox_progressbar.Enabled = True
            Me.ProgressBar1.Visible = False
            _loadingParameterRunning = False
            setState()
            Return ret
        End If
    End Function

    Private Sub addParam(ByVal param As IPARAM, ByVal nSensor As Integer)
        param.Sensornumber = nSensor
        param.SelectedSensornumber = nSensor
        param.ParamMask.Location = New Point(0, 0)
        ' A zero-width wrapper is enough because Dock Top stretches it to the panel width; its
        ' height matches the mask.
        Dim pn As New Panel
        pn.Size = New Size(0, param.ParamMask.Size.Height + 0)
        pn.Dock = DockStyle.Top
        pn.BackColor = Me.BackColor
        pn.Controls.Add(param.ParamMask)
        Me.Panel_parameter.Controls.Add(pn)
        ' Putting each new wrapper at index 0 makes it dock after the earlier ones, so masks
        ' appear top to bottom in collection order.
        Me.Panel_parameter.Controls.SetChildIndex(pn, 0)
    End Sub
    Private Function loadParam(ByVal param As IPARAM, ByVal nSensor As Integer) As PortResponse
        param.Sensornumber = nSensor
        If param.ParamSupported Then
            Return param.LoadParam
        End If
        ' Unsupported parameters produce a failed response carrying the NotSupportedException
        ' default message instead of a device read.
        Dim pr As New PortResponse((New NotSupportedException).Message, PortRequestResult.FAILED)
        Return pr
    End Function
    Public Sub ShowParameters()
        ' Walks backward so the first parameter ends up at the highest index, which docks first
        ' and sits at the top; masks are added directly, without wrapper panels.
        For i = Me.Device.ParamList.Count - 1 To 0 Step -1

            Dim param As IPARAM = Me.Device.ParamList.Item(i)
            param.ParamMask.Dock = DockStyle.Top
            If Not param.ParamSupported Then Continue For
            Me.Panel_parameter.Controls.Add(param.ParamMask)
        Next
    End Sub
    Friend Sub setState()
        ' Calls from other threads re-enter this method on the device form's thread and return.
        If Me.Device IsNot Nothing AndAlso Me.Device.InvokableForm IsNot Nothing AndAlso Me.Device.InvokableForm.InvokeRequired Then
            Me.Device.InvokableForm.Invoke(Sub() setState())
            Return
        End If
        Try
            Me.Button_load.Enabled = Not LoadRunning
        Catch ex As Exception
            SdkLogger.LogError(ex)
        End Try
    End Sub
    Public Property Device() As INTERFACEs.IDevice Implements INTERFACEs.IParamPanel.Device
        Get
            Return _device
        End Get
        Set(ByVal value As INTERFACEs.IDevice)
            _device = value
        End Set
    End Property

    Public ReadOnly Property LoadRequired() As Boolean Implements INTERFACEs.IParamPanel.LoadRequired
        Get
            ' True if any parameter in either the device list or the special collection still
            ' needs loading.
            If _device IsNot Nothing AndAlso _device.ParamList IsNot Nothing Then
                For Each p In _device.ParamList
                    If p.LoadRequired Then Return True
                Next
            End If
            If SpecialParamToLoad IsNot Nothing Then
                For Each p In SpecialParamToLoad
                    If p.LoadRequired Then Return True
                Next
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property LoadRunning() As Boolean Implements INTERFACEs.IParamPanel.LoadRunning
        Get
            Return _loadingParameterRunning
        End Get
    End Property
    Public ReadOnly Property ToControl() As System.Windows.Forms.Control Implements INTERFACEs.IParamPanel.ToControl
        Get
            Return Me
        End Get
    End Property

    Public Property SpecialParamToLoad() As ParamCollection Implements IParamPanel.SpecialParamToLoad
        Get
            Return _specialParamArrayToLoad
        End Get
        Set(ByVal value As ParamCollection)
            _specialParamArrayToLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Non-Nothing means this panel requested a pause, and a reload followed by a restart is
    ''' pending.
    ''' </summary>
    Friend WithEvents _measurement As INTERFACEs.IPointStreamMeasurement
    Public Function TryPauseMeasurement() As Boolean
        If Me.Device Is Nothing Then Return False
        If Me.Device.Measurement Is Nothing Then Return False
        If Me.Device.Measurement.MeasuringPaused Then Return False
        ' A pause is already pending, so true is returned without pausing again.
        If _measurement IsNot Nothing Then Return True
        _measurement = Me.Device.Measurement
        _measurement.MeasuringPause()
        Return True
    End Function

    Private Sub _measurement_MeasurementPaused(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementPaused
        If _measurement Is Nothing Then Return
        ' Queued to the thread pool, which then Invokes the reload on the panel's thread instead
        ' of running it inside the measurement's event call.
        ThreadPool.QueueUserWorkItem(AddressOf invokethread)
    End Sub
    Private Sub invokethread()
        Me.Invoke(Sub() Me.LoadParameters())
    End Sub
    Private Sub ParamPanel_LoadParametersCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadParametersCompleted
        ' Restarts only a measurement this panel paused, and clears the reference so later loads
        ' can pause again.
        If _measurement IsNot Nothing Then
            If Me._measurement.MeasuringPaused Then
                Me._measurement.MeasuringStart()
                Me._measurement = Nothing
            End If
        End If

    End Sub
End Class
End Namespace
