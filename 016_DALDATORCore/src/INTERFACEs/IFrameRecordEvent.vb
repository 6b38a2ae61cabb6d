Imports System
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    ''' <summary>
    ''' Both events share FrameRecordEventArgs. One fires when recording starts; the other fires
    ''' after the file settings change.
    ''' </summary>
    Public Interface IFrameRecordEvent

#Region "Events"

        'Start mit der Videoverarbeitung
        Event _FrameRecordStart(ByVal sender As Object, ByVal e As FrameRecordEventArgs)
        'Die Einstellungen der Videodatei wurden erfolgreich geändert
        Event _FrameRecordChanged(ByVal sender As Object, ByVal e As FrameRecordEventArgs)

#End Region

    End Interface

End Namespace
