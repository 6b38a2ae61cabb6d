' Shows an FTDI device's data as a screen of three labelled values. It hands the usb object and
' three titles to the base screen and supplies FTDI-specific label binders through its factory
' overrides. Every constructor runs the base constructor first, then InitializeComponent, then
' Refresh.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class FtdiInfoScreen


    Public Sub New(ByVal usb As IUSB, ByVal param1_title As String, ByVal inf1_title As String, ByVal inf2_title As String)
        MyBase.New(usb, param1_title, inf1_title, inf2_title)
        '
        InitializeComponent()
        '
        Refresh()
    End Sub

    Public Sub New(ByVal usb As IUSB)
        ' By default the param1 slot shows the latency timer, and the two info slots are titled
        ' BUS and PORT.
        MyBase.New(usb, "Latency timer", "BUS", "PORT")
        '
        InitializeComponent()
        '
        Refresh()
    End Sub

    ''' <summary>
    ''' Implicitly calls the base parameterless constructor, so no usb object or titles are
    ''' supplied.
    ''' </summary>
    Public Sub New()
        '
        InitializeComponent()
        '
        Refresh()
    End Sub


    Protected Overrides Function createDataBinder_param1(ByVal usb As IUSB) As UsbLabelDataBinder
        Return New FtdiLabelDataBinder_param1(usb)
    End Function
    Protected Overrides Function createDataBinder_inf1(ByVal usb As IUSB) As UsbLabelDataBinder
        Return New FtdiLabelDataBinder_inf1(usb)
    End Function
    Protected Overrides Function createDataBinder_inf2(ByVal usb As IUSB) As UsbLabelDataBinder
        Return New FtdiLabelDataBinder_inf2(usb)
    End Function

End Class
End Namespace
