' Models a pyrometer's emissivity parameter, grouped under PyromFunc. Reads send "em" for the
' current value and "em?" for the allowed range. Writes send "em" followed by the encoded number.
' The public Range and Value properties reach these through the inherited ReadRange, ReadValue and
' WriteValue. A failed value read gives -1, a failed range read falls back to 10..100, and only an
' Err answer to a write throws.
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom

    Public Class Emissivity
        Inherits Param
        Implements IEmissivity


        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, ParamName.Emissivity, ParamGroup.PyromFunc)
            BaseClass.SetClassType(GetType(Emissivity))
        End Sub

        Private _vRange As Range

        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DoReadRange() As Range
            'em?
            Const vMinDefault = 10
            Const vMaxDefault = 100
            Dim vProtocol As IProtocol = Send("em?")
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    ' Both bounds come from a single "em?" answer, so one exchange fills the whole
                    ' Range.
                    Dim vMin = CType(Basics.DecodeValue(vProtocol.Answer, New Position(1, 4), CODING.Dec, 1, FLAGs.None, "0"), Integer)
                    Dim vMax = CType(Basics.DecodeValue(vProtocol.Answer, New Position(5, 4), CODING.Dec, 1, FLAGs.None, "0"), Integer)
                    Return New Range(vMin, vMax)
                Case CHECKRESULT.Err
                    ' If no usable answer comes back, the range defaults to 10 through 100 instead
                    ' of signalling an error.
                    Return New Range(vMinDefault, vMaxDefault)
                Case Else
                    Return New Range(vMinDefault, vMaxDefault)
            End Select
        End Function

        Protected Overrides Function DoReadValue() As Object
            'em
            Dim vProtocol As IProtocol = Send("em")
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    ' The answer is scaled down by ten, e.g. "950" gives 950 / 10 = 95. A
                    ' non-numeric answer makes CDbl throw instead of returning -1.
                    Return Val(CDbl(vProtocol.Answer) / 10)
                Case CHECKRESULT.Err
                    ' Err and other non-Ok results are reported as -1.
                    Return -1
                Case Else
                    Return -1
            End Select
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            ' The value is only kept in the private field and nothing is sent to the device. The
            ' Range getter below does not read this field.
            _vRange = value
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            ' Val and then CInt turn the value into a whole number before it is encoded and
            ' appended to "em", e.g. 94.6 becomes 95. A value ending in .5 rounds to the nearest
            ' even number.
            value = "em" & Basics.EncodeValue(CStr(CInt(Val(value))), 10, CODING.Dec, 4)
            Dim vProtocol As IProtocol = Send(CStr(value))
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    'do nothing
                Case CHECKRESULT.Err
                    ' Only Err throws. Any other non-Ok result is ignored, so the write counts as
                    ' done.
                    Throw New Exception("Error writting value")
            End Select
        End Sub

        Public ReadOnly Property Range As Range Implements IEmissivity.Range
            Get
                ' Calls ReadRange on every access, and this class caches nothing.
                Return ReadRange()
            End Get
        End Property


        Public Shadows Property Value As Single Implements IEmissivity.Value
            Get
                Return CType(ReadValue(), Single)
            End Get
            Set(value As Single)
                WriteValue(value)
            End Set
        End Property

    End Class

End Namespace
