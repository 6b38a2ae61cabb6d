' Converts Fahrenheit to Celsius as (value minus 32) divided by 1.8, rounded with banker's
' rounding to one decimal by default: 100 gives 37.777… and returns 37.8.
Imports System.Windows.Forms.Application

Namespace Classes

Public NotInheritable Class Fahrenheit

#Region "Convertion"

    Public Shared Function ToCelsius(ByVal fahrenheitValue As Double) As Double
        Return ToCelsius(fahrenheitValue, 1)
    End Function

    Public Shared Function ToCelsius(ByVal fahrenheitValue As Double, ByVal digits As Integer) As Double
        Return Math.Round(Double.Parse(CStr((fahrenheitValue - 32) / 1.8)), digits, MidpointRounding.ToEven)
    End Function

#End Region

End Class

End Namespace
