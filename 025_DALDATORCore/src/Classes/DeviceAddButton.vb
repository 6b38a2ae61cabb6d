' Provides a hand-cursor button with an add icon that opens DeviceAddDialog for the assigned
' device manager, and keeps itself disabled while discovery or a measurement is running. Assigning
' DeviceManager points the WithEvents fields at that manager's discovery progress and measurement
' objects. Their start and stop events, the click handler and the constructor all funnel into
' setState. setState re-runs itself on the manager's invokable form when called off the UI thread,
' so events raised on worker threads update Enabled from the right thread.
Imports System.ComponentModel
Imports System.Threading
Imports System.Threading.Thread
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    Public Class DeviceAddButton

#Region "constructor/destructor"
        Public Sub New()
            InitializeComponent()
            Image = Global.DALDATOR.Core.My.Resources.add_x16
            ImageAlign = ContentAlignment.MiddleCenter
            Cursor = Cursors.Hand
            ' Runs before any manager is assigned, so a new button starts disabled and shows the
            ' "<DeviceManager=null>" error marker.
            setState()
        End Sub
#End Region
#Region "private"


        Private Sub DeviceAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
            Try
                ' The dialog is modal and is disposed when it returns; it is handed this button's
                ' manager to work against.
                Using x As New DeviceAddDialog
                    x.DeviceManager = DeviceManager
                    x.ShowDialog()
                End Using
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                ' Runs whether the dialog closed normally or threw, so Enabled reflects any
                ' discovery or measurement state that changed while the dialog was open.
                setState()
            End Try
        End Sub
#End Region

#Region "Discover Async"
        ''' <summary>
        ''' Only the DeviceManager setter reassigns these WithEvents fields. Each reassignment
        ''' detaches the handlers below from the old object and attaches them to the new one.
        ''' </summary>
        Friend WithEvents _deviceManager As IDeviceManager
        Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress
#End Region
#Region "Discover Async Progress event handling"

        Private Sub _discoverAsyncProgress_Begin(ByVal sender As Object, ByVal e As EventArgs.DiscoverBeginEventArgs) Handles _discoverAsyncProgress.Begin
            setState()
        End Sub

        Private Sub _discoverAsyncProgress_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
            setState()
        End Sub

#End Region

#Region "Measurement event handling"
        Friend WithEvents _measurement As IPointStreamMeasurement

        Private Sub _measurement_MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStarted
            setState()
        End Sub

        Private Sub _measurement_MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStopped
            setState()
        End Sub
#End Region
#Region "friend"


        Friend Sub setState()

            ' Events may arrive on worker threads. This call re-enters setState synchronously on
            ' the form's thread and returns, so the checks below run on the UI thread whenever a
            ' form is available.
            If Not DeviceManager Is Nothing AndAlso Not DeviceManager.InvokableForm Is Nothing AndAlso DeviceManager.InvokableForm.InvokeRequired Then
                DeviceManager.InvokableForm.Invoke(New ThreadStart(AddressOf setState))
                Exit Sub
            End If

            ' A negative padding draws the error icon over the button rather than beside it.
            ErrorProvider1.SetIconPadding(Me, -20)

            If DeviceManager Is Nothing Then
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
                Enabled = False : Exit Sub
            End If
            If DeviceManager.DiscoverAsyncProgress Is Nothing Then
                ErrorProvider1.SetError(Me, "<DeviceManager.DiscoverAsyncProgress=null>")
                Enabled = False
                Exit Sub
            End If

            ' The button is enabled only when neither discovery nor measurement is running. For
            ' example, Running=False with MeasuringRunning=True gives Enabled=False.
            Enabled = Not (DeviceManager.DiscoverAsyncProgress.Running = True OrElse DeviceManager.Measurement.MeasuringRunning = True)
            Try
                ' Removes any earlier null-marker error once a usable manager is present; any
                ' exception from Clear is ignored.
                ErrorProvider1.Clear()
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "setter"

        <System.ComponentModel.Browsable(False), _
         System.ComponentModel.EditorBrowsable(EditorBrowsableState.Advanced), _
         DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Property DeviceManager As IDeviceManager
            Get
                Return _deviceManager
            End Get
            Set(ByVal value As IDeviceManager)
                ' Assigning the same instance again is a no-op, so handlers are not rewired and
                ' state is not refreshed twice.
                If _deviceManager Is value Then Exit Property
                _deviceManager = value

                If DeviceManager Is Nothing Then
                    _discoverAsyncProgress = Nothing
                    _measurement = Nothing
                Else
                    ' The subscriptions capture the manager's objects at assignment time. If the
                    ' manager later swaps its Measurement, these fields keep the old object until
                    ' DeviceManager is set again.
                    _discoverAsyncProgress = DeviceManager.DiscoverAsyncProgress
                    _measurement = DeviceManager.Measurement
                End If

                setState()
            End Set
        End Property

#End Region


    End Class

End Namespace
