' A temperature-range parameter whose hooks all do nothing, so reading its range through
' Param.ReadRange returns the default Range value. It raises the range-changed event only if that
' default differs from the cached range. It is filed under the Properties group, unlike the other
' pyrometer parameters here, which use PyromFunc.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Classes.Pyrom
  Public Class TemperatureRange
    Inherits Param
    Implements ITemperatureRange


#Region "Constructors"


    Public Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
      MyBase.New(vDeviceImpl, Enums.ParamName.TemperatureRange, Enums.ParamGroup.Properties)
      SetClassType(GetType(TemperatureRange))
    End Sub


#End Region


#Region "Implements Subs and functions for Temperature Range class"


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

    Public ReadOnly Property Range() As Range Implements ITemperatureRange.Range
      Get
        ' Each read goes through ReadRange, so begin/end events fire even though DoReadRange
        ' returns only the default Range.
        Range = ReadRange()
      End Get
    End Property

#End Region

  End Class
End Namespace
