' Presents the ADC0 enable bit of the C0 register as an ON/OFF parameter backed by C0Upp__ADC0EN
' and exposed as a Boolean property.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__ADC0EN
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__ADC0EN)
            Me.ParamText = "ADC0 /EN"
        End Sub

        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            Select Case CInt(Val(value))
                Case 0
                    Return "OFF"
                ' C0Upp__ADC0EN returns bit 15 unshifted, as 0 or 32768, so 32768 shows ON just as
                ' an entered 1 does.
                Case 1, 32768
                    Return "ON"
                Case Else
                    Return "??"
            End Select
        End Function

        Public Property ADC0EN() As Boolean
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Boolean)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                ' Input is limited to 0 and 1 even though a parsed value can be 32768.
                Return New DALDATOR.Core.Structures.RangeF(0, 1)
            End Get
        End Property

    End Class
End Namespace
