' Parses the reply to the adapter's $TI command, a five-character decimal value, into SampleTime.
' Val reads the leading digits, so "01000" gives 1000.
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Enums
Namespace UPP

    'Data class for TI-command given from ethernet device.
    Public Class TIDataEt : Inherits uppData_nCharsValue
        Public SampleTime As Integer
        Public Sub New()
            MyBase.New(5, UppRangeCoding.DecRange)
        End Sub

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Me.SampleTime = Val(answer)
            Return Me.SampleTime
        End Function
        Public Overrides ReadOnly Property CMD As String
            Get
                Return "$TI"
            End Get
        End Property


    End Class
End Namespace
