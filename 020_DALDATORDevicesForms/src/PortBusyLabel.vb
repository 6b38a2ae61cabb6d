' Paints a port-busy label: after the base PortBusyImage draws its part, the port name is drawn to
' the right of the given rectangle, in red with an ellipsis when blocked and in green otherwise.
Imports System.Drawing.Design
Imports System.Drawing
Imports DALDATOR.Devices.Forms

Namespace DALDATOR.Devices.Forms
	<ToolboxBitmap(GetType(Label))> _
	Public Class PortBusyLabel
		Inherits PortBusyImage

		Public Sub New()
			MyBase.New()
		End Sub

		Protected Overrides Sub DrawPortBusy(ByVal pe As System.Windows.Forms.PaintEventArgs, ByVal e As PortDataEventArgs, ByVal devport As String, ByVal blocked As Boolean, ByVal rect As System.Drawing.Rectangle)
			MyBase.DrawPortBusy(pe, e, devport, blocked, rect)

			Dim text As String
			Dim brush As Brush

			If blocked Then
				brush = Brushes.Red
				text = String.Format(("{0} ..."), (devport))
			Else
				brush = Brushes.Green
				text = String.Format(("{0}"), (devport))
			End If
			' Static local: one bold 8-point Arial font is created on the first paint and reused
			' by every later paint of this instance.
			Static font As New Font(("Arial"), 8, FontStyle.Bold)

			''рисуем 
			rect.Location += New Point(rect.Width + 1, 1)
			' The text box starts one pixel to the right of and one pixel below the base
			' rectangle, and is widened by the measured text width; for example, a 16×16 rectangle
			' at (0,0) becomes (17,1) with width 16 plus the text width.
			rect.Size += New Size(CInt(pe.Graphics.MeasureString(text, font).Width), 0)

			Using stringFormat As New StringFormat()
				stringFormat.Alignment = StringAlignment.Center
				pe.Graphics.DrawString(text, font, brush, rect)
			End Using
		End Sub
	End Class
End Namespace
