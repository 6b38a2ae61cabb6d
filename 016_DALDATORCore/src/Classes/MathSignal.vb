' Base for periodic signals: it holds a peak and a frequency, keeps the peak-to-peak value in step
' with the peak, and leaves the amplitude calculation to each subclass through GetNextAmplitude.
' The parameterless constructor starts with peak 1 and frequency 1.
Namespace Classes
Public MustInherit Class MathSignal
	Sub New()
		Peak = 1
		Frequence = 1
	End Sub
    Sub New(vPeak As Double, vFrequence As Double)
        Peak = vPeak
        Frequence = vFrequence
    End Sub

    Private _Peak As Double
    Public Property Peak As Double
        Get
            Return _Peak
        End Get
        Set(value As Double)
            _Peak = value
            ' PeakToPeak has no setter of its own, so this is the only place it changes. A peak of
            ' 1.5 gives 3.
            _PeakToPeak = 2 * value
        End Set
    End Property

    Private _PeakToPeak As Double
    Public ReadOnly Property PeakToPeak As Double
        Get
            Return _PeakToPeak
        End Get
    End Property

    Private _Frequence As Double
    Public Property Frequence As Double
        Get
            Return _Frequence
        End Get
        Set(value As Double)
            _Frequence = value
        End Set
    End Property

    ''' <summary>
    ''' Einheit [1] Dimemsionslos (keine)
    ''' </summary>
    ''' <param name="vRad">Oskillator in Radiant [rad]</param>
    ''' <returns>[1] Amplitude beim Oskillator</returns>
    Public MustOverride Function GetNextAmplitude(vRad As Double) As Double

    Public Overrides Function ToString() As String
        Return String.Format("pk[1]={0}, f[Hz]={1}", Peak.ToString("0.0"), Frequence.ToString("0.000"))
    End Function
End Class
End Namespace
