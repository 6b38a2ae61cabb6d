' Shows a waiting notification whose progress bar follows an AsyncProgress object and whose label
' names what is being scanned. OnShowing loads the bar's range, its value and the translated
' label, and OnHiding zeroes and hides the bar. Progress events arrive on worker threads. They
' keep a running flag that Shown reads, call setState, and send bar updates through Invoke. Shown
' is true only between the begin and completion of a progress with a nonzero Maximum.
Imports System.Threading
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Namespace Classes
Partial Friend Class DeviceManagerNotifyWindow__Progress : Inherits DeviceManagerNotifyWindow__WaitSignal__base
    Friend _type As TNotifyOwner
    Friend WithEvents _progress As AsyncProgress
    Public Sub New(ByVal parent As Control, ByVal type As TNotifyOwner, ByVal progress As AsyncProgress, ByVal deviceManager__lng As IDeviceManager)
        MyBase.New(parent, deviceManager__lng)
        Me._progress = progress
        Me._type = type
        Me._progressBar = New ProgressBar
        Me._progressBar.Parent = Me._pictureBox
        Me._progressBar.Location = New System.Drawing.Point(6, 3)
        Me._progressBar.Size = New System.Drawing.Size(208, 13)
        setState()
    End Sub
    Private _progress__isRunning As Boolean
    Private Sub _progress__ProgressBegin(sender As Object, e As System.EventArgs) Handles _progress._ProgressBegin
        ' When the window cannot be invoked, the handler leaves before the flag changes, so a
        ' begin raised at that moment is not recorded.
        If Not Me.invokable Then Exit Sub
        _progress__isRunning = True
        ' setState is called only from background threads; on a foreground thread the flag is
        ' still updated but nothing else happens.
        If Not Thread.CurrentThread.IsBackground Then Exit Sub
        setState()
    End Sub
    Private Sub _progress__ProgressReported(sender As Object, e As AsyncProgress.ProgressEventArgs) Handles _progress._ProgressReported
        If Not Me.invokable Then Exit Sub
        If Not Thread.CurrentThread.IsBackground Then Exit Sub
        setState()
        ' Invoke runs the bar update synchronously on the window's own thread, because the control
        ' must not be changed from the worker thread raising the event.
        Me.Invoke(New ThreadStart(AddressOf setStateProgressbarValue))
    End Sub
    Private Sub _progress__ProgressCompleted(sender As Object, e As System.EventArgs) Handles _progress._ProgressCompleted
        If Not Me.invokable Then Exit Sub
        _progress__isRunning = False
        If Not Thread.CurrentThread.IsBackground Then Exit Sub
        setState()
    End Sub
    Public Overrides Sub OnShowing()
        MyBase.OnShowing()
        Dim progress As AsyncProgress = Me._progress
        If progress Is Nothing Then Exit Sub
        Me._progressBar.Minimum = 0
        Me._progressBar.Maximum = progress.Maximum
        Me._progressBar.Value = progress.Value
        Me._progressBar.Visible = True
        ' These English defaults are each replaced by their translation when a language is
        ' available.
        Dim s__scanning As String = "Scanning"
        Dim s__scanning__setup As String = "Setup packages being scanned"
        Dim s__scanning__installed As String = "Installed packages being scanned"
        Dim s__scanning__usb As String = "USB devices being scanned"
        Dim s__pleaseWait As String = "Please wait"
        If Not DeviceManager__lng Is Nothing AndAlso Not DeviceManager__lng.Language Is Nothing Then
            s__scanning = DeviceManager__lng.Language.get(TranslateDeviceManager.Scanning, s__scanning)
            s__scanning__setup = DeviceManager__lng.Language.get(TranslateDeviceManager.ScanningPackages__setup, s__scanning__setup)
            s__scanning__installed = DeviceManager__lng.Language.get(TranslateDeviceManager.ScanningPackages__installed, s__scanning__installed)
            s__scanning__usb = DeviceManager__lng.Language.get(TranslateDeviceManager.ScanningUSB, s__scanning__usb)
            s__pleaseWait = DeviceManager__lng.Language.get(TranslateDeviceManager.PleaseWait, s__pleaseWait)
        End If
        ' Owner types outside these three pairs keep the generic text, e.g. "Scanning. Please
        ' wait..", while a USB owner gives "USB devices being scanned. Please wait..".
        Select Case Me._type
            Case TNotifyOwner.DRVs__inst, TNotifyOwner.DRV__inst
                s__scanning = s__scanning__installed
            Case TNotifyOwner.DRVs__setup, TNotifyOwner.DRV__setup
                s__scanning = s__scanning__setup
            Case TNotifyOwner.USBs, TNotifyOwner.USB
                s__scanning = s__scanning__usb
        End Select
        Me._label.Text = String.Format("{0}. {1}..", s__scanning, s__pleaseWait)
    End Sub
    Private Sub setStateProgressbarValue()
        ' ProgressBar rejects a Value above Maximum with an exception, so an out-of-range report
        ' is dropped and the bar keeps its last value.
        If Me._progress.Value > Me._progressBar.Maximum Then Exit Sub
        Me._progressBar.Value = Me._progress.Value
    End Sub
    Public Overrides Sub OnHiding()
        MyBase.OnHiding()
        If Me._progress Is Nothing Then Exit Sub
        Me._progressBar.Minimum = 0
        Me._progressBar.Maximum = 0
        Me._progressBar.Value = 0
        Me._progressBar.Visible = False
    End Sub
    Public Overrides ReadOnly Property Shown As Boolean
        Get
            If Me._progress Is Nothing Then Return False
            If Me._progress.Maximum = 0 Then Return False
            If Not Me._progress__isRunning Then Return False
            Return True
        End Get
    End Property
End Class
End Namespace
