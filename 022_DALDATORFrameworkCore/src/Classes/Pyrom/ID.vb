' Reads the device's ID parameter, grouped under Properties, by sending the "ve" command and
' decoding the answer as a string. Both Device and Value call the inherited ReadValue, and
' DoReadValue holds the exchange with the device. The range and write hooks do nothing, because
' the ID is only read.
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom

    Public Class ID
        Inherits Param
        Implements IID


        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, DALDATOR.Core.Obsolete.Enums.ParamName.ID, DALDATOR.Core.Obsolete.Enums.ParamGroup.Properties)
            SetClassType(GetType(ID))
        End Sub


        ''' <summary>
        ''' Reports the parameter as available without querying the device.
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
            Dim vProtocol As IProtocol = MyBase.Send("ve")
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    ' On an Ok result the answer is decoded as a string from position (1, 2), with
                    ' "00" as the default text. Err and every other result fall through to the -1
                    ' below.
                    Return Basics.DecodeValue(vProtocol.Answer, New Position(1, 2), CODING.String, 1, FLAGs.None, "00")
                Case CHECKRESULT.Err
                    '- do nothing
                Case Else
                    '- do nothing
            End Select
            Return -1
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            'not used
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            'as ID is'nt writte able every value is accepted
        End Sub


        Public ReadOnly Property Device As DEVICE Implements IID.Device
            Get
                ' The raw ID goes through Val and is cast to DEVICE, so a failed read's -1 becomes
                ' DEVICE value -1 rather than an exception.
                Return CType(Val(ReadValue()), DEVICE)
            End Get
        End Property

        Public ReadOnly Property Value As String Implements IID.Value
            Get
                ' A failed read gives the text "-1" here, because the boxed Integer -1 is
                ' converted to a string.
                Return CType(ReadValue(), String)
            End Get
        End Property

    End Class

End Namespace
