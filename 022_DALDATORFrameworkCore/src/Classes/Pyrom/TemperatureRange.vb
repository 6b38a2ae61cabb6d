' Declares the temperature range parameter, grouped under Properties, with no exchange with the
' device. DoReadRange returns a new default Range, DoReadValue returns Nothing, and both write
' hooks ignore their input.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom
    Public Class TemperatureRange
        Inherits Param
        Implements ITemperatureRange


        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, ParamName.TemperatureRange, ParamGroup.Properties)
            BaseClass.SetClassType(GetType(TemperatureRange))
        End Sub

        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DoReadRange() As Range
            Return New Range()
        End Function


        Protected Overrides Function DoReadValue() As Object
            Return Nothing
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            'not validated
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            'not validated
        End Sub

        ''' <summary>
        ''' Shadows the base Range member and calls ReadRange on each access. No range is stored in
        ''' this class.
        ''' </summary>
        Public ReadOnly Shadows Property Range As Range Implements ITemperatureRange.Range
            Get
                Return ReadRange()
            End Get
        End Property

    End Class

End Namespace
