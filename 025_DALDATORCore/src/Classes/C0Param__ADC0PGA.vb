' Presents the ADC0 gain code of the C0 register as a parameter backed by C0Upp__ADC0PGA. The code
' steps the gain by doubling, from 1 at code 0 to 512 at code 9, and the display texts name each
' step.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__ADC0PGA
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__ADC0PGA)
            Me.ParamText = "ADC0 /GAIN"
        End Sub

        ''' <summary>
        ''' Leaves ParamText unset and keeps the caller's UPP.
        ''' </summary>
        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            ' The parser returns bits 0-3 as 0-15, so codes 10-15 can come back from the device
            ' and display as "??".
            Select Case CInt(Val(value))
                Case 0
                    Return "1. Buffer of negative input is bypassed"
                Case 1
                    Return "2"
                Case 2
                    Return "4 (default value). Enables the in-amp"
                Case 3
                    Return "8"
                Case 4
                    Return "16"
                Case 5
                    Return "32"
                Case 6
                    Return "64 (maximum PGA gain setting)"
                Case 7
                    Return "128 (extra gain implemented digitally)"
                Case 8
                    Return "256"
                Case 9
                    Return "512"
                Case Else
                    Return "??"
            End Select
        End Function

        Public Property ADC0PGA() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                ' Codes 0-9 fit in the four low bits that C0Upp__ADC0PGA writes.
                Return New DALDATOR.Core.Structures.RangeF(0, 9)
            End Get
        End Property

    End Class
End Namespace
