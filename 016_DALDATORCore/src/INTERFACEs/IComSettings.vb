' Adds a read-write port name and baud rate to the inherited IPortSettings.
Imports DALDATOR.Core.Structures

Namespace INTERFACEs
    Public Interface IComSettings
        Inherits DALDATOR.Core.Obsolete2.INTERFACEs.IPortSettings

        Property Portname As String
        Property Baudrate As Integer

    End Interface
End Namespace
