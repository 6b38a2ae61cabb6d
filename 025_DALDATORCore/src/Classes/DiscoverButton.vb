' A Windows Forms button that starts device discovery through its assigned device manager, or
' cancels it when a discovery run is already in progress. Assigning DeviceManager copies that
' manager's discovery progress and measurement objects into WithEvents fields. Their Begin,
' Completed, MeasurementStarted and MeasurementStopped events, the button's own Click and
' TextChanged, and the property setter all end in setState. setState alone decides Enabled, the
' caption and the error icon. It first moves itself onto the manager's invokable form thread when
' that form requires invoking.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
Public Class DiscoverButton
    Inherits System.Windows.Forms.Button

    ''' <summary>
    ''' Backing field for DeviceManager; the two WithEvents fields below are reassigned from it in
    ''' the setter, so their handlers follow whichever manager is current.
    ''' </summary>
    Friend WithEvents _deviceManager As IDeviceManager
    Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress
    Friend WithEvents _measurement As IPointStreamMeasurement

    Public Event _RunDeviceDiscover(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        setState()
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Image = Global.DALDATOR.Core.My.Resources.discover_x32
        Me.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    End Sub
    ''' <summary>
    ''' Any outside change to Text is overwritten by setState, which detaches this handler while it
    ''' writes the caption so the call does not recurse.
    ''' </summary>
    Private Sub DiscoverButton_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        setState()
    End Sub
 
    Private Sub DiscoverButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Try
            ' With no manager assigned this line throws; the Catch logs it and Finally still runs
            ' setState, which then disables the button.
            If Me.DeviceManager.DiscoverAsyncProgress.Running Then
                CancelDiscover()
            Else
                Discover()
            End If
        Catch ex As System.Exception
            SdkLogger.LogError(ex)
        Finally
            Me.setState()
        End Try
        Return
    End Sub
    ''' <summary>
    ''' These handlers only refresh state; any needed thread switch is done inside setState.
    ''' </summary>
    Private Sub _discover_Begin(ByVal sender As Object, ByVal e As DiscoverBeginEventArgs) Handles _discoverAsyncProgress.Begin
        Me.setState()
    End Sub
    Private Sub _discover_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
        Me.setState()
    End Sub
    Private Sub _measurement_MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStarted
        Me.setState()
    End Sub
    Private Sub _measurement_MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStopped
        Me.setState()
    End Sub
    Public Sub Discover()
        ' Discover and CancelDiscover share the same preconditions that setState uses to disable
        ' the button.
        If DeviceManager Is Nothing Then Throw New ExNullParamException("DeviceManager")
        If DeviceManager.DiscoverAsyncProgress Is Nothing Then Throw New ExNullParamException("DeviceManager.DiscoverAsyncProgress")
        DeviceManager.Discover()
    End Sub
    Public Sub CancelDiscover()
        If DeviceManager Is Nothing Then Throw New ExNullParamException("DeviceManager")
        If DeviceManager.DiscoverAsyncProgress Is Nothing Then Throw New ExNullParamException("DeviceManager.DiscoverAsyncProgress")
        DeviceManager.DiscoverAsyncProgress.Cancel()
    End Sub
    Friend Sub setState()
        If Not Me.DeviceManager Is Nothing Then
            If Not Me.DeviceManager.InvokableForm Is Nothing Then
                If Me.DeviceManager.InvokableForm.InvokeRequired Then
                    ' Invoke runs setState synchronously on the form's thread, and Return stops
                    ' this call so the control is not touched from the calling thread.
                    Me.DeviceManager.InvokableForm.Invoke(New System.Threading.ThreadStart(AddressOf setState))
                    Return
                End If
            End If
        End If
        Try
            ' Detached because MyBase.Text is written below; the Finally re-attaches it even if an
            ' exception occurs.
            RemoveHandler TextChanged, AddressOf DiscoverButton_TextChanged
            ErrorProvider1.SetIconPadding(Me, -20)
            If DeviceManager Is Nothing Then
                Me.Enabled = False
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
            ElseIf DeviceManager.DiscoverAsyncProgress Is Nothing Then
                Me.Enabled = False
                ErrorProvider1.SetError(Me, "<DeviceManager.DiscoverAsyncProgress=null>")
            Else
                Try
                    ErrorProvider1.Clear()
                Catch ex As System.Exception
                End Try
                ' The button is enabled only while no cancellation is pending and no measurement
                ' runs; for example, Running True, CancellationPending False and MeasuringRunning
                ' False give an enabled button captioned "Cancel".
                Me.Enabled = Not DeviceManager.DiscoverAsyncProgress.CancellationPending AndAlso Not DeviceManager.Measurement.MeasuringRunning
                ' A pending cancellation keeps the caption "Cancel" while the line above leaves
                ' the button disabled.
                If DeviceManager.DiscoverAsyncProgress.CancellationPending OrElse DeviceManager.DiscoverAsyncProgress.Running Then
                    MyBase.Text = "Cancel"
                Else
                    MyBase.Text = "Discover"
                End If
            End If
        Finally
            AddHandler TextChanged, AddressOf DiscoverButton_TextChanged
        End Try
    End Sub

#Region "properties"
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced), _
        ComponentModel.Browsable(False), _
        ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DeviceManager() As IDeviceManager
        Set(ByVal value As IDeviceManager)
            ' Assigning the same instance again is ignored, so handlers and state are not rebuilt.
            If _deviceManager Is value Then Return
            _deviceManager = value
            If DeviceManager Is Nothing Then
                ' Setting the WithEvents fields to Nothing detaches their handlers from the
                ' previous manager's objects.
                _discoverAsyncProgress = Nothing
                _measurement = Nothing
            Else
                _discoverAsyncProgress = DeviceManager.DiscoverAsyncProgress
                _measurement = DeviceManager.Measurement
            End If
            setState()
        End Set
        Get
            Return _deviceManager
        End Get
    End Property
    ''' <summary>
    ''' Returns False rather than throwing when either the manager or its progress object is
    ''' missing.
    ''' </summary>
    Public ReadOnly Property DiscoverRunning() As Boolean
        Get
            If Me.DeviceManager Is Nothing Then Return False
            If Me.DeviceManager.DiscoverAsyncProgress Is Nothing Then Return False
            Return Me.DeviceManager.DiscoverAsyncProgress.Running
        End Get
    End Property
#End Region

End Class
End Namespace
