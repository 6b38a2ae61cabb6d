' Wraps a Prolific device's registry key and exposes its FriendlyName value; DebuggerNonUserCode
' makes the debugger step over this class's code.
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
<DebuggerNonUserCode()> _
Public Class ProlificRegistryPORT
    Inherits UsbRegistry

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Sub New(ByVal hkey As String)
        MyBase.New(hkey)
    End Sub

#Region " Public's "

    ReadOnly Property FriendlyName() As String
        Get
            Return getValue("FriendlyName")
        End Get
    End Property

#End Region

End Class
End Namespace
