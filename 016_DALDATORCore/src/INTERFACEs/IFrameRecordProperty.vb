' Gives a read-only view of a recording's state and settings: begin, empty, recording and paused
' flags, the target filename, frame width, height and rate, codec, frames written, frames per file
' and write timing. Filename, FrameWidth, FrameHeight, FrameRate, Codec and FramesProFile mirror
' the parameters of Record and SetData in IFrameRecordFunction.
Imports System
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    Public Interface IFrameRecordProperty

#Region "FrameRecord noch nicht gestartet -> true"

        ReadOnly Property IsRecordBegin() As Boolean

#End Region

#Region "Datei hat noch keinen Frame empfangen -> true"

        ReadOnly Property IsDataEmpty() As Boolean

#End Region

#Region "Aufzeichnung aktiv -> true"

        ReadOnly Property IsRecording() As Boolean

#End Region

#Region "Aufzeichnung pausiert -> true"

        ''' <summary>
        ''' IsPaused is the read side of SetPaused(Boolean) in IFrameRecordFunction.
        ''' </summary>
        ReadOnly Property IsPaused() As Boolean

#End Region

#Region "Dateiname den die Videodatei haben wird"

        ReadOnly Property Filename() As String

#End Region

#Region "Breite der Frames in Pixeln"
        ' Gibt die Frameweite an

        ReadOnly Property FrameWidth() As Integer

#End Region

#Region "Höhe der Frames in Pixeln"

        ' Gibt die Framehöhe an
        ReadOnly Property FrameHeight() As Integer

#End Region

#Region "Frames pro Sekunde"
        ' Gibt die Framerate an
        ReadOnly Property FrameRate() As Double
#End Region

#Region "Anzahl der geschriebenen Frames"

        ReadOnly Property FrameCounter() As Integer

#End Region

#Region "Verwendeter Codec"

        ReadOnly Property Codec() As FrameRecordCodec

#End Region

#Region "WriteFrameElapsedMilliseconds"

        ' Vergangene Zeit beim schreiben überschreitet"

        ReadOnly Property WriteFrameElapsedMilliseconds() As Integer

#End Region

#Region "Frames pro Datei"

        ''' <summary>
        ''' FramesProFile corresponds to the framesProFile argument of Record and SetData.
        ''' </summary>
        ReadOnly Property FramesProFile() As Integer

#End Region

    End Interface

End Namespace
