' Fills a 766-entry table in which each index holds its own value, covering every sum of three
' byte values from 0 to 765.
Namespace Classes

	<System.Diagnostics.DebuggerNonUserCode()> Public Class RGBAddition
		Public Items(765) As Integer

		Public Sub New()

			Dim vIndex As Integer

			' The triple loop makes 16,777,216 passes.
			For X As Integer = 0 To 255
				For Y As Integer = 0 To 255
					For Z As Integer = 0 To 255
						vIndex = X + Y + Z
						Items(vIndex) = vIndex
					Next
				Next
			Next

		End Sub


	End Class
End Namespace
