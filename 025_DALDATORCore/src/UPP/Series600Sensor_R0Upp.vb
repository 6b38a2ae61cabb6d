' Turns the R0 answer, hex text with the most significant byte first, into an unsigned and a
' signed 32-bit reading.
Imports DALDATOR.Core.Enums

Namespace UPP
    Public Class Series600Sensor_R0Upp
        Inherits uppData_nCharsValue
        Public RawValue As UInt32
        Public RawValue2erCompl As Int32
        Public Sub New()
            MyBase.New(8, UppRangeCoding.HexRange)
        End Sub

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object


            Dim abytNibbles(3) As Byte
            Dim answereingabe As Integer = 0
            ' Pairs are read from the end, so the last pair lands in byte 0. On a little-endian
            ' machine, "FFFFFFFE" gives RawValue 4294967294 and RawValue2erCompl -2. Answers need
            ' an even length of at most 8 characters.
            For nI As Integer = answer.Length - 1 To 0 Step -2
                abytNibbles(answereingabe) = Val("&H" & answer(nI - 1) & answer(nI))
                answereingabe += 1
            Next nI

            RawValue = BitConverter.ToUInt32(abytNibbles, 0)
            RawValue2erCompl = BitConverter.ToInt32(abytNibbles, 0)

            Return RawValue
        End Function

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "R0"
            End Get
        End Property

    End Class
End Namespace
