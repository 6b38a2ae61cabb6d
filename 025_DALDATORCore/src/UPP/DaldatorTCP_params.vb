' Parses replies to the adapter's $BR and $DP commands. BRDataEt turns a baud code into a rate
' from ComPort.BaudrateArray, and DPDataEt reads a five-character decimal port number.
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Namespace UPP

    Public Class BRDataEt : Inherits brData
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' The code is shifted by 2 and index 6 is skipped: code 3 gives index 5, while codes 4
            ' and 5 both give index 7. An index at or past the array length yields -1.
            Dim nBaudrate As Integer = CInt(Val(answer)) + 2
            If nBaudrate = 6 Then nBaudrate = 7

            If nBaudrate < ComPort.BaudrateArray.Length Then
                Me.DeviceBaudrate = ComPort.BaudrateArray(nBaudrate)
            Else
                Me.DeviceBaudrate = -1
            End If
            Return Me.DeviceBaudrate
        End Function

        Public Overrides ReadOnly Property CMD As String
            Get
                Return "$BR"
            End Get
        End Property
    End Class

    Public Class DPDataEt : Inherits uppData_nCharsValue
        Public Dataport As Integer
        Public Sub New()
            MyBase.new(5, UppRangeCoding.DecRange)
        End Sub

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Me.Dataport = Val(answer)
            Return Me.Dataport
        End Function
        Public Overrides ReadOnly Property CMD As String
            Get
                Return "$DP"
            End Get
        End Property


    End Class
End Namespace
