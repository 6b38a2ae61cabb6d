' Hosts a discover button, a device tree and an add button, and hands all three the same device
' manager. Assigning DeviceManager runs setState, which passes the manager to the child controls
' and subscribes to the manager's discovery progress object. That object's Begin and Completed
' events show and hide a marquee progress bar and are raised again as this control's own events.
' Tree view selection events are forwarded unchanged with this control as sender. UI updates are
' moved onto the manager's InvokableForm thread when a call arrives from another thread.
Imports DALDATOR.Core.MODULEs.Debug
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
''' <summary>
''' Discover button.
''' </summary>
''' <remarks>
''' Loads the <see cref="DeviceManagerComponent">Device manager</see> and starts the device discovery.
''' </remarks>
Public Class DiscoverControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager
    ''' <summary>
    ''' Because the field is WithEvents, setState reassigning it moves the Begin and Completed
    ''' handlers to the new object, and setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents _discoverAsyncProgress As New DiscoverAsyncProgress

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        DiscoverButton1.Text = ""


        ' No manager is assigned yet at this point, so the error provider shows the null-manager
        ' marker until DeviceManager is set.
        setState()

    End Sub
    Public Event _DiscoverBegin(ByVal sender As Object, ByVal e As EventArgs.DiscoverBeginEventArgs)
    Public Event _DiscoverCompleted(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub _discoverAsyncProgress_Begin(ByVal sender As Object, ByVal e As EventArgs.DiscoverBeginEventArgs) Handles _discoverAsyncProgress.Begin
        handle__discoverAsyncProgress_Begin(e)
    End Sub

    Private Sub _discoverAsyncProgress_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
        handle__discoverAsyncProgress_Completed(e)
    End Sub

    Public Event _LoadParameterRequired(ByVal sender As Object, ByVal e As EventArgs.LoadParameterRequiredEventArgs)
    Public Event _DeviceDeselected(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub DiscoverTreeView1__DeviceDeselected(ByVal sender As Object, ByVal e As System.EventArgs)   Handles DiscoverTreeView1._DeviceDeselected
        RaiseEvent _DeviceDeselected(Me, e)
    End Sub
    Private Sub DiscoverTreeView1__LoadParameterRequired(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LoadParameterRequiredEventArgs) Handles DiscoverTreeView1._LoadParameterRequired
        RaiseEvent _LoadParameterRequired(Me, e)
    End Sub
    Friend Sub handle__discoverAsyncProgress_Begin(ByVal e As EventArgs.DiscoverBeginEventArgs)
        ' On a worker thread the method calls itself again through Invoke, which blocks until the
        ' UI thread has run it. There InvokeRequired is false, so the Else branch runs.
        If Not Me.DeviceManager Is Nothing AndAlso Not Me.DeviceManager.InvokableForm Is Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New Threading.WaitCallback(AddressOf handle__discoverAsyncProgress_Begin), e)
        Else
            ' Exceptions from the progress bar or from _DiscoverBegin subscribers are logged here
            ' and do not reach the discovery thread.
            Try
                Me.ProgressBar1.Style = ProgressBarStyle.Marquee
                Me.ProgressBar1.MarqueeAnimationSpeed = 30
                Me.ProgressBar1.Visible = True
                RaiseEvent _DiscoverBegin(Me, e)
            Catch ex As Exception
                DALDATOR.Core.SdkLogger.LogError(ex)
            End Try
        End If
    End Sub
    Friend Sub handle__discoverAsyncProgress_Completed(ByVal e As System.EventArgs)
        ' Marshals to the UI thread the same way as the Begin handler, so the progress bar is only
        ' hidden on that thread.
        If Not Me.DeviceManager Is Nothing AndAlso Not Me.DeviceManager.InvokableForm Is Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New Threading.WaitCallback(AddressOf handle__discoverAsyncProgress_Completed), e)
        Else
            Try
                Me.ProgressBar1.Visible = False
                RaiseEvent _DiscoverCompleted(Me, e)
            Catch ex As Exception
                DALDATOR.Core.SdkLogger.LogError(ex)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' discovers the devices
    ''' </summary>
    ''' <remarks></remarks>
    Sub Discover()
        DiscoverButton1.Discover()
    End Sub

    Sub CancelDiscover()
        DiscoverButton1.CancelDiscover()
    End Sub


    Friend Sub setState()
        ' Uses a ThreadStart delegate because setState takes no arguments.
        If Not Me.DeviceManager Is Nothing AndAlso Not Me.DeviceManager.InvokableForm Is Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New Threading.ThreadStart(AddressOf setState))
        Else
            ' A negative padding of -20 draws the error icon inside the control's bottom-right
            ' corner rather than beside it.
            ErrorProvider1.SetIconPadding(Me, -20)
            ErrorProvider1.SetIconAlignment(Me, ErrorIconAlignment.BottomRight)
            If Me.DeviceManager Is Nothing Then
                ' With no manager there is no progress source, so no Begin or Completed events
                ' reach this control.
                _discoverAsyncProgress = Nothing
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
            Else
                ' The manager's progress object must be a DiscoverAsyncProgress, or this CType
                ' fails.
                _discoverAsyncProgress = CType(Me.DeviceManager.DiscoverAsyncProgress, DiscoverAsyncProgress)
                Try
                    ErrorProvider1.Clear()
                Catch ex As Exception
                End Try
            End If

            'Load the devicemanager into the devicetree
            If DeviceAddButton1 Is Nothing Then Exit Sub
            ' Each child control gets the same instance, including Nothing when the manager is
            ' cleared.
            DeviceAddButton1.DeviceManager = Me.DeviceManager
            DiscoverButton1.DeviceManager = Me.DeviceManager
            DiscoverTreeView1.DeviceManager = Me.DeviceManager


        End If
    End Sub

    ''' <summary>
    ''' Hidden from designer serialization and the property grid, so the manager has to be assigned
    ''' in code at runtime.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Property DeviceManager() As DALDATOR.Core.INTERFACEs.IDeviceManager
        Get
            DeviceManager = _deviceManager
        End Get
        Set(ByVal value As DALDATOR.Core.INTERFACEs.IDeviceManager)
            ' Assigning the instance already held does nothing. Only a different instance, or
            ' Nothing, reruns setState.
            If _deviceManager Is value Then
                Return
            Else
                _deviceManager = value
                setState()
            End If
        End Set
    End Property

    Public ReadOnly Property DiscoverRunning() As Boolean
        Get
            Return DiscoverButton1.DiscoverRunning
        End Get
    End Property

    Public ReadOnly Property SelectedDevice() As INTERFACEs.IDevice
        Get
            Return DiscoverTreeView1.SelectedDevice
        End Get
    End Property

    Public ReadOnly Property SelectedParam() As INTERFACEs.IPARAM
        Get
            Return DiscoverTreeView1.SelectedParam
        End Get
    End Property

    ''' <summary>
    ''' This is the sensor number stored with the selected tree node, as reported by the tree view.
    ''' </summary>
    Public ReadOnly Property Sensornumber() As Integer
        Get
            Return DiscoverTreeView1.SelectedSensornumber
        End Get
    End Property
End Class
End Namespace
