' USB device contract that exposes its System.IO.Ports.SerialPort.
Imports System.IO.Ports

Namespace INTERFACEs
    Public Interface IUsbManagediOdevice
        Inherits IIOdevice

        ReadOnly Property SerialPort() As SerialPort
    End Interface
End Namespace
