' Wraps an FTDI port-settings registry key, mapping each property onto a named value read through
' getValue. The latency timer and the two minimum timeouts are also written through setValue.
' Every value travels as a string, so parsing and unit conversion stay with the caller.
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class FtdiRegistryPortSettings
    Inherits UsbRegistrycore

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Sub New(ByVal hkey As String)
        MyBase.New(hkey)
    End Sub

#Region " Public's "

    Property LatencyTimer() As String
        Get
            Return getValue("LatencyTimer")
        End Get
        Set(ByVal Value As String)
            ' Writes go straight to the named value; no range or format check is made here.
            setValue("LatencyTimer", Value)
        End Set
    End Property

    ReadOnly Property ConfigData() As String
        Get
            Return getValue("ConfigData")
        End Get
    End Property

    Property MinReadTimeout() As String
        Get
            Return getValue("MinReadTimeout")
        End Get
        Set(ByVal Value As String)
            setValue("MinReadTimeout", Value)
        End Set
    End Property

    Property MinWriteTimeout() As String
        Get
            Return getValue("MinWriteTimeout")
        End Get
        Set(ByVal Value As String)
            setValue("MinWriteTimeout", Value)
        End Set
    End Property

    ReadOnly Property PollingPeriod() As String
        Get
            Return getValue("PollingPeriod")
        End Get
    End Property

    ReadOnly Property PortName() As String
        Get
            Return getValue("PortName")
        End Get
    End Property

#End Region

End Class
End Namespace
