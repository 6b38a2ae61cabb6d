Namespace Classes
	Public NotInheritable Class Fahrenheit

		''' <summary>
		''' Converts a Fahrenheit temperature value to a Celsius temperature value.
		''' </summary>
		''' <param name="fahrenheitValue">Temperature value (fahrenheit).</param>
		''' <returns>Celsius temperature.</returns>
		Public Shared Function ToCelsius(ByVal fahrenheitValue As Double) As Double

			' One decimal digit by default.
			Return ToCelsius(fahrenheitValue, 1)

		End Function

		''' <summary>
		''' Converts a Fahrenheit temperature value to a Celsius temperature value.
		''' </summary>
		''' <param name="fahrenheitValue">Temperature value (fahrenheit).</param>
		''' <returns>Celsius temperature.</returns>
		Public Shared Function ToCelsius(ByVal fahrenheitValue As Double, ByVal digits As Integer) As Double

			' C = (F - 32) / 1.8, rounded half to even to the given digits; e.g. 100 gives 37.77…,
			' which becomes 37.8 with one digit.
			Return Math.Round(Double.Parse((fahrenheitValue - 32) / 1.8), digits, MidpointRounding.ToEven)

		End Function

	End Class
End Namespace
