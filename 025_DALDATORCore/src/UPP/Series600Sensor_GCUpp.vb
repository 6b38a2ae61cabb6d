' Sends the GC command with the same answer handling as Series600Sensor_OCUpp.
Namespace UPP
    Public Class Series600Sensor_GCUpp
        Inherits Series600Sensor_OCUpp

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "GC"
            End Get
        End Property

    End Class
End Namespace
