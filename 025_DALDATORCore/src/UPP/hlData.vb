' Parses a hex answer into SP1_HYST (for example, "0A" gives 10). CMD is "hl" for SP number 0 or
' below and otherwise "hls" plus the number, such as "hls3".
Namespace UPP
  Public Class hlData
    Inherits uppData_nCharsValue

    Public SP1_HYST As Integer
    Sub New()
      Me.New(0)
    End Sub
    Public __nSP1 As Integer = 0
    Sub New(ByVal nSP1 As Integer)
      MyBase.New(2, Enums.UppRangeCoding.HexRange)
      Me.__nSP1 = nSP1
    End Sub
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
      SP1_HYST = Val("&H" & answer)
      Return SP1_HYST
    End Function
    Public Overrides ReadOnly Property CMD() As String
      Get
        If __nSP1 > 0 Then Return "hls" & __nSP1
        Return "hl"
      End Get
    End Property
  End Class
End Namespace
