Namespace Classes.Pyrometry
    Public Class DevicesWithWaitUnitelReadyAfterAnsweringRequirement

        ''' <summary>Some devices require looking up the requirement of waiting until ready after answering a request.</summary>
        Public Shared Function GetFixed_DevicesWithWaitUnitelReadyAfterAnsweringRequirement(device As Enums.Devices) As Boolean

            Select Case device
                ' Only codes 70 to 73 need the wait; every other device returns False.
                Case "70", "71", "72", "73"
                    'These are the one known devices
                    Return True
                Case Else
            End Select

            Return False
        End Function

    End Class
End Namespace
