' Presents the ADC0 reference-source field, bits 4-5 of the C0 register, as a parameter backed by
' C0Upp__ADC0REF, with a text for each source.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__ADC0REF
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__ADC0REF)
            Me.ParamText = "ADC0 /REF"
        End Sub

        ''' <summary>
        ''' Leaves ParamText unset and keeps the caller's UPP.
        ''' </summary>
        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            ' The parser shifts bits 4-5 down to 0-3, so every value read from the device hits a
            ' named case. "??" is reached only by values outside 0-3 that are passed in directly.
            Select Case CInt(Val(value))
                Case 0
                    Return "internal reference selected. In ADC low power mode, the voltage reference selection is controlled by ADCMDE[5]"
                Case 1
                    Return "external reference inputs (VREF+, VREF−) selected. Set the HIGHEXTREF0 bit if the reference voltage exceeds 1.3 V"
                Case 2
                    Return "auxiliary external reference inputs (ADC4/EXT_REF2IN+, ADC5/EXT_REF2IN−) selected. Set the HIGHEXTREF0 bit if the reference voltage exceeds 1.3 V"
                Case 3
                    Return "(AVDD, AGND) divide-by-two selected"
                Case Else
                    Return "??"
            End Select
        End Function

        Public Property ADC0REF() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                ' The range 0-3 is exactly what two bits hold. ToSend multiplies the code by 16 to
                ' place it at bit 4.
                Return New DALDATOR.Core.Structures.RangeF(0, 3)
            End Get
        End Property

    End Class
End Namespace
