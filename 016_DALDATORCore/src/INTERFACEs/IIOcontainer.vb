Namespace INTERFACEs
Public Interface IIOcontainer

#Region "Declarations"
    ReadOnly Property Devices() As IIOdevice()
    ReadOnly Property Device() As IIOdevice
#End Region
#Region "Methods"
    Sub SelectDeviceByIndex(vIndex As Int32)
    ''' <summary>
    ''' Returns the discovered devices as an array. This is the same shape that Devices exposes.
    ''' </summary>
    Function Discover() As IIOdevice()
    Sub Abort()
    Sub SetDeviceWriteStateDirty()
    ''' <summary>
    ''' These checks move step by step from found to selected, open and ready.
    ''' </summary>
    Function DevicesFound() As Boolean
    Function DeviceSelected() As Boolean

    Function DeviceOpen() As Boolean
    Function DeviceReady() As Boolean

    ''' <summary>
    ''' Each Is* test is paired with a To* conversion for one device kind. Callers can test before
    ''' they convert.
    ''' </summary>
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
