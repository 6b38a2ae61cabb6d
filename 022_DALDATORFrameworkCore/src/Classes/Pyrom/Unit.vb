' Reads and writes a pyrometer's temperature unit with the "fh" command, grouped under PyromFunc.
' Value converts between the device answer and TempUnit through the inherited ReadValue and
' WriteValue. The range hooks are empty.
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom
    Public Class Unit
        Inherits Param
        Implements IUnit

        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, ParamName.Unit, ParamGroup.PyromFunc)
            Me.BaseClass.SetClassType(GetType(Unit))
        End Sub

        ''' <summary>
        ''' Reports the parameter as available without a device query.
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
            'fh
            Dim vProtocol As IProtocol = Send("fh")
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    ' On Ok, Basics.GetEnumFromUnit maps the answer text to a TempUnit. Err and
                    ' every other result fall through to -1.
                    Return Basics.GetEnumFromUnit(vProtocol.Answer)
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
            ' Sends "fh1" for TempUnit.F and "fh0" for any other value. An Err answer throws, so
            ' the base keeps the old value and reports the error.
            Dim vProtocol As IProtocol = Send("fh" & IIf(value = TempUnit.F, "1", "0"))
            Select Case vProtocol.Result
                Case CHECKRESULT.Ok
                    'do nothing
                Case CHECKRESULT.Err
                    Throw New Exception("Error writing value")
                ' Results other than Ok and Err are ignored, just like Ok.
                Case Else
                    'do nothing
            End Select
        End Sub

        Public Shadows Property Value As TempUnit Implements IUnit.Value
            Get
                ' Val turns the read result into a number before the cast, so a failed read's -1
                ' arrives as TempUnit value -1 rather than as an exception.
                Return CType(Val(ReadValue()), TempUnit)
            End Get
            Set(value As TempUnit)
                ' The TempUnit is passed to WriteValue boxed as an Object.
                WriteValue(value)
            End Set
        End Property

        Public Property IsC As Boolean Implements IUnit.IsC
            Get
                Return False
            End Get
            Set(value As Boolean)
                'do nothing
            End Set
        End Property

        Public Property IsF As Boolean Implements IUnit.IsF
            Get
                Return False
            End Get
            Set(value As Boolean)
                'do nothing
            End Set
        End Property
    End Class

End Namespace
