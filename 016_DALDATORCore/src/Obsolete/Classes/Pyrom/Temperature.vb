Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Obsolete.Classes.Pyrom
''' <summary>
''' Class for Temperature
''' </summary>
Public Class Temperature
    Inherits Obsolete.Classes.Param
    Implements ITemperature


    ''' <summary>
    ''' Constructor for Temperature class
    ''' </summary>
    Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
        MyBase.New(vDeviceImpl, Enums.ParamName.Temperature, Enums.ParamGroup.PyromFunc)
        BaseClass.SetClassType(GetType(Temperature))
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
        ' Sends the "ms" command. Pulsar4.GetCMD shows that for some devices this command takes a
        ' channel suffix.
        Dim vProtocol As INTERFACEs.IProtocol = Send("ms")
        Select Case vProtocol.Result
            Case CHECKRESULT.Ok
                ' Parses the answer with Basics.DecodeValue, using fixed position, coding and
                ' default arguments.
                Return Core.Classes.Basics.DecodeValue(vProtocol.Answer, New Core.Classes.Position(1, 2), CODING.String, 1, FLAGs.None, "00")
            Case Else
                ' Any result other than Ok gives -1, so a caller receives -1 instead of an
                ' exception when the read fails.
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

    End Sub

    ''' <summary>
    ''' Gets current value of the Temperature
    ''' </summary>
    ReadOnly Property Value() As Single Implements ITemperature.Value
        Get
            ' Each get calls ReadValue. The Object result is converted to Single implicitly:
            ' Nothing gives 0, and a non-numeric string throws InvalidCastException.
            Return ReadValue()
        End Get
    End Property
End Class
End Namespace
