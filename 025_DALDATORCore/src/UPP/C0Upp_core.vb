' Parses a C0 register answer into the whole word n and its separate fields. The per-field C0Upp
' subclasses call this parse, return one field, and edit n again in ToSend. Multi-bit fields are
' shifted down to start at 0, while single-bit fields keep their bit weight, such as 1024 or
' 32768.
Imports DALDATOR.Core.Enums

Namespace UPP
    Public Class C0Upp_core
        Inherits uppData_nCharsValue
        ''' <summary>
        ''' Last parsed register word. Every subclass ToSend starts from it, so it stays 0 until a
        ''' read is parsed.
        ''' </summary>
        Public n As UInt32
        Public ADC0PGA__x0x3 As Integer
        Public ADC0REF__x4x5 As Integer
        Public ADC0CH__x6x9 As Integer
        Public ADC0CODE__x10 As Integer
        Public AMP_CM_x11 As Integer
        Public ADC0EN_x15 As Integer
        Public Sub New()
            MyBase.New(8, UppRangeCoding.HexRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' VB converts the "&H"-prefixed text as hex and throws on text that is not hex.
            n = "&H" & answer

            ADC0PGA__x0x3 = n And &HF
            ADC0REF__x4x5 = n And &H30

            ' Four exact halvings shift right by 4. The answer "00008254" gives PGA 4, REF 1, CH
            ' 9, CODE 0, AMP_CM 0 and EN 32768.
            ADC0REF__x4x5 = ADC0REF__x4x5 / 2
            ADC0REF__x4x5 = ADC0REF__x4x5 / 2
            ADC0REF__x4x5 = ADC0REF__x4x5 / 2
            ADC0REF__x4x5 = ADC0REF__x4x5 / 2

            ADC0CH__x6x9 = n And &H3C0

            ADC0CH__x6x9 = ADC0CH__x6x9 / 2
            ADC0CH__x6x9 = ADC0CH__x6x9 / 2
            ADC0CH__x6x9 = ADC0CH__x6x9 / 2
            ADC0CH__x6x9 = ADC0CH__x6x9 / 2
            ADC0CH__x6x9 = ADC0CH__x6x9 / 2
            ADC0CH__x6x9 = ADC0CH__x6x9 / 2

            ADC0CODE__x10 = n And &H400

            AMP_CM_x11 = n And &H800

            ADC0EN_x15 = n And &H8000

            Return n
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim myNewValue As Integer = Val(newValue)
            Return myNewValue.ToString("0")
        End Function

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "C0"
            End Get
        End Property

    End Class
End Namespace
