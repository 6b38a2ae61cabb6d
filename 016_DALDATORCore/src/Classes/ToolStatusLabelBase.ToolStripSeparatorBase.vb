Imports System.Windows.Forms

Namespace Classes

    <DebuggerNonUserCode()> Public Class ToolStripSeparatorBase
        Inherits ToolStripSeparator

        ''' <summary>
        ''' Base painting is not called. Both shapes sit at the item bounds: a line along its top
        ''' and a band 23 wide at its left.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim size As Size
            Const backWidth As Integer = 23

            size = Size.Round(e.Graphics.MeasureString(Text, Font))

            Dim x1 As Integer = 0
            Dim x2 As Integer = Me.Width
            Dim y As Integer = 0

            e.Graphics.DrawLine(Pens.LightBlue, x1, y, x2, y)
            e.Graphics.FillRectangle(Brushes.LightBlue, New Rectangle(x1, y, backWidth, Me.Height))
        End Sub
    End Class
End Namespace
