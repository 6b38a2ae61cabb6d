' Hosts the device manager in a form titled with the application version. The form starts the
' manager once it can be invoked, and the manager can refuse a close or ask for one.
Namespace Classes
Public Class DeviceManagerDialog

#Region "Constructor"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Text = String.Format("USB manager   {0}", My.Application.Info.Version.ToString)
        ' Copies the manager into the WithEvents field so that its exit request reaches the
        ' handler below.
        _deviceManager = DeviceManager

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
#End Region

#Region "Me"
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then
            Return
        End If

        ' In driver-installer mode the manager is never started from here.
        If Me.DeviceManager.OpMode = Enums.DeviceManagerOpMode.drvInstaller Then
            Return
        End If
        If Common.DeviceManager.Functions.DeviceManger.CanInvoke(Me) Then
            DeviceManager.Start()
        Else
            ' Start is moved to the timer rather than called before the form can be invoked; the
            ' timer polls every millisecond and then turns itself off.
            _timer.Enabled = True
        End If
    End Sub
#End Region

#Region "Me"
    Private WithEvents _deviceManager As Core.INTERFACEs.IDeviceManager
#End Region

#Region "device Manager"
    Public ReadOnly Property DeviceManager As Core.INTERFACEs.IDeviceManager
        Get
            If _deviceManagerControl Is Nothing Then Return Nothing
            Return _deviceManagerControl.DeviceManager
        End Get
    End Property
#End Region

#Region "Timer"
    Private WithEvents _timer As New Timer With {.Interval = 1}
    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
        'Attend que Vista soit correctement initialisé
        If Common.DeviceManager.Functions.DeviceManger.CanInvoke(Me) Then
            _timer.Enabled = False
            Me.DeviceManager.Start()
        End If
    End Sub
#End Region

#Region "Me"
    Private Sub DeviceManagerDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Assigning Nothing to the WithEvents field detaches its handlers.
        _deviceManager = Nothing
    End Sub
    Private Sub _deviceManager__ExitRequired(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._ExitRequired
        With DeviceManager.InvokableControl
            ' Close runs through Invoke so it executes on the thread of the manager's control,
            ' whichever thread raised the event.
            .Invoke(Sub() Me.Close())
        End With
    End Sub
    Private Sub DeviceManagerDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel OrElse Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then
            Return
        End If
        ' The form stays open whenever Close returns False. The message below is shown only in
        ' that case, translated when a language is available.
        e.Cancel = Not DeviceManager.Close()
        Dim msg = "Close the test program and try again later"
        If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
            msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.CloseAndTryLater, msg)
        End If
        If e.Cancel Then DeviceManager.ShowMessage(msg, MsgBoxStyle.Exclamation)
    End Sub
#End Region

End Class
End Namespace
