Namespace Classes

  ''' <summary>
  ''' this is base class for all toolstrip separators
  ''' </summary>
  <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class ToolStripSeparatorBase
    Inherits ToolStripSeparator

    ''' <summary>
    ''' MyBase.OnPaint is not called, so only this drawing shows: a line along the top of the item
    ''' and a 23-pixel-wide strip at its left edge.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
      Dim vLeft As Integer = 0
      Dim vTop As Integer = 0
      Dim vRight As Integer = Me.Width
      Dim vBottom As Integer = vTop

      e.Graphics.DrawLine(Pens.LightBlue, vLeft, vTop, vRight, vBottom)

      e.Graphics.FillRectangle(Brushes.LightBlue, New Rectangle(vLeft, vTop, 23, Me.Height))
    End Sub

  End Class

End Namespace
