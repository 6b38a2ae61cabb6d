' Extends the port-busy image with the port name drawn beside it, in red and followed by " ..."
' while the port is blocked, and in green otherwise.
Imports DALDATOR.Framework.[Global].Extensions
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms
	<ToolboxBitmap(GetType(Label))> _
	Public Class PortBusyLabel
		Inherits PortBusyImage

		Public Sub New()

		End Sub


		Protected Overrides Sub DrawPortBusy(ByVal pe As PaintEventArgs, ByVal e As PortDataEventArgs, ByVal devport As String, ByVal blocked As Boolean, ByVal rect As Rectangle)
			' The base drawing runs first, so the text is painted over whatever it drew.
			MyBase.DrawPortBusy(pe, e, devport, blocked, rect)

			Dim brush As Brush
			Dim text As String
			If blocked Then
				brush = Brushes.Red
				text = String.Format("{0} ...", devport)
			Else
				brush = Brushes.Green
				text = String.Format("{0}", devport)
			End If

			' Static keeps one font per label instance instead of creating a new one on every
			' paint.
			Static labelFont As New Font("Arial", 8, FontStyle.Bold)

			'--- draw text
			rect.Location += New Point(rect.Width + 1, 1)
			' With the shift above, the text area starts one pixel right of the image and one
			' pixel lower, then widens by the measured text; a 16 by 16 image at (4,4) puts it at
			' (21,5).
			rect.Size += New Size(pe.Graphics.MeasureString(text, labelFont).Width, 0)
			Using strformat As New StringFormat
				strformat.Alignment = StringAlignment.Center
				pe.Graphics.DrawString(text, labelFont, brush, rect)
			End Using
		End Sub

	End Class
End Namespace
