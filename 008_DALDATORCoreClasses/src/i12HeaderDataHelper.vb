''' <summary>
''' Wraps an i12HeaderData so its fields can be shown as read-only properties, grouped by the
''' Category attribute into a general group and one group per device #1 to #3. Device properties
''' return text: "&lt;null&gt;" when no header is wrapped or the header holds fewer devices than the
''' group's number, limits formatted with two decimals, and the other fields as the header gives
''' them. The device-3 limits also map the exact value 10000 to Nothing. Every device property goes
''' through the private IsNull check, and the widening conversion hands back the wrapped header.
''' </summary>
Public Class i12HeaderDataHelper

  ''' <summary>
  ''' The constructor accepts Nothing here, and every property checks for that before reading the
  ''' header.
  ''' </summary>
  Friend _i12HeaderData As i12HeaderData

  Public Sub New(ByVal i12HeaderData As i12HeaderData)
    _i12HeaderData = i12HeaderData
  End Sub

#Region " Properties "
  ''' <summary>
  ''' The single-space category keeps these general properties in a group of their own, separate
  ''' from the numbered device groups.
  ''' </summary>
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property DevicesNrs() As Integer
    Get
      ' Unlike the device properties, these have no placeholder; with no header they return the
      ' default value of their type.
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.DevicesNrs
    End Get
  End Property
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property Count() As Long
    Get
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.Count
    End Get
  End Property
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property StartDate() As Date
    Get
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.StartDate
    End Get
  End Property
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property EndDate() As Date
    Get
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.EndDate
    End Get
  End Property
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property Channel2Flag() As Enums.i12Channel2Flag
    Get
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.Channel2Flag
    End Get
  End Property
  <System.ComponentModel.Category(" ")> _
  Public ReadOnly Property i12Format() As Enums.FileFormat
    Get
      If _i12HeaderData Is Nothing Then Return Nothing
      Return _i12HeaderData.i12Format
    End Get
  End Property

#Region "    #1"
  ''' <summary>
  ''' IsNull compares only against DevicesNrs, so once a header is present, device 1 shows values
  ''' unless DevicesNrs is below 1.
  ''' </summary>
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_Name() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.Name(1)
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_SerialNr() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.SerialNr(1)
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_Maximum() As String
    Get
      If IsNull(1) Then Return "<null>"
      ' Uses two decimals in the current culture. For example, 12.5 becomes "12.50" and 1500
      ' becomes "1500.00".
      Return _i12HeaderData.Maximum(1).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_Minimum() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.Minimum(1).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_Address() As String
    Get
      If IsNull(1) Then Return "<null>"
      ' Address, Unit, T90 and Tcl are returned exactly as the header gives them, with no
      ' formatting.
      Return _i12HeaderData.Address(1)
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
     Public ReadOnly Property dvc1_Unit() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.Unit(1)
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
     Public ReadOnly Property dvc1_T90() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.T90(1)
    End Get
  End Property
  <System.ComponentModel.Category("#1")> _
  Public ReadOnly Property dvc1_Tcl() As String
    Get
      If IsNull(1) Then Return "<null>"
      Return _i12HeaderData.Tcl(1)
    End Get
  End Property
#End Region

#Region "     #2"

  ''' <summary>
  ''' With DevicesNrs = 1, IsNull(2) is true, so every device-2 property shows "&lt;null&gt;".
  ''' </summary>
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_Name() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Name(2)
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_SerialNr() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.SerialNr(2)
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_Maximum() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Maximum(2).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_Minimum() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Minimum(2).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_Address() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Address(2)
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
     Public ReadOnly Property dvc2_Unit() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Unit(2)
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
     Public ReadOnly Property dvc2_T90() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.T90(2)
    End Get
  End Property
  <System.ComponentModel.Category("#2")> _
  Public ReadOnly Property dvc2_Tcl() As String
    Get
      If IsNull(2) Then Return "<null>"
      Return _i12HeaderData.Tcl(2)
    End Get
  End Property
#End Region

#Region "     #3"

  ''' <summary>
  ''' This is the last group, so no more than three devices are shown even when DevicesNrs is
  ''' larger.
  ''' </summary>
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_Name() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.Name(3)
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_SerialNr() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.SerialNr(3)
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_Maximum() As String
    Get
      If IsNull(3) Then Return "<null>"
      ' Unlike devices 1 and 2, a device-3 Maximum of exactly 10000 yields Nothing instead of
      ' "10000.00". This check comes after IsNull, so a missing device still shows "<null>".
      If _i12HeaderData.Maximum(3) = 10000.0F Then Return Nothing
      Return _i12HeaderData.Maximum(3).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_Minimum() As String
    Get
      If IsNull(3) Then Return "<null>"
      ' Applies the same exact-value check to the device-3 Minimum.
      If _i12HeaderData.Minimum(3) = 10000.0F Then Return Nothing
      Return _i12HeaderData.Minimum(3).ToString("0.00")
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_Address() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.Address(3)
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
   Public ReadOnly Property dvc3_Unit() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.Unit(3)
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
     Public ReadOnly Property dvc3_T90() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.T90(3)
    End Get
  End Property
  <System.ComponentModel.Category("#3")> _
  Public ReadOnly Property dvc3_Tcl() As String
    Get
      If IsNull(3) Then Return "<null>"
      Return _i12HeaderData.Tcl(3)
    End Get
  End Property
#End Region

#End Region

  ''' <summary>
  ''' For example, with DevicesNrs = 2, IsNull(3) is true while IsNull(1) and IsNull(2) are false.
  ''' Numbers below 1 are not rejected here.
  ''' </summary>
  Private ReadOnly Property IsNull(ByVal dNrs As Integer) As Boolean
    Get
      If _i12HeaderData Is Nothing Then Return True
      If dNrs > _i12HeaderData.DevicesNrs Then Return True
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Lets a helper be used wherever an i12HeaderData is expected. It returns the very instance it
  ''' wraps, or Nothing, and it reads obj's field directly, so obj itself must not be Nothing.
  ''' </summary>
  Public Shared Widening Operator CType(ByVal obj As i12HeaderDataHelper) As i12HeaderData
    Return obj._i12HeaderData
  End Operator

End Class
