' Adds an averaging bar to an OSI channel. The bar can be drawn, reset and hidden, and the average
' builder can be replaced or cleared. yCurAvg exposes the current average.
Imports DALDATOR.Core.Enums
Namespace INTERFACEs
Public Interface IOnlineChannel
    Inherits IOsiChannel

#Region "Methods"
    Sub ResetBar()
    Sub HideBar()
    ''' <summary>
    ''' Sets the builder and returns a Boolean result. The AvgBuilder property is also writable
    ''' directly.
    ''' </summary>
    Function SetAvgBuilder(value As IAvgBuilder) As Boolean
    Sub ClearAvg()
#End Region

#Region "Property"
    Property AvgBuilder() As IAvgBuilder
    ReadOnly Property yCurAvg() As Single
#End Region

#Region "Function"
    ''' <summary>
    ''' Only the fill colour is required. barOffset defaults to Nothing, which VB turns into 0 for
    ''' an Integer, so the bar has zero offset unless one is given. The bar is left-aligned, 10
    ''' wide, uses a vertical gradient and has empty text with no font.
    ''' </summary>
    Function DrawBar(
        ByVal barFillColor As Color,
        Optional ByVal barAlign As OnlineBarAlign = OnlineBarAlign.Left,
        Optional ByVal barText As String = "",
        Optional ByVal barFont As Font = Nothing,
        Optional ByVal barWidth As Integer = 10,
        Optional ByVal barOffset As Integer = Nothing,
        Optional ByVal barGradientMode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical) As Boolean
#End Region

End Interface
End Namespace
