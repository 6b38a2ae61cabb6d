Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports System.IO.Ports

Namespace INTERFACEs
''' <summary>
''' Serial form of IPORT: the settings ComPort keeps and the discovery reads.
''' </summary>
Public Interface IComPort
    Inherits IPORT

    Property Baudrate() As Baudrate
    Property Parity() As Parity
    Property Portname() As String
    Property SupportedBaudrates() As BaudrateCollection
End Interface
End Namespace
