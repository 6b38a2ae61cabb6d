' Group-heading rows in a parameter list. A base class has no device value and renders a dashed
' banner with a label. Two subclasses title that banner "OUT n" or "SP n" and take their upper
' bound from the hardware state's output count or SP1 count. A heading built with number 0 becomes
' an empty spacer row. doLoadParam builds its own success response and doUploadParam returns
' Nothing. A heading is supported only on device ID 45, with sensor number 0, an ANALOG8 variant,
' and a group number not above OutputMax.
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DaldatorParam_Group_OUT
    Inherits DaldatorParam_Group
    Public Sub New(ByVal device As DaldatorDevice)
      ' Empty text and number 0 turn this instance into a blank spacer row through _leereZeile.
      MyBase.New(device, "", 0)
    End Sub
    Public Sub New(ByVal device As DaldatorDevice, ByVal nOUT As Integer)
      ' Example: nOUT = 3 gives the label "OUT3" and group number 3, which ParamSupported checks
      ' against OutCnt.
      MyBase.New(device, String.Format("OUT{0}", nOUT), nOUT)
    End Sub
    Public Overrides ReadOnly Property OutputMax() As Integer
      Get
        ' Upper bound for ParamSupported: heading OUT n is shown only while n <= OutCnt.
        Return DaldatorDevice.DeviceHwSate.uppData_sc.OutCnt
      End Get
    End Property
  End Class
  Public Class DaldatorParam_Group_SP1
    Inherits DaldatorParam_Group
    Public Sub New(ByVal device As DaldatorDevice, ByVal nSP As Integer)
      ' Example: nSP = 2 gives the label "SP2", which is supported only while Sp1Cnt is at least
      ' 2.
      MyBase.New(device, String.Format("SP{0}", nSP), nSP)
    End Sub
    Public Sub New(ByVal device As DaldatorDevice)
      MyBase.New(device, "", 0)
    End Sub
    Public Overrides ReadOnly Property OutputMax() As Integer
      Get
        Return DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt
      End Get
    End Property
  End Class
  Public MustInherit Class DaldatorParam_Group
    Inherits DaldatorParam__commonUpLoad

    ''' <summary>
    ''' _nOUTPUT is the group number compared with OutputMax, and _text is the label placed between
    ''' the dashes.
    ''' </summary>
    Friend _nOUTPUT As Integer, _text As String
    Public MustOverride ReadOnly Property OutputMax() As Integer

    Public Sub New(ByVal device As DaldatorDevice, ByVal text As String, ByVal nOUTPUT As Integer)
      ' Nothing is passed as the data object because a heading row has no value of its own to
      ' exchange.
      MyBase.New(device, Nothing)
      _text = text
      _nOUTPUT = nOUTPUT
      ' This parses as assigning the result of the comparison, so only a row built with number 0
      ' is a spacer.
      _leereZeile = nOUTPUT = 0
      ' The label column stays empty because the heading is carried entirely by the display text.
      ParamText = ""
    End Sub
    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
      ' The result is a successful response with an empty answer, built here without calling the
      ' base load path.
      Dim pr As New PortResponse("", Enums.PortRequestResult.SUCCESS)
      Return pr
    End Function
    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
      Return Nothing
    End Function

    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
      Return Nothing
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
      Dim g As String
      ' Six spaces keep the spacer row visually blank.
      If _leereZeile Then Return "      "
      ' While DeviceID is 0 the banner reads WAIT. Once an ID is known, text "OUT3" gives
      ' "------------ OUT3 -------------".
      If DeviceID = 0 Then
        g = "WAIT"
      Else
        g = _text
      End If
      Return String.Format("------------ {0} -------------", g)
    End Function
    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
      Return New DaldatorParamMaskContainer(New DaldatorParamMaskLabelEx(Me))
    End Function
    Public Class DaldatorParamMaskLabelEx
      Inherits DaldatorParamMaskLabel

      Sub New(ByVal param As INTERFACEs.IPARAM)
        MyBase.New(param)
      End Sub
      Public Overrides Property Text() As String
        Get
          Return MyBase.Text
        End Get
        Set(ByVal value As String)
          ' Text assignments are dropped while the parameter is unsupported, so the label keeps
          ' whatever text it already had.
          If Me.Param IsNot Nothing Then
            If Not Me.Param.ParamSupported Then Exit Property
          End If
          MyBase.Text = value
        End Set
      End Property
    End Class

    Public Overrides ReadOnly Property ParamRangeMustBeLoaded() As Boolean
      Get
        Return False
      End Get
    End Property
    Friend _leereZeile As Boolean
    Public Overrides Property LoadRequired() As Boolean
      Get
        ' A heading never asks to be loaded, but the setter still forwards the value so the base
        ' state stays in step.
        Return False
      End Get
      Set(ByVal value As Boolean)
        MyBase.LoadRequired = value
      End Set
    End Property

    Public Overrides Property ParamImage() As System.Drawing.Bitmap
      Get
        Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Bitmap)
        MyBase.ParamImage = value
      End Set
    End Property
    Public Overrides Property ParamText() As String
      Get
        Return MyBase.ParamText
      End Get
      Set(ByVal value As String)
        MyBase.ParamText = value
      End Set
    End Property
    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        ' Only device ID 45 shows headings. Example: group 3 with sensor number 0 on ANALOG8 is
        ' shown when OutCnt is 4 and hidden when OutCnt is 2. A spacer (number 0) passes the count
        ' check for any non-negative count.
        Select Case DeviceID
          Case 45
            If Sensornumber = 0 AndAlso _
             DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 AndAlso _
             OutputMax >= _nOUTPUT Then Return True
            Return False
          Case Else
            Return False
        End Select
      End Get
    End Property

    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return True
      End Get
    End Property
    Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
      Get
        Return True
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overrides ReadOnly Property ParamUnit() As String
      Get
        Return ""
      End Get
    End Property
  End Class

End Namespace
