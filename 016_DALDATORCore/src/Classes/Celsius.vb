Namespace Classes
	Public NotInheritable Class Celsius

		Public Const Dislay As String = "°C"

		''' <summary>
		''' Converts a Celsius temperature value to a Fahrenheit temperature value.
		''' </summary>
		''' <param name="celsiusValue">Temperature value (celsius).</param>
		''' <returns>Fahrenheit temperature.</returns>
		Public Shared Function ToFahrenheit(ByVal celsiusValue As Double) As Double

			' One decimal digit by default.
			Return ToFahrenheit(celsiusValue, 1)

		End Function

		''' <summary>
		''' Converts a Celsius temperature value to a Fahrenheit temperature value.
		''' </summary>
		''' <param name="celsiusValue">Temperature value (celsius).</param>
		''' <returns>Fahrenheit temperature.</returns>
		Public Shared Function ToFahrenheit(ByVal celsiusValue As Double, ByVal digits As Integer) As Double

			' F = C * 1.8 + 32, rounded half to even to the given digits; e.g. 36.6 gives 97.88,
			' which becomes 97.9 with one digit.
			Return Math.Round(Double.Parse((celsiusValue * 1.8) + 32), digits, MidpointRounding.ToEven)

		End Function

	End Class
End Namespace
