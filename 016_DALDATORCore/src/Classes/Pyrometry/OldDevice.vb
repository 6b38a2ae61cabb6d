' Decides whether a device enum value counts as an old device by comparing it with a fixed set of
' codes, holding no state and needing no call order.
Namespace Classes.Pyrometry
    Public Class OldDevice

        Public Shared Function GetFixed_IsOldDevice(vDevice As Enums.Devices) As Boolean

            ' Codes 50 to 55, 57, 97 and 98 count as old; all others, including 56, return False.
            Select Case vDevice
                Case "50",
                        "51",
                        "52",
                        "53",
                        "54",
                        "55",
                        "57"
                    Return True
                Case "97",
                        "98"
                    Return True
                ' Any code not matched above falls through to the final Return False.
                Case Else
            End Select

            Return False
        End Function

    End Class
End Namespace
