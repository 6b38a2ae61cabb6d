' Connection test for USB devices that appear as COM ports, paired with an external terminal app.
' The app is always reported as installed, so the base class never runs a setup for it.
Option Strict On
Option Explicit On

Namespace Classes
Public Class SerialPortTest
  Inherits UsbTest

  ''' <summary>
  ''' Returns without checking when there is no device, the device is not connected, or its port
  ''' name does not start with COM in any letter case. Otherwise, opening the port throws if the
  ''' port cannot be opened. A name missing from the system's port list, compared exactly, also
  ''' throws.
  ''' </summary>
  Public Overrides Sub CheckConnection()
    If Me.USB Is Nothing Then Return
    If Not Me.USB.Presented Then Return

    Dim _portName As String = Me.USB.PortName
    If String.IsNullOrEmpty(_portName) Then Return
    If Not _portName.ToUpper.StartsWith("COM") Then Return


    Using com As New System.IO.Ports.SerialPort(_portName)
      com.Open()
    End Using
    If Not My.Computer.Ports.SerialPortNames.Contains(_portName) Then
      Throw New Exception("PORT cannot found on this OS.")
    End If

  End Sub

  Sub New(ByVal usb As INTERFACEs.IUSB)
    MyBase.New(usb)
  End Sub

  Public Overrides ReadOnly Property AppName() As String
    Get
      Return "HTerm"
    End Get
  End Property

  Public Overrides ReadOnly Property AppPath() As String
    Get
      Return Common.DeviceManager.Paths.DeviceManger.HTerm
    End Get
  End Property

  Public Overrides ReadOnly Property AppInstalled() As Boolean
    Get
      ' Always True, which is why the setup paths and the silent argument below can be Nothing.
      Return True
    End Get
  End Property

  Public Overrides ReadOnly Property AppInstallSilentArg() As String
    Get
      Return Nothing
    End Get
  End Property

  Public Overrides ReadOnly Property Setup_de_DE() As String
    Get
      Return Nothing
    End Get
  End Property

  Public Overrides ReadOnly Property Setup_en_EN() As String
    Get
      Return Nothing
    End Get
  End Property


End Class
End Namespace
