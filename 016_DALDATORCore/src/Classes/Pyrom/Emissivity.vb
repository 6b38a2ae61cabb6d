' Models a pyrometer's emissivity as a read/write parameter on top of Param, which supplies the
' begin/end events, change detection and error routing. The device holds the value in tenths as a
' decimal string. Reads send "em" and divide the answer by 10, and writes multiply by 10 before
' sending. The range comes from the "em?" query, and a fixed 10..100 is used when that query
' fails. A range written here is only stored locally and is never sent to the device.
Imports System.Math
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Obsolete.INTERFACEs

Namespace Classes.Pyrom
  Public Class Emissivity
    Inherits Param
    Implements IEmissivity

#Region "Constructors"


    Public Sub New(ByVal vDeviceImpl As IDevice)
      MyBase.New(vDeviceImpl, Enums.ParamName.Emissivity, Enums.ParamGroup.PyromFunc)
      SetClassType(GetType(Emissivity))
    End Sub

#End Region

#Region "New Procs"

    Private _vRange As Range
    ''' <summary>
    ''' Last good reading in tenths; returned by DoReadValue when the result is neither Ok nor Err.
    ''' </summary>
    Private _value As Int32

#End Region

#Region "Implements Subs and functions for Emissivity class"


    Protected Overrides ReadOnly Property DoAvailable() As Boolean
      Get
        Return True
      End Get
    End Property

    Protected Overrides Function DoReadRange() As Range

      Dim p As IProtocol = Send("em?")

      Select Case p.Result
        Case CHECKRESULT.Ok
          Dim min As Int32 = DecodeValue(p.Answer, New Position(1, 4), CODING.Dec, 1, FLAGs.None, "0")
          Dim max As Int32 = DecodeValue(p.Answer, New Position(5, 4), CODING.Dec, 1, FLAGs.None, "0")

          Return New Range(min, max)

        Case Else
          ' Any result other than Ok, including Err, falls back to 10..100 rather than raising an
          ' error.
          Return New Range(10, 100)
      End Select


    End Function

    Protected Overrides Function DoReadValue() As Object

      Dim p As IProtocol = Send("em")
      Select Case p.Result
        Case CHECKRESULT.Ok
          ' The raw tenths are kept so later non-Ok, non-Err results can still return a number;
          ' e.g. answer "950" stores 950 and returns 95.
          _value = CInt(CDbl(p.Answer))
          Return Val(CDbl(p.Answer) / 10)
        Case CHECKRESULT.Err
          Return -1
        Case Else
          ' Before the first Ok reply _value is still 0, so this branch returns 0.
          Return Val(_value / 10)
      End Select


    End Function

    Protected Overrides Sub DoWriteRange(ByVal value As Range)
      ' Only kept in this class's own field; no command reaches the device.
      _vRange = value
    End Sub

    Protected Overrides Sub DoWriteValue(ByVal value As Object)

      ' The value is scaled to tenths before encoding, e.g. 95 becomes 950 and is sent as "em"
      ' plus that number encoded with width 4.
      value = "em" & EncodeValue(CInt(Val(value) * 10), 1, CODING.Dec, 4)

      Dim p As IProtocol = Send(CStr(value))

      Select Case p.Result
        Case CHECKRESULT.Ok
        Case CHECKRESULT.Err
          ' Param.WriteValue catches this and passes it to SetError, so its cached value and
          ' change event are skipped.
          Throw New Exception("Error writting value")
      End Select
    End Sub


#End Region

#Region "IMPLEMENTS Properties"

    Public ReadOnly Property Range() As Range Implements IEmissivity.Range
      Get
        Range = ReadRange()
      End Get
    End Property
    Public Property Value() As Single Implements IEmissivity.Value
      Get
        ' Param.ReadValue returns Nothing after an error, which converts to 0 here.
        Value = ReadValue()
      End Get
      Set(ByVal value As Single)
        WriteValue(value)
      End Set
    End Property

#End Region


  End Class
End Namespace
