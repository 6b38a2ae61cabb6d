' Presents the ADC0 channel-select field of the C0 register as a parameter. It ties a device to a
' C0Upp__ADC0CH that parses and encodes the field, turns a numeric code into the text for its
' channel pair, and limits input to 0-9. Reads and writes of the value go through the base class's
' ParamValueToObject.
Imports DALDATOR.Core.UPP

Namespace Classes

    Public Class C0Param__ADC0CH
        Inherits C0Param_core

        Sub New(device As DaldatorDevice)
            MyBase.New(device, New C0Upp__ADC0CH)
            Me.ParamText = "ADC0 /CH"
        End Sub

        ''' <summary>
        ''' Unlike the one-argument constructor, this one leaves ParamText unset and uses whatever
        ''' UPP the caller supplies.
        ''' </summary>
        Sub New(device As DaldatorDevice, upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            ' Val takes the leading number of the value's text, so an integer and its string form
            ' select the same case. The parser can return 0-15 from the four register bits, and
            ' codes 10-15 show "??".
            Select Case CInt(Val(value))
                Case 0
                    Return "ADC0/ADC1 (differential mode)."
                Case 1
                    Return "ADC0/ADC5 (single-ended mode)."
                Case 2
                    Return "ADC1/ADC5 (single-ended mode)."
                Case 3
                    Return "VREF+, VREF−. Note: This is the reference selected by the ADC0REF bits."
                Case 4
                    Return "Not used. This bit combination is reserved for future functionality and should not be written."
                Case 5
                    Return "ADC2/ADC3 (differential mode)."
                Case 6
                    Return "ADC2/ADC5 (single-ended mode)."
                Case 7
                    Return "ADC3/ADC5 (single-ended mode)."
                Case 8
                    Return "internal short to ADC1."
                Case 9
                    Return "internal short to ADC1."
                Case Else
                    Return "??"
            End Select
        End Function

        Public Property ADC0CH() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As DALDATOR.Core.Structures.RangeF
            Get
                ' These bounds match the codes that GetValueDisplayText names.
                Return New DALDATOR.Core.Structures.RangeF(0, 9)
            End Get
        End Property

    End Class
End Namespace
