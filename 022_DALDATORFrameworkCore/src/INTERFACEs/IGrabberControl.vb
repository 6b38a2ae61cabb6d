' Declares the user-control contract around a frame grabber, whose implementation is held in
' gType. The control connects, disconnects, runs and stops it, and exposes frame buffers, the
' display, pause, frame rate, zoom, thread priority and video norm. It also manages a monitor form
' and builds toolstrip items for the grabber, image, behavior and video menus plus a record-status
' item. Most state has a Set method and a read-only property, so outside changes go through the
' setters. Events and access exceptions come from the inherited IGrabberControlEvents and
' IAccessException contracts.
Imports System.Drawing.Imaging
Imports System.Threading
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports System.Windows.Forms

Namespace INTERFACEs
Public Interface IGrabberControl
    Inherits IBaseUserControl, IGrabberControlEvents, IAccessException

#Region "Methods"

    Sub ShowMonitor()
    Function CloseMonitor() As Boolean
    ReadOnly Property Monitor() As Form
    ReadOnly Property IsMonitorActive As Boolean

    Property IsMonitorAlwaysOnTop As Boolean


    Sub CreateTools()
    Sub CreateToolGrabberMenuItems()
    Sub InsertToolGrabberMenuItems()
    Sub InsertTools()

    ''' <summary>
    ''' Each of the grabber, image, behavior and video menu items and the record-status item has a
    ''' Create function, a Set method and a read-only property; only the Set method can change what
    ''' the property returns.
    ''' </summary>
    Function CreateToolGrabberMenuItemGrabber() As ToolStripMenuItem
    Sub SetToolGrabberMenuItemGrabber(value As ToolStripMenuItem)
    ReadOnly Property ToolGrabberMenuItemGrabber() As ToolStripMenuItem

    Function CreateToolGrabberMenuItemImage() As ToolStripMenuItem
    Sub SetToolGrabberMenuItemImage(value As ToolStripMenuItem)
    ReadOnly Property ToolGrabberMenuItemImage() As ToolStripMenuItem
    Function CreateToolGrabberMenuItemBehavior() As ToolStripMenuItem
    Sub SetToolGrabberMenuItemBehavior(value As ToolStripMenuItem)
    ReadOnly Property ToolGrabberMenuItemBehavior() As ToolStripMenuItem

    ''' <summary>
    ''' The CopClip, SaveAs and Zoom image items appear only as read-only properties, with no Create
    ''' or Set member in this contract.
    ''' </summary>
    ReadOnly Property ToolGrabberMenuItemImageCopClip() As ToolStripMenuItem
    ReadOnly Property ToolGrabberMenuItemImageSaveAs() As ToolStripMenuItem
    ReadOnly Property ToolGrabberMenuItemImageZoom() As ToolStripMenuItem

    Function CreateToolGrabberMenuItemVideo() As ToolStripMenuItem
    Sub SetToolGrabberMenuItemVideo(value As ToolStripMenuItem)
    ReadOnly Property ToolGrabberMenuItemVideo() As ToolStripMenuItem

    Function CreateToolGrabberStatusItemRecordStatus() As ToolStripItem
    Sub SetToolGrabberStatusItemRecordStatus(value As ToolStripItem)
    ReadOnly Property ToolGrabberStatusItemRecordStatus() As ToolStripItem

    ''' <summary>
    ''' vAndRun defaults to False when a caller omits it.
    ''' </summary>
    Function Connect(Optional vAndRun As Boolean = False) As Boolean
    Function Disconnect() As Boolean
    Sub ShowgSettingsDialog()
    Sub Run()
    Sub [Stop]()
    Function CopyClip() As Bitmap
    Function SaveImage(vFullFilename As String, vFormat As ImageFormat) As Boolean

    Sub SetFrameRecordControl(value As IFrameRecordControl)
    Sub OnWindowStateChanged(e As DALDATOR.Framework.Core.EventArgs.WindowStateChangedEventArgs)
#End Region

#Region "Properties"

    ReadOnly Property IsConnecting As Boolean
    ReadOnly Property IsFound As Boolean
    ReadOnly Property IsRunning As Boolean
    ReadOnly Property Display As IFrameDisplay
    ReadOnly Property BottomTop As Boolean
    ReadOnly Property FrameBuffers As IFrameBuffer()
    Sub SetPause(vPause As Boolean)
    ReadOnly Property Pause As Boolean
    Sub SetFrameRate(value As Double)
    ReadOnly Property FrameRate As Double

    Sub ShowZoom()
    Sub HideZoom()
    ReadOnly Property ZoomVisible As Boolean

    Sub SetThreadPriority(value As ThreadPriority)
    ReadOnly Property ThreadPriority As ThreadPriority
    ReadOnly Property ActiveFrameBuffer As IFrameBuffer
    ReadOnly Property FrameRecordControl As IFrameRecordControl

    ReadOnly Property InputVideoNorms As String()
    Sub SetInputVideoNorm(value As String)
    ReadOnly Property InputVideoNorm() As String

    ''' <summary>
    ''' gType is read-write, unlike most grabber state here, and matches by name the _EGTypeChanged
    ''' event in IGrabberControlEvents.
    ''' </summary>
    Property gType As IGrabber
#End Region

End Interface
End Namespace
