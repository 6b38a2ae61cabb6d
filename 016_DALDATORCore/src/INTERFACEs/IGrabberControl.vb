Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Threading
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    ''' <summary>
    ''' User control around one grabber, reached through gType, with display, frame buffers,
    ''' recording and tool strip items. Most UI items come as a triple: Create builds the item, Set
    ''' stores it, and a read-only property returns it.
    ''' </summary>
    Public Interface IGrabberControl
        Inherits IBaseUserControl, IGrabberControlEvents, IAccessException

#Region "GrabberControlMonitor"

        ' Zeigt das GrabberControlMonitor an
        Sub ShowMonitor()

        ' Schließt das FrameGrabberMonitor
        Function CloseMonitor() As Boolean

        ' Instanz des FrameGrabberMonitor
        ReadOnly Property Monitor() As Form

        ' Gibt an, ob der Monitor aktiv ist
        ReadOnly Property IsMonitorActive() As Boolean

        ' Gibt an, ob der Monitor immer im Vordergrund ist
        Property IsMonitorAlwaysOnTop() As Boolean

#End Region

#Region "GrabberAppEvents erzeugen"

#Region "Instanzierung"

        Sub CreateTools()

#End Region

#Region "Menüeinträge erzeugen"

        ''' <summary>
        ''' Creating and inserting menu items are separate calls.
        ''' </summary>
        Sub CreateToolGrabberMenuItems()

        ' Einfügen der Menüeinträge
        Sub InsertToolGrabberMenuItems()

#End Region

#Region "Symboleisten erzeugen"

        Sub InsertTools()

        ' Start-Button erzeugen
        Function CreateToolGrabberMenuItemGrabber() As ToolStripMenuItem

        ' Setzt den Startmenüeinträge
        Sub SetToolGrabberMenuItemGrabber(ByVal value As ToolStripMenuItem)

        ' Startmenüeinträge
        ReadOnly Property ToolGrabberMenuItemGrabber() As ToolStripMenuItem

        ' Bild-Button erzeugen
        Function CreateToolGrabberMenuItemImage() As ToolStripMenuItem

        ' Setzt die Bildmenüeinträge
        Sub SetToolGrabberMenuItemImage(ByVal value As ToolStripMenuItem)

        ' Bildmenüeinträge
        ReadOnly Property ToolGrabberMenuItemImage() As ToolStripMenuItem

        ' Verhalten-Button erzeugen
        Function CreateToolGrabberMenuItemBehavior() As ToolStripMenuItem

        ' Setzt die Verhaltenmenüeinträge
        Sub SetToolGrabberMenuItemBehavior(ByVal value As ToolStripMenuItem)

        ' Verhaltensmenüeinträge
        ReadOnly Property ToolGrabberMenuItemBehavior() As ToolStripMenuItem

        ' Holt sich das Camclip-Menüitem aus dem Bildmenü
        ReadOnly Property ToolGrabberMenuItemImageCopClip() As ToolStripMenuItem
        ' Holt sich das SaveAs-Menüitem aus dem Bildmenü
        ReadOnly Property ToolGrabberMenuItemImageSaveAs() As ToolStripMenuItem
        ' Holt sich das Zoom-Menüitem aus dem Bildmenü
        ReadOnly Property ToolGrabberMenuItemImageZoom() As ToolStripMenuItem

        ' VideoClip-Button erzeugen
        Function CreateToolGrabberMenuItemVideo() As ToolStripMenuItem

        ' Setzt die Videomenüeinträge
        Sub SetToolGrabberMenuItemVideo(ByVal value As ToolStripMenuItem)

        ' Videomenüeinträge
        ReadOnly Property ToolGrabberMenuItemVideo() As ToolStripMenuItem

        ' Aufzeichnungsstatus erzeugen
        Function CreateToolGrabberStatusItemRecordStatus() As ToolStripItem

        ' Setzt das Aufzeichnungsstatuslabel
        Sub SetToolGrabberStatusItemRecordStatus(ByVal value As ToolStripItem)

        ' Aufzeichnungsstatuslabel
        ReadOnly Property ToolGrabberStatusItemRecordStatus() As ToolStripItem

#End Region

#End Region

#Region "Grabber identifizieren"

        ' Gibt an, ob gerade eine Schnittstelle unterstützung angesprochen wird
        ReadOnly Property IsConnecting() As Boolean

        ' Gibt an, ob eine Grabber gefunden wurde oder nicht
        ReadOnly Property IsFound() As Boolean

#End Region

#Region "Kopieren / Speichern"

        ''' <summary>
        ''' Returns a Bitmap, which holds GDI+ resources until it is disposed.
        ''' </summary>
        Function CopyClip() As Bitmap

        ''' <summary>
        ''' vFormat is a System.Drawing.Imaging.ImageFormat, for example ImageFormat.Png. The
        ''' Boolean reports the outcome.
        ''' </summary>
        Function SaveImage(ByVal vFullFilename As String, ByVal vFormat As ImageFormat) As Boolean

#End Region

#Region "zurückgeben des Displays und der Buffers"

        ' Referenz auf das Control nach außen geben
        ReadOnly Property Display() As IFrameDisplay

        ' Aktuelle Bild-Drehrichtung
        ReadOnly Property BottomTop() As Boolean

        ' Referenz auf den Display- und Pictureboxbuffer nach außen geben
        ReadOnly Property FrameBuffers() As IFrameBuffer()

#End Region

#Region "Pause"

        ' Setzt die Pause der Aufnahme
        Sub SetPause(ByVal vPause As Boolean)

        ''' <summary>
        ''' Read-only. It changes through SetPause.
        ''' </summary>
        ReadOnly Property Pause() As Boolean

#End Region

#Region "änderung der FrameRate und Ausgabe des Filters"

        ' Setzt die Framerateeinstellung der Interfaceeinheit
        Sub SetFrameRate(ByVal value As Double)

        ' Gibt die Frameraten aus
        ReadOnly Property FrameRate() As Double

#End Region

#Region "Zoom"

        '------------------------------------------------------------------------------
        ' FrameZoom ein- ausblenden
        '------------------------------------------------------------------------------
        ' Blendet das FrameZoom ein
        Sub ShowZoom()

        ' Blendet das FrameZoom aus
        Sub HideZoom()

        ' Gibt an, ob das FrameZoom aktuell angezeigt wird oder nicht
        ReadOnly Property ZoomVisible() As Boolean

#End Region

#Region "Kanal"

        '------------------------------------------------------------------------------
        ' Kanal
        '------------------------------------------------------------------------------
        ' Setzt die Threadpriorität

        Sub SetThreadPriority(ByVal value As ThreadPriority)
        ''' <summary>
        ''' SetThreadPriority takes a System.Threading.ThreadPriority, for example
        ''' ThreadPriority.AboveNormal.
        ''' </summary>
        ReadOnly Property ThreadPriority() As ThreadPriority

        ' FrameBuffer mit dem aktuellen Frame zurückgeben
        ReadOnly Property ActiveFrameBuffer() As IFrameBuffer
#End Region

#Region "FrameRecordControl"

        ''' <summary>
        ''' The record control is stored here and read back through FrameRecordControl.
        ''' </summary>
        Sub SetFrameRecordControl(ByVal value As IFrameRecordControl)

        ' GrabberControl, welches ein Device in einem Kanal didzipliniert
        ReadOnly Property FrameRecordControl() As IFrameRecordControl

#End Region

#Region "Anzeigen eines SettingsDialogs"

        ' Zeigt den herstellereigenen SettingsDialog an
        Sub ShowgSettingsDialog()

#End Region

#Region "Start / Stop / Properties"

        ReadOnly Property IsRunning() As Boolean

#End Region

#Region "Methods"

        '------------------------------------------------------------------------------
        ' Grabber/Tool Interface
        '------------------------------------------------------------------------------

        Sub OnWindowStateChanged(ByVal e As WindowStateChangedEventArgs)

        ''' <summary>
        ''' vAndRun defaults to False. Run is a separate member.
        ''' </summary>
        Function Connect(Optional ByVal vAndRun As Boolean = False) As Boolean

        Function Disconnect() As Boolean


        Sub Run()

        ''' <summary>
        ''' Bracketed because Stop is a Visual Basic keyword.
        ''' </summary>
        Sub [Stop]()

#End Region

#Region "InputVideoNorms"
        ''' <summary>
        ''' Property forms of IGrabber's ByRef norm calls.
        ''' </summary>
        ReadOnly Property InputVideoNorms() As String()

        Sub SetInputVideoNorm(ByVal value As String)

        ReadOnly Property InputVideoNorm() As String

#End Region

#Region "Accesses to the Grabber"

        ' Einbindung der instanzierten Grabberklasse 
        Property gType() As IGrabber

#End Region

    End Interface

End Namespace
