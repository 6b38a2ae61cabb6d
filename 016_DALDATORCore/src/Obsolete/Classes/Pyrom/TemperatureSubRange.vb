Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Obsolete.Classes.Pyrom
''' <summary>
''' Class for TemperatureSubRange
''' </summary>
Public Class TemperatureSubRange
    Inherits Obsolete.Classes.Param
    Implements ITemperatureSubRange


    ''' <summary>
    ''' Constructor for TemperatureSubRange class
    ''' </summary>
    Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
        ' Registered in the PyromFunc group, while TemperatureRange uses Properties.
        MyBase.New(vDeviceImpl, Enums.ParamName.TemperatureSubRange, Enums.ParamGroup.PyromFunc)
        BaseClass.SetClassType(GetType(TemperatureSubRange))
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
        ' Always Nothing, so reading Range returns whatever ReadRange makes of a Nothing result.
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
    ''' Get/set the temperature sub range
    ''' </summary>
    Property Range() As Structures.Range Implements ITemperatureSubRange.Range
        Get
            Return ReadRange()
        End Get
        Set(ByVal value As Structures.Range)
            ' Writes go to WriteRange. DoWriteRange in this class is empty and sends nothing to
            ' the device.
            WriteRange(value)
        End Set
    End Property
End Class
End Namespace
