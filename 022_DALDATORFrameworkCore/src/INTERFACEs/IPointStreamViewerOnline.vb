' Extends the offline viewer with bar drawing, with or without a UniqueState. The default bar
' width is 10, and a ShowBars flag can be set through a property or SetShowBars.
Namespace INTERFACEs

    Public Interface IPointStreamViewerOnline
        Inherits INTERFACEs.IPointStreamViewerOffline

        Sub DrawBars(Optional ByVal barWidth As Integer = 10)
        Sub DrawBars(ByVal unique As Enums.UniqueState, Optional ByVal barWidth As Integer = 10)
        Function SetShowBars(ByVal value As Boolean) As Boolean
        Property ShowBars() As Boolean

    End Interface

End Namespace
