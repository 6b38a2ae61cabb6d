' Parses an IX register answer into the word n and its fields. The IX subclasses return one field
' and edit n to build what they send.
Imports DALDATOR.Core.Enums

Namespace UPP
    Public Class IXUpp_core
        Inherits uppData_nCharsValue
        Public n As UInt32
        Public IEXC1_EN As Integer
        Public IEXC0_EN As Integer
        Public IOUT_DIAG As Integer
        Public IEXC1_DIR As Integer
        Public IEXC0_DIR As Integer
        Public IEX_IOUT As Integer

        Public Sub New()
            MyBase.New(8, UppRangeCoding.HexRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            n = "&H" & answer

            ' Only IEX_IOUT is shifted, down to 0-7; the other fields keep their bit weight. The
            ' answer "000000FF" gives IOUT_DIAG 1, IEX_IOUT 7, IEXC0_DIR 16, IEXC1_DIR 32,
            ' IEXC0_EN 64 and IEXC1_EN 128.
            IOUT_DIAG = n And &H1
            IEXC1_EN = n And &H80
            IEXC0_EN = n And &H40

            IEX_IOUT = (n And &HE) / 2
            IEXC0_DIR = n And &H10
            IEXC1_DIR = n And &H20


            Return n
        End Function
        Public Overrides Function ToSend(newValue As Object) As String
            Dim myNewValue As Integer = Val(newValue)
            ' The base form sends the value as eight uppercase hex digits, so 255 becomes
            ' "000000FF".
            Return myNewValue.ToString("X8")
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "IX"
            End Get
        End Property
    End Class
End Namespace
