Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Obsolete.Classes.Pyrom
''' <summary>
''' Class for TemperatureRange
''' </summary>
Public Class TemperatureRange
    Inherits Obsolete.Classes.Param
    Implements ITemperatureRange


    ''' <summary>
    ''' Constructor for TemperatureRange class
    ''' </summary>
    Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
        ' Registered in the Properties group, while TemperatureSubRange uses PyromFunc.
        MyBase.New(vDeviceImpl, Enums.ParamName.TemperatureRange, Enums.ParamGroup.Properties)
        BaseClass.SetClassType(GetType(TemperatureRange))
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
        ' Always Nothing, because no command is sent to read the range.
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads value
    ''' </summary>
    Protected Overrides Function DoReadValue() As Object

        ' Always Nothing. This parameter exposes only a range, not a value.
        Return Nothing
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
    ''' Gets the temperature range
    ''' </summary>
    ReadOnly Property Range() As Structures.Range Implements ITemperatureRange.Range
        Get
            ' Read-only, so nothing in this class calls WriteRange.
            Return ReadRange()
        End Get
    End Property

End Class
End Namespace
