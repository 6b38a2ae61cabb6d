' Exposes a pyrometer's temperature unit as a device parameter. This class supplies the read and
' write steps that the base parameter class calls, and both steps send the "fh" command through
' Send and then check the protocol result. Value goes through the base class's ReadValue and
' WriteValue, while the range hooks do nothing.
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Obsolete.Classes.Pyrom
''' <summary>
''' Class for Unit
''' </summary>
Public Class Unit
    Inherits Obsolete.Classes.Param
    Implements INTERFACEs.IUnit


    ''' <summary>
    ''' Constructor for Unit class
    ''' </summary>
    Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
        MyBase.New(vDeviceImpl, Enums.ParamName.Unit, Enums.ParamGroup.PyromFunc)
        BaseClass.SetClassType(GetType(Unit))
    End Sub

    ''' <summary>
    ''' Checks if Param is available
    ''' </summary>
    Protected Overrides ReadOnly Property DoAvailable() As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Reads range
    ''' </summary>
    Protected Overrides Function DoReadRange() As Structures.Range

    End Function
    ''' <summary>
    ''' Reads value
    ''' </summary>
    Protected Overrides Function DoReadValue() As Object
        Dim vProtocol As INTERFACEs.IProtocol = Send("fh")
        Select Case vProtocol.Result
            Case CHECKRESULT.Ok
                ' The raw answer text is passed to GetEnumFromUnit to be turned into a unit. On
                ' any result other than Ok, the method returns -1 instead.
                Return Core.Classes.Pyrometry.Basics.GetEnumFromUnit(vProtocol.Answer)
            Case Else
                Return -1
        End Select
    End Function
    ''' <summary>
    ''' Write range of this class
    ''' </summary>
    Protected Overrides Sub DoWriteRange(ByVal value As Structures.Range)

    End Sub
    ''' <summary>
    ''' Write value of this class
    ''' </summary>
    Protected Overrides Sub DoWriteValue(ByVal value As Object)
        ' Any value equal to TempUnit.F sends "fh1"; every other value, including C, sends "fh0".
        Dim vProtocol As INTERFACEs.IProtocol = Send("fh" & IIf(value = TempUnit.F, "1", "0"))

        Select Case vProtocol.Result
            Case CHECKRESULT.Ok
            ' Only an explicit Err result raises an exception; any other non-Ok result returns
            ' quietly, as if the write had worked.
            Case CHECKRESULT.Err
                Throw New System.InvalidOperationException("Device rejected the unit write command.")
        End Select
    End Sub

    ''' <summary>
    ''' Get/set current unit of the Temperature
    ''' </summary>
    Property Value() As TempUnit Implements INTERFACEs.IUnit.Value
        Get
            ' Val turns the read result into a number before the cast. A failed read's -1
            ' therefore comes out as TempUnit value -1 and does not raise an exception.
            Return CType(Val(ReadValue()), TempUnit)
        End Get
        Set(ByVal value As TempUnit)
            WriteValue(value)
        End Set
    End Property

    Property IsC() As Boolean Implements INTERFACEs.IUnit.IsC
        Get
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Property IsF() As Boolean Implements INTERFACEs.IUnit.IsF
        Get
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
End Class
End Namespace
