' Reports true only for the device values 70 to 73 and false for every other device.
Imports DALDATOR.Framework.Core.Enums

Namespace Classes.Pyrometry
Public Class DevicesWithWaitUnitelReadyAfterAnsweringRequirement
    Public Shared Function GetFixed_DevicesWithWaitUnitelReadyAfterAnsweringRequirement(device As DALDATOR.Framework.Core.Enums.Devices) As Boolean

        Select Case device
            Case "70", "71", "72", "73"
                Return True
            Case Else
                Return False
        End Select

    End Function
End Class
End Namespace
