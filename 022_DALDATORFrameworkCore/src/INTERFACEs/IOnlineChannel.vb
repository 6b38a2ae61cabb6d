' Extends the channel contract with an average bar: an IAvgBuilder is attached through
' SetAvgBuilder or the AvgBuilder property, yCurAvg reads a single value, and DrawBar, ResetBar,
' HideBar and ClearAvg manage the bar.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Namespace INTERFACEs

Public Interface IOnlineChannel
  Inherits IOsiChannel

  Sub ResetBar()
  Sub HideBar()
  Function SetAvgBuilder(ByVal value As IAvgBuilder) As Boolean
  Sub ClearAvg()

  Property AvgBuilder() As IAvgBuilder
  ReadOnly Property yCurAvg() As Single
  ''' <summary>
  ''' Only barFillColor is required; the defaults are left alignment, empty text, no font, width 10,
  ''' offset 0 and a vertical gradient.
  ''' </summary>
  Function DrawBar(ByVal barFillColor As System.Drawing.Color, Optional ByVal barAlign As Enums.OnlineBarAlign = Enums.OnlineBarAlign.Left, Optional ByVal barText As String = "", Optional ByVal barFont As System.Drawing.Font = Nothing, Optional ByVal barWidth As Integer = 10, Optional ByVal barOffset As Integer = 0, Optional ByVal barGradientMode As LinearGradientMode = LinearGradientMode.Vertical) As Boolean

End Interface

End Namespace
