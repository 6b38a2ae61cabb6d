' Exposes two label bases as designer toolbox items. Each constructor only calls its base
' constructor.
Imports System.ComponentModel

Imports DALDATOR.DeviceComm
Imports DALDATOR.DeviceComm.ui
Imports DALDATOR.Devices

<System.ComponentModel.ToolboxItem(True)> _
Public Class DisplayLabel

    Inherits DeviceParameterLabel

    Public Sub New()
        MyBase.New()
    End Sub

End Class

''' <summary>
''' DisplayLabelDAQ is its own class, so the DAQ label gets its own toolbox entry.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DisplayLabelDAQ
    Inherits DeviceParameterLabelDAQ

    Public Sub New()
        MyBase.New()
    End Sub
End Class
