' Models an abstract periodic signal that holds a peak and a frequency, with a sine subclass.
' Callers construct or set the two values, then ask the subclass for an amplitude through
' GetNextAmplitude.
Namespace Classes

    Public MustInherit Class MathSignal

        Sub New()
            Peak = 1
            Frequence = 1
        End Sub
        Sub New(ByVal vPeak As Double, ByVal vFrequence As Double)
            Peak = vPeak
            Frequence = vFrequence
        End Sub

        Private _Peak As Double

        ''' <summary>
        ''' Setting Peak also stores twice the value for PeakToPeak, so the two stay in step: Peak
        ''' 1.5 gives PeakToPeak 3. Both constructors go through this setter.
        ''' </summary>
        Public Property Peak As Double
            Set(value As Double)
                _Peak = value
                _PeakToPeak = 2 * value
            End Set
            Get
                Return _Peak
            End Get
        End Property

        Private _PeakToPeak As Double
        Public ReadOnly Property PeakToPeak As Double
            Get
                Return _PeakToPeak
            End Get
        End Property

        Private _Frequence As Double

        Public Property Frequence As Double
            Set(value As Double)
                _Frequence = value
            End Set
            Get
                Return _Frequence
            End Get
        End Property

#Region "Subs/Functions"

        Public MustOverride Function GetNextAmplitude(vRad As Double) As Double

        Public Overrides Function ToString() As String
            Return String.Format("pk[1]={0}, f[Hz]={1}", Peak.ToString("0.0"), Frequence.ToString("0.000"))
        End Function

#End Region

    End Class

    Public Class SinusSignal : Inherits MathSignal

        Sub New()
            MyBase.New()
        End Sub

        Sub New(ByVal vPeak As Double, ByVal vFrequence As Double)
            MyBase.new(vPeak, vFrequence)
        End Sub

        ''' <summary>
        ''' The input is multiplied by Frequence and by PI/180 before Math.Sin, and the result is
        ''' scaled by Peak. With Frequence 1 and Peak 2, an input of 90 gives sin(PI/2)*2 = 2.
        ''' </summary>
        Public Overrides Function GetNextAmplitude(vRad As Double) As Double
            Return Math.Sin(vRad * Math.PI * Me.Frequence / 180) * Me.Peak
        End Function
    End Class
End Namespace
