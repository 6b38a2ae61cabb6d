' Linear interpolation: returns y at x on the line through (x1, y1) and (x2, y2).
Namespace API.Math
  Public Module Math

    Public Function GetY(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal x As Double)
      Dim y = (((y2 - y1) * (x - x1)) / (x2 - x1)) + y1
      Return y
    End Function

  End Module
End Namespace
