' Shows live measurement data for whatever device manager is assigned, and uses an error icon to
' flag when no manager or discovery progress is available. Assigning DeviceManager copies its
' Measurement and DiscoverAsyncProgress into WithEvents fields, so the Handles clauses below
' follow the new objects. Each measurement event is forwarded to a handle__ method, which
' re-invokes itself on the manager's invokableForm thread when called from another thread.
' setState refreshes ErrorProvider1 at construction, on every manager change and when discovery
' completes.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Cette classe représente un contrôle capable de présenter des données de mesure en direct.
''' Un appareil doit être affecté à la propriété DeviceManager avant de penser pouvoir utiliser cette classe pour afficher
''' des données de mesure en direct
''' </summary>
Public Class DigitalDisplayControl

    ''' <summary>
    ''' setState runs after InitializeComponent because it needs ErrorProvider1; with no manager
    ''' yet, it shows "&lt;DeviceManager=null&gt;".
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        setState()
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing detaches every Handles subscription, so manager
    ''' objects that outlive this control stop calling into it.
    ''' </summary>
    Private Sub MeasurementControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        _deviceManager = Nothing
        _measurement = Nothing
        _discoverAsyncProgress = Nothing
    End Sub

#Region "Windows events"

#Region "DeviceManager events"

    Friend WithEvents _deviceManager As IDeviceManager
#End Region

#Region "AvgMeasurement events"
    ''' <summary>
    ''' Captured only when a different DeviceManager is assigned, so a Measurement the manager swaps
    ''' in later is not followed until the property is set again.
    ''' </summary>
    Friend WithEvents _measurement As IPointStreamMeasurement
    Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress

    ''' <summary>
    ''' When discovery finishes, the error icon is re-evaluated.
    ''' </summary>
    Private Sub _discoverAsyncProgress_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
        setState()
    End Sub

    ''' <summary>
    ''' Each event is forwarded so that thread marshaling lives in one handle__ method per event.
    ''' </summary>
    Private Sub _measurement_MeasureAvailable(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.MeasureAvailableEventArgs) Handles _measurement.MeasureAvailable
        handle__measurement_MeasureAvailable(e)
    End Sub

    Private Sub _measurement_MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStarted
        handle__measurement_MeasurementStarted(e)
    End Sub

    Private Sub _measurement_MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStopped
        handle__measurement_MeasurementStopped(e)
    End Sub

    Private Sub _measurement_MeasurementPaused(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementPaused
        handle__measurement_MeasurementPaused(e)
    End Sub

    Private Sub _measurement_SampleCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.SampleCountChanged
        handle__measurement_SampleCountChanged(e)
    End Sub

    Private Sub _measurement_PortClosed(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PortEventArgs) Handles _measurement.PortClosed
        'do nothing
    End Sub

    Private Sub _measurement_PortOpened(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PortEventArgs) Handles _measurement.PortOpened
        'do nothing
    End Sub


#End Region
#End Region

#Region "msgHandlers"
    ''' <summary>
    ''' Off the UI thread, this method re-invokes itself on invokableForm and passes e through the
    ''' WaitCallback's single Object argument; Invoke waits until the UI thread has run it.
    ''' </summary>
    Friend Sub handle__measurement_MeasurementStarted(ByVal e As System.EventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.invokableForm IsNot Nothing AndAlso Me.DeviceManager.invokableForm.InvokeRequired Then
            Me.DeviceManager.invokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__measurement_MeasurementStarted), e)
        Else
            Try
            Catch ex As Exception
                SdkLogger.LogError(ex)
            End Try
        End If
    End Sub

    Friend Sub handle__measurement_MeasurementStopped(ByVal e As System.EventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.invokableForm IsNot Nothing AndAlso Me.DeviceManager.invokableForm.InvokeRequired Then
            Me.DeviceManager.invokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__measurement_MeasurementStopped), e)
        Else
            Try
            Catch ex As Exception
                SdkLogger.LogError(ex)
            End Try
        End If
    End Sub
    Friend Sub handle__measurement_MeasurementPaused(ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Uses the same self-re-invocation pattern, so the Else branch always runs on the thread that
    ''' owns invokableForm when one is available.
    ''' </summary>
    Friend Sub handle__measurement_MeasureAvailable(ByVal e As DALDATOR.Core.EventArgs.MeasureAvailableEventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.invokableForm IsNot Nothing AndAlso Me.DeviceManager.invokableForm.InvokeRequired Then
            Me.DeviceManager.invokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__measurement_MeasureAvailable), e)
        Else

        End If
    End Sub

    Friend Sub handle__measurement_SampleCountChanged(ByVal e As System.EventArgs)

    End Sub
#End Region

    ''' <summary>
    ''' ThreadStart is used here because setState takes no arguments, unlike the event handlers.
    ''' </summary>
    Friend Sub setState()
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.invokableForm IsNot Nothing AndAlso Me.DeviceManager.invokableForm.InvokeRequired Then
            Me.DeviceManager.invokableForm.Invoke(New System.Threading.ThreadStart(AddressOf setState))
        Else
            ' The negative padding draws the icon 20 pixels inside the control's bounds instead of
            ' beside it.
            ErrorProvider1.SetIconPadding(Me, -20)
            If Me.DeviceManager Is Nothing Then
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
            Else
                ' A manager without discovery progress is flagged separately, so the tooltip tells
                ' the two missing cases apart.
                If Me.DeviceManager.DiscoverAsyncProgress Is Nothing Then
                    ErrorProvider1.SetError(Me, "<DeviceManager.DiscoverAsyncProgress=null>")
                Else
                    Try
                        ' Clear removes every error this provider holds, and the icon disappears
                        ' only when both a manager and its discovery progress exist.
                        ErrorProvider1.Clear()
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

#Region "Properties"

    Public Property DeviceManager() As DALDATOR.Core.INTERFACEs.IDeviceManager
        Get
            Return _deviceManager
        End Get
        Set(ByVal value As DALDATOR.Core.INTERFACEs.IDeviceManager)
            ' Checking reference equality avoids rewiring events and rerunning setState when the
            ' same manager is assigned again.
            If (Me._deviceManager Is value) Then Exit Property
            _deviceManager = value
            If (Me.DeviceManager Is Nothing) Then
                Me._measurement = Nothing
                Me._discoverAsyncProgress = Nothing
            Else
                ' Assigning the WithEvents fields unhooks the previous objects' handlers and hooks
                ' the new ones.
                Me._measurement = Me.DeviceManager.Measurement
                Me._discoverAsyncProgress = Me.DeviceManager.DiscoverAsyncProgress
            End If
            ' setState runs after both fields are updated, so the icon reflects the new manager.
            setState()
        End Set
    End Property
#End Region

End Class
End Namespace
