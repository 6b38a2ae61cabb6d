Imports System
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    ''' <summary>
    ''' Writes a video file. SetData, or Record with arguments, supplies filename, frame size, frame
    ''' rate, codec and frames per file. SetPaused and WriteFrame act on the running recording.
    ''' </summary>
    Public Interface IFrameRecordFunction

#Region "Videodatei erstellen"

#Region "ShowSaveFileDialog"

        ' Zeigt einen SaveFileDialog an und lässt auswählen, wo die isolierten Aufnahmen gespeichert werden sollen.
        Function ShowSaveFileDialog(ByRef vOutFilename As String, ByRef vOutCodec As FrameRecordCodec) As DialogResult

#End Region

#Region "videodatei erstellen"

        ' Record mit Filename als Argument
        Sub Record(ByVal vFilename As String, ByVal vFrameWidth As Integer, ByVal vFrameHeight As Integer, ByVal vFrameRate As Double, ByVal vCodec As FrameRecordCodec, ByVal framesProFile As Integer)

        ' Setzt die Videodaten
        Sub SetData(ByVal vFilename As String, ByVal vFrameWidth As Integer, ByVal vFrameHeight As Integer, ByVal vFrameRate As Double, ByVal vCodec As FrameRecordCodec, ByVal framesProFile As Integer)

        'Setzt die Videodaten, 
        '-nicht vorhanden: Filedialog anzeigen
        '-bereits vorhanden: Filedialog nicht anzeigen
        Function SetData(ByVal vFrameWidth As Integer, ByVal vFrameHeight As Integer, ByVal vFrameRate As Double, ByVal framesProFile As Integer) As DialogResult

#End Region

#End Region

#Region "Pause"

        ' Videoaufzeichnung pausieren
        Sub SetPaused(ByVal value As Boolean)

#End Region

#Region "WriteFrame"

        ' Einen Frame als Bitmap in die Videodatei schreiben
        Sub WriteFrame(ByVal vBitmap As Bitmap)

        ' Einen Frame als ByteArray in die Videodatei schreiben
        Sub WriteFrame(ByVal vByteArray As Byte())

#End Region

#Region "Abschließen"

        ''' <summary>
        ''' The brackets are needed because Stop is a Visual Basic keyword.
        ''' </summary>
        Sub [Stop]()

#End Region

#Region "Aufzeichnen beginnen"

        ''' <summary>
        ''' Takes no settings. In this contract only SetData and the long Record overload supply
        ''' filename, size, rate and codec.
        ''' </summary>
        Sub Record()

#End Region

    End Interface

End Namespace
