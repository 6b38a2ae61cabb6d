' Exposes a pyrometer's measured temperature as a read-only parameter on top of Param. Each access
' sends "ms" and decodes the reply. The range and write hooks do nothing.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Obsolete.INTERFACEs


Namespace Classes.Pyrom
  Public Class Temperature
    Inherits Param
    Implements ITemperature

#Region "Constructors"


    Public Sub New(ByVal vDeviceImpl As IDevice)
      MyBase.New(vDeviceImpl, Enums.ParamName.Temperature, Enums.ParamGroup.PyromFunc)
      SetClassType(GetType(Temperature))

    End Sub

#End Region


#Region "Implements Subs and functions for Temperature class"

    Protected Overrides ReadOnly Property DoAvailable() As Boolean
      Get
        Return True
      End Get
    End Property


    Protected Overrides Function DoReadRange() As Range
      ' Range is a structure, so Nothing yields its default value, which ReadRange then compares
      ' with the cached range.
      Return Nothing
    End Function
    Protected Overrides Function DoReadValue() As Object

      Dim p As IProtocol = Send("ms")
      Select Case p.Result
        Case CHECKRESULT.Ok
          ' Decodes the reply as string-coded data at Position(1, 2), with "00" as the default.
          Return DecodeValue(p.Answer, New Position(1, 2), CODING.String, 1, FLAGs.None, "00")
        Case Else
          ' Any non-Ok result, including Err, yields -1 rather than an exception.
          Return -1
      End Select

    End Function
    Protected Overrides Sub DoWriteRange(ByVal value As Range)

    End Sub
    Protected Overrides Sub DoWriteValue(ByVal value As Object)

    End Sub

#End Region


#Region "IMPLEMENTS Properties"
    Public ReadOnly Property Value() As Single Implements ITemperature.Value
      Get
        ' Every access sends a fresh "ms" query; the Object result is converted to Single.
        Value = ReadValue()
      End Get
    End Property

#End Region

  End Class
End Namespace
