' Base class for per-device test programs. Each subclass names an external app, its path, its
' setups, its silent install argument and how to check the connection; this class installs the app
' when needed and runs it. ShowDialog is the entry point. It refuses a second run while one is
' active, lifts the device manager's refresh block, installs through tryInstall, then starts the
' app and waits for it to exit. The refresh block is saved and restored in Finally around each
' step, so an exception leaves the earlier value in place.
Option Strict On
Option Explicit On

Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs


Namespace Classes
Public MustInherit Class UsbTest
  Implements INTERFACEs.IUsbTestProgram
  Public MustOverride Sub CheckConnection() Implements INTERFACEs.IUsbTestProgram.CheckConnection
  Public MustOverride ReadOnly Property Setup_en_EN() As String Implements INTERFACEs.IUsbTestProgram.Setup_en_EN
  Public MustOverride ReadOnly Property Setup_de_DE() As String Implements INTERFACEs.IUsbTestProgram.Setup_de_DE
  Public MustOverride ReadOnly Property AppPath() As String Implements INTERFACEs.IUsbTestProgram.AppPath
  Public MustOverride ReadOnly Property AppName() As String Implements INTERFACEs.IUsbTestProgram.AppName
  Public MustOverride ReadOnly Property AppInstalled() As Boolean Implements INTERFACEs.IUsbTestProgram.AppInstalled
  Public MustOverride ReadOnly Property AppInstallSilentArg() As String Implements INTERFACEs.IUsbTestProgram.AppInstallSilentArg

  Sub New(ByVal usb As INTERFACEs.IUSB)
    _usb = usb
  End Sub
  Public Sub ShowDialog() Implements INTERFACEs.IUsbTestProgram.ShowDialog
    ' Throws while a previous run has not finished; the flag is set before installing and cleared
    ' in Finally.
    If AppShown Then Throw New Exception("Test is running")

    Dim refreshBlocked As Boolean = False
    Try
      refreshBlocked = DeviceManager.RefreshBlocked
      ' Refresh is unblocked for the whole run and blocked again afterwards only if it was blocked
      ' before.
      If refreshBlocked Then DeviceManager.RefreshBlocked = False
      _appShown = True
      tryInstall()
      ' With a single argument, this call resolves to the overload with optional parameters.
      ' Refresh therefore stays unblocked, and the app is started on the invokable control's
      ' thread when that is required.
      startProcessAndWait(AppPath)

    Finally
      _appShown = False
      If refreshBlocked Then DeviceManager.RefreshBlocked = True
    End Try
  End Sub

  Private Sub tryInstall()
    If AppInstalled Then Exit Sub
    ' The German setup is used only for the exact culture name de-DE; every other culture,
    ' including other German ones such as de-AT, gets the English setup.
    If Threading.Thread.CurrentThread.CurrentCulture.Name = "de-DE" Then
      startProcessAndWait(Setup_de_DE, AppInstallSilentArg, True)
    Else
      startProcessAndWait(Setup_en_EN, AppInstallSilentArg, True)
    End If
    ' The installed state is checked again after the setup exits, and a still missing app is
    ' reported as a failed install.
    If AppInstalled = False Then Throw New Exception(String.Format("installing ""{0}"" failed", AppName))
  End Sub

  ''' <summary>
  ''' Sets the refresh block to showWaitSignal for the duration of the call and restores the
  ''' previous value in Finally.
  ''' </summary>
  Protected Sub startProcessAndWait(ByVal filename As String, Optional ByVal args As String = "", Optional ByVal showWaitSignal As Boolean = False)
    Dim refreshBlocked As Boolean = False
    Try
      refreshBlocked = DeviceManager.RefreshBlocked
      DeviceManager.RefreshBlocked = showWaitSignal
      If showWaitSignal Then
        ' With showWaitSignal, the process runs on the calling thread. Otherwise it is marshalled
        ' to the invokable control's thread when required, so the wait happens on that thread.
        startProcessAndWait(filename, args)
        Exit Sub
      End If

      If DeviceManager.InvokableControl.InvokeRequired Then
        DeviceManager.InvokableControl.Invoke(Sub() startProcessAndWait(filename, args))
      Else
        startProcessAndWait(filename, args)
      End If

    Finally
      DeviceManager.RefreshBlocked = refreshBlocked
    End Try

  End Sub

  ''' <summary>
  ''' Arguments are set only when non-empty; the call blocks until the process exits, and the
  ''' Process object is disposed afterwards.
  ''' </summary>
  Protected Sub startProcessAndWait(ByVal filename As String, ByVal args As String)
    Using p As New System.Diagnostics.Process()
      p.StartInfo.FileName = filename
      If Not String.IsNullOrEmpty(args) Then p.StartInfo.Arguments = args
      p.Start()
      p.WaitForExit()
    End Using

  End Sub
  Public ReadOnly Property USB() As INTERFACEs.IUSB Implements INTERFACEs.IUsbTestProgram.USB
    <System.Diagnostics.DebuggerNonUserCode()> Get
      Return _usb
    End Get
  End Property
  Public ReadOnly Property DeviceManager() As INTERFACEs.IDeviceManager Implements INTERFACEs.IUsbTestProgram.DeviceManager
    <System.Diagnostics.DebuggerNonUserCode()> Get
      ' Nothing when there is no device, because the device manager is taken from the device.
      If Me.USB Is Nothing Then Return Nothing
      Return Me.USB.DeviceManager
    End Get
  End Property

  Private _usb As INTERFACEs.IUSB
  Private _appShown As Boolean
  Public ReadOnly Property AppShown() As Boolean Implements INTERFACEs.IUsbTestProgram.AppShown
    <System.Diagnostics.DebuggerNonUserCode()> Get
      Return _appShown
    End Get
  End Property

End Class
End Namespace
