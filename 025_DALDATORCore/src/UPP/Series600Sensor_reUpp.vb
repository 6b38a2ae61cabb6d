' Sends the re command with the same answer handling as Series600Sensor_OCUpp.
Namespace UPP
    Public Class Series600Sensor_reUpp
        Inherits Series600Sensor_OCUpp

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "re"
            End Get
        End Property

    End Class
End Namespace
