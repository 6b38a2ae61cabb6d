' Converts angles between degrees and radians; for example, 180 degrees gives Math.PI.
Namespace Classes
Public Class MathEx

  Public Shared Function GetRad(ByVal vGrad As Double) As Double
    Return (vGrad * Math.PI) / 180
  End Function

  Public Shared Function GetGrad(ByVal vRad As Double) As Double
    Return (180 * vRad) / Math.PI
  End Function

End Class
End Namespace
