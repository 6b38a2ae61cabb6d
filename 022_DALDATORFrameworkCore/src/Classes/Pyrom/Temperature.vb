' Exposes the measured temperature as a read-only Single, grouped under PyromFunc. Value calls the
' inherited ReadValue, and DoReadValue sends "ms" and decodes the answer as a string. The range
' and write hooks are empty.
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom


    Public Class Temperature
        Inherits Param
        Implements ITemperature


        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, ParamName.Temperature, ParamGroup.PyromFunc)
            BaseClass.SetClassType(GetType(Temperature))
        End Sub

        ''' <summary>
        ''' Reports the parameter as available without asking the device.
        ''' </summary>
        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DoReadRange() As Range
            'not used
        End Function

        Protected Overrides Function DoReadValue() As Object
            'ms
            Dim vProtocol As IProtocol = Send("ms")
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    ' On Ok the answer is decoded as a string from position (1, 2), with "00" as
                    ' the default text. Err and all other results reach the -1 below.
                    Return Basics.DecodeValue(vProtocol.Answer, New Position(1, 2), CODING.String, 1, FLAGs.None, "00")
                Case CHECKRESULT.Err
                    '- do nothing
                Case Else
                    '- do nothing
            End Select
            Return -1
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            'not validated
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            'not validated
        End Sub

        Public ReadOnly Property Value As Single Implements ITemperature.Value
            Get
                ' The decoded text is converted to Single here, so a non-numeric answer throws in
                ' this getter, while a failed read arrives as -1.0.
                Return CType(ReadValue(), Single)
            End Get
        End Property
    End Class

End Namespace
