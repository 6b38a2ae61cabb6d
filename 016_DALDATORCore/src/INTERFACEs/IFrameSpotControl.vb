Namespace INTERFACEs

    ''' <summary>
    ''' Adds a switch for raising events. EventsEnabled reads back the value set by
    ''' SetEventsEnabled.
    ''' </summary>
    Public Interface IFrameSpotControl
        Inherits IFrameSpot

#Region "Ereigniss POSSIBLE"
        ' Mit der Eigenschaft EventsEnabled kann überprüft werden,
        ' ob die Events tatsaechlich ausgelöst a) werden sollen          
        ' und b) d.h. im Release aus und im Debug an sind.
        Sub SetEventsEnabled(ByVal vEventsEnabled As Boolean)

        ' Gibt zurück, ob das Event überhaupt ausgelöst wird      
        ReadOnly Property EventsEnabled() As Boolean
#End Region

    End Interface

End Namespace
