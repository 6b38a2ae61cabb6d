Imports System
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    ''' <summary>
    ''' Contract for capture hardware. Most queries are Subs with a ByRef parameter rather than
    ''' functions: the caller passes a variable and reads it after the call. Discover reports a
    ''' device it cannot reach back to the caller as an error.
    ''' </summary>
    Public Interface IGrabber
        Inherits IGrabberEvents, IBaseClassEx

#Region "Entdeckung"

        ' Tritt mit der Hardwareschnitstelle in Verbindung und stellt fest, ob eine
        ' Grabber vorhanden ist. Ist die Grabber nicht ansprechbar, wird der Fehler
        ' an den Instanziierenden zurückgegeben.
        Sub Discover()

#End Region

#Region "Initialisierung"

        ' Initialisiert die Grabber.                                                                    
        Sub Initialize()

#End Region

#Region "Start"

        ''' <summary>
        ''' Starts capture. Stop below is bracketed because it is a Visual Basic keyword.
        ''' </summary>
        Sub Run()

#End Region

#Region "Stop"

        ' Der Grabber wird angehalten.                                                                         
        Sub [Stop]()

#End Region

#Region "Unplugged - Stecker gezogen!"

        ' Wird ausgelöst sobald eine angeschlossene Grabber vom Bus getrennt wird.             
        ' In diesem Fall wird die Grabber gestoppt, kann aber jederzeit wieder angeschlossen
        ' gestartet werden. Ab diesem Moment ist aber nicht einmal mehr GetHasName mehrfach
        ' ansprechbar. Nur noch Start. Scheint eine eingestöpselte Camera zu sein.          
        Sub Unplug()

#End Region

#Region "SpeedTest on the fly"

        ' Speedtest (Regelung bei Fram-Grabber FrameRate) z.B. erhöht oder verringert werden muss
        ' Wird ausgelöst, wenn verpasste Samples festgestellt werden => schneller als FrameRate.
        Sub Lost()


#End Region

#Region "SettingsDialog"

        ' Gibt an, ob es sich um eine SettingsDialog handelt
        ReadOnly Property IsSettingsDialogProvided() As Boolean

        ' Zeigt den herstellereigenen SettingsDialog an
        Sub ShowgSettingsDialog()

#End Region

#Region "Boolean Property Accessible      - Zugänglich"

        ' Gibt an, ob momentan auf diese Grabber zugegriffen werden kann.
        ' sei z.B. schon eine Applikation (Filter) damit verbunden, so ist sie
        ' nicht zugänglich.
        Sub GetAccessible(ByRef vAccessible As Boolean)

#End Region

#Region "Sperrt den Frame, holt sich den letzten Frame aus dem Frame-Referenz-Stack und gibt ihn in Frame aus."
        '                                                                                                                    
        ' - benötigt hierfür ein Referenzobjekt FrameReference
        '
        ' Die Sperrung wird bei einer neuen genutzten Basisgrabber nötig sein, ist aber obsolet, wenn die Grabber weiß,     
        ' dass wieder ein erneuter Aufruf erfolgt. D.h., die Framefreigabe kann dann toleriert werden.                      
        '
        '------------------------------------------------------------------------------
        ' Methods „Locking“
        '------------------------------------------------------------------------------
        '
        ' Kapselt das Locken der Daten.                                                                         
        Sub LockFrame()

#End Region

#Region "GetFrame"

        ''' <summary>
        ''' Declared between LockFrame and UnlockFrame, and Locked reports whether a lock is held.
        ''' Calling UnlockFrame in a Finally block keeps an exception while reading from leaving the
        ''' frame locked.
        ''' </summary>
        Sub GetFrameBuffer(ByRef vFrameBuffer As IFrameBuffer)

        ' Sperre auf die Daten aufheben                                                                         
        Sub UnlockFrame()

#End Region

#Region "Daten sind gesperrt                                                                          "

        '------------------------------------------------------------------------------
        ' Property Locked;   - Aktuell gelockt
        '------------------------------------------------------------------------------
        ReadOnly Property Locked() As Boolean

#End Region

#Region "Name                                                                                         -------------------------------"

        Sub GetName(ByRef vName As String)

#End Region

#Region "Serial-Number                                                                                     -------------------------------"

        ' Wird mit der Hardware erstmalig eingesteckt (Windows entdeckt sie) versehen mit           
        '   LPN/LID (Lizensierungs-Nummer)
        Sub GetSerialNumber(ByRef vSerialNumber As String)

#End Region

#Region "Size   --------------------------------------------------------------"

        ' Bildgröße bekommen; Breite und Höhe in Pixel                                                                 
        Sub GetSize(ByRef vSize As Size)

#End Region

#Region "Eigenschaften"

        '------------------------------------------------------------------------------
        ' Eigenschaften
        '------------------------------------------------------------------------------
        Sub GetCompatibilityID(ByRef vCompatibilityID As String)

#End Region

#Region "MaxFPS   / FrameRate -------------------------------------------------------------------"

        ''' <summary>
        ''' The rate is a Double, so fractional frame rates can be reported.
        ''' </summary>
        Sub GetMaxFPS(ByRef vMaxFPS As Double)

#End Region

#Region "Input VideoNorm"

        ''' <summary>
        ''' Norms are plain strings. Passing a value taken from GetInputVideoNorms keeps
        ''' SetInputVideoNorm within the listed norms.
        ''' </summary>
        Sub GetInputVideoNorms(ByRef Array As String())

        ''' <summary>
        ''' Reports the active norm through the ByRef argument.
        ''' </summary>
        Sub GetInputVideoNorm(ByRef Value As String)

        ' Setzt die aktuell aktive VideoNorm
        Sub SetInputVideoNorm(ByVal Value As String)
#End Region

#Region "StatusFlags       --------------------------------------------------------------"

        ' Liefert den eigenen Status an den Aufrufer zurück                                                           
        '------------------------------------------------------------------------------
        ' Eigenschaften Properties;
        '------------------------------------------------------------------------------
        ReadOnly Property StatusFlags() As GrabberStatusFlags

#End Region

#Region "GrabberAssembly"

        ' Assembly-Instanz
        ReadOnly Property Assembly() As [Assembly]

#End Region

#Region "AssemblyName"

        ''' <summary>
        ''' AssemblyName and AssemblyVersion are plain strings next to the Assembly object above.
        ''' </summary>
        ReadOnly Property AssemblyName() As String

#End Region

#Region "AssemblyVersion"

        ReadOnly Property AssemblyVersion() As String

#End Region

#Region "Device"
        ' Gibt die Device zurück
        ReadOnly Property Device() As Object
#End Region

#Region "Parent"

        ' Setzt das Elternelement
        Property Parent() As Object

#End Region

#Region "CompatibilityID"

        ' Gibt die ID der kompatiblen Grabber zurück
        ReadOnly Property CompatibilityID() As String

#End Region

#Region "PixelLocationOffset"
        ReadOnly Property PixelLocationOffset() As Point
#End Region

#Region "Default Settings laden"

        Sub SetDefaultSettings()

#End Region

    End Interface

End Namespace
