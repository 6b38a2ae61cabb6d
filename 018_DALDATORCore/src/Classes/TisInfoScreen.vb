' Shows a device's data as a three-label screen, passing the usb object and titles to the base
' screen and supplying binders through factory overrides. The base constructor runs first, then
' InitializeComponent and Refresh.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Namespace Classes
Public Class TisInfoScreen


    Public Sub New(ByVal usb As IUSB, ByVal param1_title As String, ByVal inf1_title As String, ByVal inf2_title As String)
        MyBase.New(usb, param1_title, inf1_title, inf2_title)
        '
        InitializeComponent()
        '
        Refresh()
    End Sub

    Public Sub New(ByVal usb As IUSB)
        ' By default the param1 title is Nothing and the info slots are titled IR and DFG.
        MyBase.New(usb, Nothing, "IR", "DFG")
        '
        InitializeComponent()
        '
        Refresh()
    End Sub

    Public Sub New()
        '
        InitializeComponent()
        '
        Refresh()
    End Sub


    Protected Overrides Function createDataBinder_param1(ByVal usb As IUSB) As UsbLabelDataBinder
        ' DirectCast to TisUsb throws InvalidCastException for any other IUSB.
        Return New TisLabelDataBinder_param1(DirectCast(usb, TisUsb))
    End Function
    Protected Overrides Function createDataBinder_inf1(ByVal usb As IUSB) As UsbLabelDataBinder
        Return New TisLabelDataBinder_inf1(DirectCast(usb, TisUsb))
    End Function
    Protected Overrides Function createDataBinder_inf2(ByVal usb As IUSB) As UsbLabelDataBinder
        Return New TisLabelDataBinder_inf2(DirectCast(usb, TisUsb))
    End Function

End Class
End Namespace
