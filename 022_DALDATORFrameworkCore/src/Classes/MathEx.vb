Namespace Classes
Public Class MathEx

    ''' <summary>
    ''' Degrees to radians: 180 gives Math.PI.
    ''' </summary>
    Public Shared Function GetRad(vGrad As Double) As Double
        Return vGrad * Math.PI / 180
    End Function

    ''' <summary>
    ''' Radians to degrees: Math.PI gives 180.
    ''' </summary>
    Public Shared Function GetGrad(vRad As Double) As Double
        Return vRad * 180 / Math.PI
    End Function
End Class
End Namespace
