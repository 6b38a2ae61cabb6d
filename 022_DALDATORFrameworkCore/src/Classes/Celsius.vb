' Converts Celsius to Fahrenheit (value times 1.8 plus 32), passes the result through a string and
' Double.Parse, then rounds it with banker's rounding. The one-argument form keeps one decimal, so
' 36.6 gives 97.88 and returns 97.9.
Imports System.Windows.Forms.Application

Namespace Classes

Public NotInheritable Class Celsius

    Public Const Dislay As String = "°C"

#Region "Convertion"

    Public Shared Function ToFahrenheit(ByVal celsiusValue As Double) As Double
        Return ToFahrenheit(celsiusValue, 1)
    End Function

    Public Shared Function ToFahrenheit(ByVal celsiusValue As Double, ByVal digits As Integer) As Double
        Return Math.Round(Double.Parse(CStr(celsiusValue * 1.8 + 32)), digits, MidpointRounding.ToEven)
    End Function

#End Region

End Class

End Namespace
