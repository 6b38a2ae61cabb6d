' Presents the PGA output common-mode bit, bit 11 of the C0 register, as a two-way parameter
' backed by C0Upp__AMP_CM.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__AMP_CM
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__AMP_CM)
            Me.ParamText = "ADC0 /AMP_CM"
        End Sub

        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            Select Case CInt(Val(value))
                Case 0
                    Return "set the PGA output common-mode voltage to the PGA input common-mode voltage level"
                ' C0Upp__AMP_CM returns the bit unshifted, as 0 or 2048, so 2048 must show the
                ' same text as an entered 1.
                Case 1, 2048
                    Return "set the PGA output common-mode voltage to AVDD/2"
                Case Else
                    Return "??"
            End Select
        End Function

        Public Property AMP_CM() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                ' Input stays 0 or 1, and ToSend treats any nonzero value as setting the bit.
                Return New DALDATOR.Core.Structures.RangeF(0, 1)
            End Get
        End Property

    End Class
End Namespace
