' Exposes a pyrometer's emissivity through the shared Param read and write cycle, using the
' command "em?" for the range and "em" for the value. On the wire the value is in tenths: the
' device's number is divided by 10 when read and multiplied by 10 before it is sent. The class
' keeps its own last value, so an undefined reply returns the previous reading instead of failing.
Namespace Obsolete.Classes.Pyrom

    Public Class Emissivity
        Inherits Param
        Implements IEmissivity

#Region "Emissivity"

        Sub New(vDeviceImpl As INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, Enums.ParamName.Emissivity, Enums.ParamGroup.PyromFunc)

            With CType(BaseClass, Core.Classes.DALDATORErrorClass)
                .SetClassType(GetType(Emissivity))
            End With
        End Sub

        ''' <summary>
        ''' These are separate from the base class fields of the same name. _value backs undefined
        ''' replies, and _vRange only records what DoWriteRange is given.
        ''' </summary>
        Private _vRange As Structures.Range
        Private _value As Object

#End Region

#Region "Param"

        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

#End Region

#Region "Param"

        Protected Overrides Function DoReadRange() As Core.Structures.Range
            Dim vResult = Send("em?")

            Select Case vResult.Result
                Case Core.Enums.CHECKRESULT.Ok
                    ' The minimum and maximum are decimal numbers taken from the answer at
                    ' Position(1, 4) and Position(5, 4), with "0" as the default text.
                    Dim vMin As Integer = Core.Classes.Basics.DecodeValue(vResult.Answer, New Core.Classes.Position(1, 4), Core.Enums.CODING.Dec, 1, Core.Enums.FLAGs.None, "0")
                    Dim vMax As Integer = Core.Classes.Basics.DecodeValue(vResult.Answer, New Core.Classes.Position(5, 4), Core.Enums.CODING.Dec, 1, Core.Enums.FLAGs.None, "0")
                    Return New Structures.Range(vMin, vMax)

                Case Else 'Enums.CHECKRESULT.Err
                    ' Any reply other than Ok falls back to a fixed 10..100 range and raises no
                    ' error.
                    Return New Structures.Range(10, 100)
            End Select
        End Function

        Protected Overrides Function DoReadValue() As Object
            Dim vResult = Send("em")

            Select Case vResult.Result
                Case Core.Enums.CHECKRESULT.Ok
                    ' An answer of 955 becomes 95.5.
                    _value = Val(vResult.Answer / 10)
                    Return _value
                Case Core.Enums.CHECKRESULT.Err
                    _value = -1
                    Return -1
                ' An undefined reply repeats the last cached value, which is Nothing before any
                ' read has succeeded.
                Case Else 'Enums.CHECKRESULT.Undefined
                    Return _value
            End Select
        End Function

        Protected Overrides Sub DoWriteRange(value As Core.Structures.Range)
            ' The range is only stored here; no command goes to the device.
            _vRange = value
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            ' The value is scaled by 10 before CInt rounds it, so 95.5 becomes 955.
            Dim vWritten As Object = value
            value = "em" & Core.Classes.Basics.EncodeValue(CInt(Val(value) * 10), 1, Core.Enums.CODING.Dec, 4)
            Dim vResult = Send(value)

            Select Case vResult.Result
                Case Core.Enums.CHECKRESULT.Ok
                Case Core.Enums.CHECKRESULT.Err
                    ' Thrown to WriteValue in the base class, which reports it and skips its own
                    ' cache update and change event.
                    Throw New Exception("Error writting value")
            End Select
            ' Any result other than Err, including an undefined one, counts as written.
            _value = vWritten
        End Sub

#End Region

        ''' <summary>
        ''' Each access queries the device again.
        ''' </summary>
        Public ReadOnly Property Range As DALDATOR.Core.Structures.Range Implements IEmissivity.Range
            Get
                Return ReadRange()
            End Get
        End Property

        Public Property Value As Single Implements IEmissivity.Value
            Get
                Return ReadValue()
            End Get
            Set(value As Single)
                WriteValue(value)
            End Set
        End Property

    End Class

End Namespace
