' Declares a container that discovers I/O devices, selects one by index and reports found,
' selected, open and ready states. Each Is function pairs with a To function that returns the
' IUsb, IUpp, ISim or IPyr managed device interface, so callers can check with Is before
' converting.
Namespace INTERFACEs
Public Interface IIOcontainer

#Region "Methods"
    Sub SelectDeviceByIndex(vIndex As Integer)
    Function Discover() As IIOdevice()
    Sub Abort()
#End Region

#Region "New Methods"
    Sub SetDeviceWriteStateDirty()
#End Region

#Region "Properties"
    ReadOnly Property Devices As IIOdevice()
    ReadOnly Property Device As IIOdevice
    Function DevicesFound() As Boolean
    Function DeviceSelected() As Boolean
    Function DeviceOpen() As Boolean
    Function DeviceReady() As Boolean

    Function IsUsb() As Boolean
    Function ToUsb() As IUsbManagediOdevice

    Function IsUpp() As Boolean
    Function ToUpp() As IUppManagediOdevice

    Function IsSim() As Boolean
    Function ToSim() As ISimManagediOdevice

    Function IsPyr() As Boolean
    Function ToPyr() As IPyrManagediOdevice
#End Region

End Interface
End Namespace
