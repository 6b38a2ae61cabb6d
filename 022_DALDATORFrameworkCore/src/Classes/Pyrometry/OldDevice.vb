Namespace Classes.Pyrometry
Public Class OldDevice

    Public Shared Function GetFixed_IsOldDevice(vDevice As Enums.Devices) As Boolean
        'es gibt alte Geraete, deren ROM zu klein ist,
        'mehr als die Standard-Befehle zu bearbeiten,
        'also sind hier die Speicherbefehle als Unvollständig anzuzeigen

        Select Case vDevice
            ' The string cases are compared with the numeric value of vDevice. Devices 50 to 55,
            ' 57, 97 and 98 report True, and every other device reports False.
            Case "50", "51", "52", "53", "54", "55", "57", "97"
                Return True

            Case "98"
                Return True
            Case Else
                Return False
        End Select
    End Function
End Class
End Namespace
