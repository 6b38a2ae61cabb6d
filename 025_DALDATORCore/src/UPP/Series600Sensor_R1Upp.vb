' Sends the R1 command and parses its answer exactly as Series600Sensor_R0Upp does.
Namespace UPP
    Public Class Series600Sensor_R1Upp
        Inherits Series600Sensor_R0Upp

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "R1"
            End Get
        End Property

    End Class
End Namespace
