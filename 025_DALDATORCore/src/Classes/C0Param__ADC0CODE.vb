' Presents the ADC0 output-coding bit of the C0 register as a parameter, pairing a device with
' C0Upp__ADC0CODE and turning its value into coding text.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__ADC0CODE
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__ADC0CODE)
            Me.ParamText = "ADC0 /CODE"
        End Sub

        ''' <summary>
        ''' Leaves ParamText unset and keeps the UPP the caller supplies.
        ''' </summary>
        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String

            ' The parser returns this bit unshifted, as 0 or 1024, while input is 0 or 1, so both
            ' 1 and 1024 must read as unipolar.
            Dim cBit10 As Integer = 1024

            Select Case CInt(Val(value))
                Case 0
                    Return "twos complement"
                Case 1, cBit10
                    Return "unipolar"
                Case Else
                    Return "?"
            End Select
        End Function

        Public Property ADC0CODE() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                Return New DALDATOR.Core.Structures.RangeF(0, 1)
            End Get
        End Property

    End Class
End Namespace
