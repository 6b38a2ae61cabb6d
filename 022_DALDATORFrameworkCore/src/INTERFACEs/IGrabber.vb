Imports System.Drawing
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs
''' <summary>
''' Frame source contract. Most queries hand their result back through a ByRef argument instead of a
''' function result.
''' </summary>
Public Interface IGrabber
    Inherits IGrabberEvents, IBaseClassEx
    'IGrabber must be Stateless(Stateless = can be used in different threads)

#Region "Methods"
    Sub Discover()
    Sub Initialize()
    Sub Run()
    Sub [Stop]()
    Sub Unplug()
    Sub Lost()

    ReadOnly Property IsSettingsDialogProvided As Boolean
    Sub ShowgSettingsDialog()

    ''' <summary>
    ''' The caller passes a variable for the implementation to write. It does not receive a return
    ''' value.
    ''' </summary>
    Sub GetAccessible(ByRef vAccessible As Boolean)

    ''' <summary>
    ''' Frame access is split into lock, get and unlock calls. Locked reports whether the lock is
    ''' currently held.
    ''' </summary>
    Sub LockFrame()
    Sub GetFrameBuffer(ByRef vFrameBuffer As IFrameBuffer)
    Sub UnlockFrame()
    ReadOnly Property Locked As Boolean

    Sub GetName(ByRef vName As String)
    Sub GetSerialNumber(ByRef vSerialNumber As String)
    Sub GetSize(ByRef vSize As Size)
    Sub GetCompatibilityID(ByRef vCompatibilityID As String)

    Sub GetMaxFPS(ByRef vMaxFPS As Double)

    ''' <summary>
    ''' The norm list and the current norm come back ByRef, while SetInputVideoNorm takes its value
    ''' ByVal.
    ''' </summary>
    Sub GetInputVideoNorms(ByRef Array As String())
    Sub GetInputVideoNorm(ByRef Value As String)
    Sub SetInputVideoNorm(Value As String)
#End Region

#Region "Properties"

    ReadOnly Property StatusFlags As GrabberStatusFlags
    ReadOnly Property Assembly As System.Reflection.Assembly

    ''' <summary>
    ''' Returns the name of the assembly
    ''' Possibilities:
    ''' 1. From Attribute AssemblyTitle
    ''' 2. If Attribute AssemblyTitle not defined by
    ''' parsing the code base format and returning
    ''' 3. Name of the assembly Or codebase
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property AssemblyName As String

    ''' <summary>
    ''' Encoding the version of the assembly
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property AssemblyVersion As String


    ReadOnly Property Device As Object

    '''<summary>
    ''' Set this property to the Control that implements this Interface
    ''' via default IBaseclass Get-property
    '''</summary>
    Shadows Property Parent As Object

    ''' <summary>
    ''' The same value is also available through GetCompatibilityID by reference.
    ''' </summary>
    ReadOnly Property CompatibilityID As String

    ReadOnly Property PixelLocationOffset As Point
    Sub SetDefaultSettings()

#End Region
End Interface
End Namespace
