' Exposes a USB device's registry parameters and reads the PortName value from the key path handed
' to the base UsbRegistry constructor.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.Classes

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class ProlificRegistryDeviceParameters
  Inherits UsbRegistry

  Public Sub New()
    MyBase.New("")
  End Sub
  Public Sub New(ByVal hkey As String)
    MyBase.New(hkey)
  End Sub

  Public ReadOnly Property PortName() As String
    Get
      Return getValue("PortName")
    End Get
  End Property


End Class
End Namespace
