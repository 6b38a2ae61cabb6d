Namespace INTERFACEs

    ''' <summary>
    ''' Tab control that holds tab pages (ITabpageData.Parent).
    ''' </summary>
    Public Interface ITabControl
    End Interface

End Namespace
