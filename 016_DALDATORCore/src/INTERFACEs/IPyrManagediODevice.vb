' Adds to IIOdevice an analog output temperature per channel, read by index and set through a Sub.
Namespace INTERFACEs
Public Interface IPyrManagediOdevice
    Inherits IIOdevice

    ' Analog Output
    ReadOnly Property AoTemperature(ByVal channelIndex As Int32) As Integer
    Sub SetAoTemperature(ByVal channelIndex As Int32, ByVal value As Integer)

End Interface
End Namespace
