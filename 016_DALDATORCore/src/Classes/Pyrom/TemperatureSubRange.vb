' A temperature sub-range parameter whose range can be read and set through Param, while its hooks
' send nothing to the device. Setting a range caches it and raises the range-changed event.
' Reading replaces the cache with the default Range that DoReadRange returns.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Classes.Pyrom
  Public Class TemperatureSubRange
    Inherits Param
    Implements ITemperatureSubRange


#Region "Constructors"


    Public Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
      MyBase.New(vDeviceImpl, Enums.ParamName.TemperatureSubRange, Enums.ParamGroup.PyromFunc)
      SetClassType(GetType(TemperatureSubRange))

    End Sub


#End Region

#Region "Implements Subs and functions for Temperature SubRange class"

    Protected Overrides ReadOnly Property DoAvailable() As Boolean
      Get
        Return True
      End Get
    End Property


    Protected Overrides Function DoReadRange() As Range
      Return Nothing
    End Function
    Protected Overrides Function DoReadValue() As Object
      Return Nothing
    End Function
    Protected Overrides Sub DoWriteRange(ByVal value As Range)

    End Sub
    Protected Overrides Sub DoWriteValue(ByVal value As Object)

    End Sub
#End Region


#Region "IMPLEMENTS Properties"

    ''' <summary>
    ''' Setting the same range twice is skipped by WriteRange. After a set, a get returns the
    ''' default Range from DoReadRange rather than the value just written.
    ''' </summary>
    Public Shadows Property Range() As Range Implements ITemperatureSubRange.Range
      Get
        Return ReadRange()
      End Get
      Set(ByVal Value As Range)
        WriteRange(Value)
      End Set
    End Property

#End Region

  End Class


End Namespace
