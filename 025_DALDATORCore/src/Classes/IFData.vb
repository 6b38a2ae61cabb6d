' Holds the reply to an adapter's $IF command as a one-character decimal value. It parses the
' reply into StreamMode and formats new values as whole numbers.
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Enums
Namespace Classes

    'Data class for IF-command given from ethernet device.
    Public Class IFData : Inherits uppData_nCharsValue
        Public StreamMode As DaldatorTcpPortStreamMode
        Public Sub New()
            MyBase.New(1, UppRangeCoding.DecRange)
        End Sub

        Public Overrides ReadOnly Property CMD As String
            Get
                Return "$IF"
            End Get
        End Property

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Me.StreamMode = Val(answer)
            Return Me.StreamMode
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            ' Val then CInt rounds the value, so "1" gives "1" and "0.6" gives "1".
            Return CInt(Val(newValue)).ToString("0")
        End Function
    End Class
End Namespace
