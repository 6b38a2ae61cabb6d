' Declares the temperature sub-range parameter, grouped under PyromFunc, with no command sent to
' the device. DoReadRange returns a new default Range, DoReadValue returns Nothing, and the write
' hooks ignore their input.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom


    Public Class TemperatureSubRange
        Inherits Param
        Implements ITemperatureSubRange


        Sub New(vDeviceImpl As IDevice)
            MyBase.New(vDeviceImpl, ParamName.TemperatureSubRange, ParamGroup.PyromFunc)
            BaseClass.SetClassType(GetType(TemperatureSubRange))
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
        ''' Shadows the base Range member. Reads go through ReadRange and writes go through
        ''' WriteRange.
        ''' </summary>
        Public Shadows Property Range As Range Implements ITemperatureSubRange.Range
            Get
                Return ReadRange()
            End Get

            Set(value As Range)
                ' The assigned range is handed to WriteRange. DoWriteRange in this class keeps
                ' nothing, so the class itself stores no assigned value.
                WriteRange(value)
            End Set
        End Property
    End Class

End Namespace
