' Concrete MathSignal producing a sine wave from the inherited peak and frequency.
Namespace Classes
Public Class SinusSignal
    Inherits MathSignal

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(vPeak As Double, vFrequence As Double)
        MyBase.New(vPeak, vFrequence)
    End Sub

    ''' <summary>
    ''' sinus = sin(rad * pi * f(Hertz) / 180) * Peak
    ''' </summary>
	Public Overrides Function GetNextAmplitude(ByVal vRad As Double) As Double
        ' For input 90, frequency 1 and peak 2, this gives sin(π/2)·2 = 2.
        Return Math.Sin(vRad * Math.PI * Frequence / 180) * Peak
    End Function

End Class
End Namespace
