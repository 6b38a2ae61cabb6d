' Abstract base for capture devices: most public operations check a StatusFlags gate, call the
' matching Do hook that a subclass implements, update the flags only after the hook returns, and
' then raise the matching event. While that event is raised, EventSource holds its name. The
' lifecycle runs Discover, then found through CheckAvailibility, then Initialize, Run and Stop,
' then Unplug, and Dispose unplugs first. Frame access must follow LockFrame, GetFrameBuffer,
' UnlockFrame, tracked by a lock flag. Most wrappers send hook failures to BaseClass.SetError, and
' getters reset their ByRef output first so callers get a default value.
Imports System.Threading
Imports System.Reflection
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Helper
Imports System.Drawing

Namespace Classes

Partial Public MustInherit Class Grabber
  Inherits DALDATORBaseClassEx
  Implements IGrabber

#Region "events"

  ''' <summary>
  ''' Raised only by the On* triggers further down, each passing this grabber as sender.
  ''' </summary>
  Public Event _EDiscoverBegin As IGrabberEvents._EDiscoverBeginEventHandler Implements IGrabberEvents._EDiscoverBegin
  Public Event _EFound As IGrabberEvents._EFoundEventHandler Implements IGrabberEvents._EFound
  Public Event _EInitialized As IGrabberEvents._EInitializedEventHandler Implements IGrabberEvents._EInitialized
  Public Event _EInputVideoNormChanged As IGrabberEvents._EInputVideoNormChangedEventHandler Implements IGrabberEvents._EInputVideoNormChanged
  Public Event _EDiscoverEnd As IGrabberEvents._EDiscoverEndEventHandler Implements IGrabberEvents._EDiscoverEnd
  Public Event _ERun As IGrabberEvents._ERunEventHandler Implements IGrabberEvents._ERun
  Public Event _EStop As IGrabberEvents._EStopEventHandler Implements IGrabberEvents._EStop
  Public Event _EUnpluged As IGrabberEvents._EUnplugedEventHandler Implements IGrabberEvents._EUnpluged
  Public Event _ELost As IGrabberEvents._ELostEventHandler Implements IGrabberEvents._ELost
  Public Event _EDisposed As IGrabberEvents._EDisposedEventHandler Implements IGrabberEvents._EDisposed

#End Region

#Region "variables"

  ''' <summary>
  ''' Owner object exposed through Parent; Friend, so code in this assembly can also set it
  ''' directly.
  ''' </summary>
  Friend _Parent As Object

  ''' <summary>
  ''' Worker thread for a pending _ELost raise; while it is not Nothing, Lost ignores further calls.
  ''' </summary>
  Private _vThread As System.Threading.Thread
  ''' <summary>
  ''' True between a successful DoLockFrame and a successful DoUnlockFrame; read through Locked.
  ''' </summary>
  Private _vlocked As Boolean
  ''' <summary>
  ''' State consulted by every Able* gate and updated after each hook; also compared by the = and
  ''' &lt;&gt; operators.
  ''' </summary>
  Private _vStatusFlags As GrabberStatusFlags = New GrabberStatusFlags()
  Private _vAssembly As Assembly
  ''' <summary>
  ''' Set for the length of Dispose so that a re-entrant Dispose, for example from an event handler,
  ''' returns at once.
  ''' </summary>
  Private _vIsDisposing As Boolean

#End Region

#Region "custom abstract methods"

  ''' <summary>
  ''' The public wrappers call these hooks after their gates pass; calling a hook directly skips the
  ''' gate, the flag updates and the events.
  ''' </summary>
  Public MustOverride Sub DoDiscover()
  Public MustOverride Sub DoInitialize()
  Public MustOverride Sub DoRun()
  Public MustOverride Sub DoStop()
  Public MustOverride Sub DoUnplug()
  Public MustOverride Sub DoShowgSettingsDialog()
  Public MustOverride ReadOnly Property IsSettingsDialogProvided() As Boolean Implements IGrabber.IsSettingsDialogProvided
  ''' <summary>
  ''' CheckAvailibility passes StatusFlags.IsAccessible here, so this hook decides whether a
  ''' compatible device becomes found.
  ''' </summary>
  Public MustOverride Sub DoGetAccessible(ByRef vAccessible As Boolean)
  Public MustOverride Sub DoLockFrame()
  ''' <summary>
  ''' GetFrameBuffer calls this only while Locked is True.
  ''' </summary>
  Public MustOverride Sub DoGetFrameBuffer(ByRef vFrameBuffer As IFrameBuffer)
  Public MustOverride Sub DoUnlockFrame()
  Public MustOverride Sub DoGetName(ByRef vName As String)
  Public MustOverride Sub DoGetSerialNumber(ByRef vSerialNumber As String)

#Region "get/set methods"

  'get max size 
  Public MustOverride Sub DoGetSize(ByRef vSizes As Size)

  'get max fps
  Public MustOverride Sub DoGetMaxFPS(ByRef vMaxFPS As Double)

  'get current input video norm
  'options - defined by grabber
  Public MustOverride Sub DoGetVideoInputNorm(ByRef value As String)

  'get possible input video norm
  'options - defined by grabber
  Public MustOverride Sub DoGetInputVideoNorms(ByRef vArray As String())

  'set input video norm
  'options - defined by grabber
  Public MustOverride Sub DoSetInputVideoNorm(ByVal value As String)

#End Region

  Public MustOverride ReadOnly Property Device() As Object Implements IGrabber.Device

  ''' <summary>
  ''' We will use this to compensate for possible visual misalignment caused by different OS window settings (i.e. fonts size)
  ''' </summary>
  Public MustOverride ReadOnly Property PixelLocationOffset() As Point Implements IGrabber.PixelLocationOffset

  Public MustOverride Sub DoSetDefaultSettings()
  Public MustOverride Sub DoDispose()

#End Region

#Region "helper methods"

  ''' <summary>
  ''' Returns Object because there is no As clause, so callers wrap the result in CBool. It scans
  ''' the GetInputVideoNorms list for an exact match; that list is never empty and holds MsgUnknown
  ''' when the grabber reports none, and a Nothing grabber gives False.
  ''' </summary>
  Public Shared Function CheckInputVideoNormExists(ByVal vToBeCheckedInputVideoNorm As String, ByVal vGrabberImpl As IGrabber)
    If vGrabberImpl Is Nothing Then
    Else
      Dim vInputVideoNorms As String() = Nothing
      vGrabberImpl.GetInputVideoNorms(vInputVideoNorms)
      If vInputVideoNorms Is Nothing Then Return False
      If vInputVideoNorms.Length = 0 Then Return False
      For Each s As String In vInputVideoNorms
        If vToBeCheckedInputVideoNorm = s Then
          Return True
        End If
      Next
    End If
    Return False
  End Function

  Public Shared Function CheckInputVideoNormSelected(ByVal vInputVideoNorm As String, ByVal vGrabberImpl As IGrabber)
    Dim vfeedbackInputVideoNorm As String = Nothing
    vGrabberImpl.GetInputVideoNorm(vfeedbackInputVideoNorm)
    Return vInputVideoNorm = vfeedbackInputVideoNorm
  End Function

#End Region

#Region "public methods"

  ''' <summary>
  ''' Links the status flags back to this grabber before any lifecycle call can reach them.
  ''' </summary>
  Public Sub New()
    MyBase.New(True)
    _vStatusFlags.BaseClass.SetClassParent(Me)
  End Sub

  ''' <summary>
  ''' Restarts discovery from scratch: Unplug clears IsFound and IsInitialized, so a second Discover
  ''' does not stack on a device already found. DiscoverFlags(True) raises _EDiscoverBegin,
  ''' DoDiscover searches, and the Finally raises _EDiscoverEnd even when DoDiscover throws.
  ''' </summary>
  Public Overridable Sub Discover() Implements IGrabber.Discover

    If Not Me.StatusFlags.AbleToDiscover Then
      Exit Sub
    End If

    '- dont't think we should start multiple discovers sequences
    'so we unplug the grabber if not found to start all
    'the sequence for this grabber from unplug
    Me.Unplug()

    ' Unplug returned without clearing IsFound, for example because Stop left the grabber running,
    ' so discovery is abandoned.
    If Me.StatusFlags.IsFound Then
      Exit Sub
    End If

    Me.DiscoverFlags(True)

    Try
      Me.DoDiscover()
    Catch ex As Exception
      Throw ex
    Finally
      Me.DiscoverFlags(False)
    End Try

  End Sub

  ''' <summary>
  ''' Decides whether the device is found: first compatibility by ID substring, then accessibility,
  ''' then it sets IsFound and calls DiscoverFlags(True). That call now takes the found branch,
  ''' raising _EFound and running Initialize. When a check fails, IsFound is returned as it was, not
  ''' reset to False.
  ''' </summary>
  Public Overridable Function CheckAvailibility() As Boolean

    '- check if compatible

    Dim vCompatibilityID As String = Me.CompatibilityID
    Dim IsCompatibile As Boolean = True
    ' An empty CompatibilityID accepts any device; otherwise it must occur inside the grabber's
    ' ID. With ID "CamPro", a CompatibilityID of "Cam" gives IndexOf 0 and "Pro" gives 3, both
    ' compatible, while "Cap" gives -1, incompatible.
    If Not String.IsNullOrEmpty(vCompatibilityID) Then
      Dim vGrabberCompatibilityID As String = Nothing
      Me.GetCompatibilityID(vGrabberCompatibilityID)
      IsCompatibile = (vGrabberCompatibilityID.IndexOf(vCompatibilityID) > -1)
    End If

    Me.StatusFlags.IsCompatibile = IsCompatibile
    If Not IsCompatibile Then
      Return Me.StatusFlags.IsFound
    End If

    '- check if accessible

    Me.GetAccessible(Me.StatusFlags.IsAccessible)
    If Not Me.StatusFlags.IsAccessible Then
      Return Me.StatusFlags.IsFound
    End If

    '- set as found

    Me.StatusFlags.IsFound = True

    Me.DiscoverFlags(True)

    Return Me.StatusFlags.IsFound

  End Function

  ''' <summary>
  ''' Raises the discovery events, choosing the begin branch by IsFound: before a device is found
  ''' the call gives _EDiscoverBegin, after it gives _EFound and then Initialize. Handler exceptions
  ''' are wrapped in ExOnEventException and thrown on, unlike the SetError path of the other
  ''' wrappers.
  ''' </summary>
  Private Sub DiscoverFlags(ByVal vIsBegin As Boolean)

    'Guard - do we have to do something?
    If Not Me._vStatusFlags.AbleToDiscover Then
      Exit Sub
    End If

    If vIsBegin Then
      If Me._vStatusFlags.IsFound Then
        'NOTE
        'BEFORE ANY FURTHER INITIALIZATIONS, PLEASE MAKE SURE
        'THAT YOU SET THE REQUIRED GRABBER-PARAMETERS 
        'IN THE _EFOUND HANDLER
        Me._vStatusFlags.EventSource = "_EFound"
        ' A handler can set Cancel on the args to reject the device: IsFound is cleared and the
        ' jump to the label skips Initialize.
        Try
          Dim vArgs As New GrabberFoundEventArgs(Me)
          Me.OnFound(vArgs)
          If vArgs.Cancel Then
            Me._vStatusFlags.IsFound = False
            GoTo ResetEventSource
          End If
        Catch ex As Exception
          Throw New ExOnEventException("OnFound", ex)
        End Try
        'after parameters are set and "cancel" was eventuelly 
        'not requestet from user then we can initialize this grabber
        Me.Initialize()
      Else
        Me._vStatusFlags.EventSource = "_EDiscoverBegin"
        Try
          Me.OnDiscoverBegin(System.EventArgs.Empty)
        Catch ex As Exception
          Throw New ExOnEventException("OnDiscoverBegin", ex)
        End Try
      End If
    Else
      Me._vStatusFlags.EventSource = "_EDiscoverEnd"
      Try
        Me.OnDiscoverEnd(System.EventArgs.Empty)
      Catch ex As Exception
        Throw New ExOnEventException("OnDiscoverEnd", ex)
      End Try
    End If
' Reached both by falling through and by the Cancel jump, so EventSource is cleared on every path
' that does not throw.
ResetEventSource:
    Me._vStatusFlags.EventSource = Nothing

  End Sub

  ''' <summary>
  ''' IsInitialized is set before _EInitialized is raised, so handlers see the new state; a throwing
  ''' DoInitialize leaves it False.
  ''' </summary>
  Public Overridable Sub Initialize() Implements IGrabber.Initialize

    If Not Me._vStatusFlags.AbleToInitialize Then
      Exit Sub
    End If

    Try
      Me.DoInitialize()
      Me._vStatusFlags.IsInitialized = True

      'event triggering
      Me._vStatusFlags.EventSource = "_EInitialized"
      Me.OnInitialized(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing

    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' IsRunning becomes True only after DoRun returns, so a throwing DoRun leaves the grabber marked
  ''' as not running.
  ''' </summary>
  Public Overridable Sub Run() Implements IGrabber.Run

    If Not Me._vStatusFlags.AbleToRun Then
      Exit Sub
    End If

    Try

      Me.DoRun()
      Me._vStatusFlags.IsRunning = True

      'event triggering
      Me._vStatusFlags.EventSource = "_ERun"
      Me.OnRun(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing

    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' IsRunning is cleared only when DoStop returns; Unplug relies on this to tell whether stopping
  ''' worked.
  ''' </summary>
  Public Overridable Sub [Stop]() Implements IGrabber.Stop

    If Not Me._vStatusFlags.AbleToStop Then
      Exit Sub
    End If

    Try
      Me.DoStop()
      Me._vStatusFlags.IsRunning = False

      'event triggering
      Me._vStatusFlags.EventSource = "_EStop"
      Me.OnStop(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing

    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Not (literally) Unplug a grabber
  ''' </summary>
  Public Overridable Sub Unplug() Implements IGrabber.Unplug

    If Not Me._vStatusFlags.AbleToUnplug Then
      Exit Sub
    End If

    ' Stop must succeed first; if the grabber is still running afterwards, unplugging is abandoned
    ' and the device stays found and initialized.
    Me.Stop()
    If Me.StatusFlags.IsRunning Then
      Exit Sub
    End If

    ' IsFound is cleared before OnUnpluged so that it logs Success; a throwing DoUnplug leaves
    ' both flags set.
    Try
      Me.DoUnplug()
      Me._vStatusFlags.IsInitialized = False
      Me._vStatusFlags.IsFound = False

      'event triggering
      Me._vStatusFlags.EventSource = "_EUnpluged"
      Me.OnUnpluged(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing

    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Lost a Grabber
  ''' </summary>
  Public Overridable Sub Lost() Implements IGrabber.Lost

    If Not Me._vStatusFlags.AbleToLost Then
      Exit Sub
    End If

    ' Only one lost notification runs at a time: further calls return while the worker thread
    ' exists.
    If Not Me._vThread Is Nothing Then Exit Sub

    'event triggering
    Me._vThread = New Threading.Thread(AddressOf Me.DoLost)
    ' The new thread is a foreground thread by default, so the caller returns at once and _ELost
    ' handlers run off the caller's thread.
    Me._vThread.Start()

  End Sub

  ''' <summary>
  ''' Worker body for Lost; clearing _vThread in Finally lets the next Lost call start a new
  ''' notification.
  ''' </summary>
  Private Sub DoLost()

    Try
      Me._vStatusFlags.EventSource = "_ELost"
      Me.OnLost(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing
    Catch ex As Exception
      ' This runs on its own thread, where a throw would end the process: the error is recorded
      ' and not thrown on. SetError throws even with False while its message box is disabled.
      Try
        Me.BaseClass.SetError(ex, False)
      Catch
      End Try
    Finally
      'free thread var
      Me._vThread = Nothing
    End Try

  End Sub

  ''' <summary>
  ''' Show Grabber settings dialog
  ''' </summary>
  Public Overridable Sub ShowgSettingsDialog() Implements IGrabber.ShowgSettingsDialog

    ' Does nothing when the subclass reports no dialog.
    If Not Me.IsSettingsDialogProvided Then
      Exit Sub
    End If

    Try
      Me.DoShowgSettingsDialog()
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' vAccessible is not reset beforehand, so on failure it keeps whatever it held or the hook
  ''' wrote.
  ''' </summary>
  Public Overridable Sub GetAccessible(ByRef vAccessible As Boolean) Implements IGrabber.GetAccessible
    Try
      Me.DoGetAccessible(vAccessible)
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' A second lock is refused: the call sends an error to SetError instead of calling DoLockFrame
  ''' again. _vlocked is set only after DoLockFrame returns.
  ''' </summary>
  Public Overridable Sub LockFrame() Implements IGrabber.LockFrame
    Try
      If Me.Locked Then
        Throw New Exception("Frame is locked. Please unlock frame first and then use " + MethodBase.GetCurrentMethod.Name + ".")
      End If
      Me.DoLockFrame()
      Me._vlocked = True
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
  End Sub

  Public Overridable ReadOnly Property Locked() As Boolean Implements IGrabber.Locked
    Get
      Return Me._vlocked
    End Get
  End Property

  ''' <summary>
  ''' Needs a prior LockFrame; without it, vFrameBuffer is left as passed and an error goes to
  ''' SetError.
  ''' </summary>
  Public Overridable Sub GetFrameBuffer(ByRef vFrameBuffer As IFrameBuffer) Implements IGrabber.GetFrameBuffer
    Try
      If Not Me.Locked Then
        Throw New Exception("Frame not locked. Please lock frame first and then use " + MethodBase.GetCurrentMethod.Name + ".")
      End If
      Me.DoGetFrameBuffer(vFrameBuffer)
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' Unlocking a frame that is not locked is a silent no-op, so cleanup code can call this
  ''' unconditionally.
  ''' </summary>
  Public Overridable Sub UnlockFrame() Implements IGrabber.UnlockFrame
    Try
      If Not Me.Locked Then
        Exit Sub
      End If
      Me.DoUnlockFrame()
      Me._vlocked = False
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' vName is reset first, so a disallowed call gives an empty string, and so does a failing one
  ''' unless the hook wrote before throwing.
  ''' </summary>
  Public Overridable Sub GetName(ByRef vName As String) Implements IGrabber.GetName

    'clear arg
    vName = String.Empty

    Try
      If Me.StatusFlags.AbleToGetName() Then
        Me.DoGetName(vName)
      End If
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  Public Overridable Sub GetSerialNumber(ByRef vSerialNumber As String) Implements IGrabber.GetSerialNumber

    'clear arg
    vSerialNumber = String.Empty

    Try
      ' Gated by the same AbleToGetName flag as GetName.
      If Me.StatusFlags.AbleToGetName() Then
        Me.DoGetSerialNumber(vSerialNumber)
      End If
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  Public Overridable Sub GetSize(ByRef vSizes As Size) Implements IGrabber.GetSize
    ' Stays 0 by 0 when AbleToGetSize is False or the hook fails before writing.
    vSizes = New Size(0, 0)
    Try
      If StatusFlags.AbleToGetSize Then
        Me.DoGetSize(vSizes)
      End If
    Catch ex As Exception
      BaseClass.SetError(ex, True)
    End Try
  End Sub

  Public Overridable Sub GetCompatibilityID(ByRef vCompatibilityID As String) Implements IGrabber.GetCompatibilityID

    'clear arg
    vCompatibilityID = String.Empty

    Try
      If Me.StatusFlags.AbleToGetCompatibilityID() Then
        Me.DoGetCompatibilityID(vCompatibilityID)
      End If
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Uses the base Grabber type, not the runtime type, so every subclass that keeps this default
  ''' reports the same ID, "Grabber".
  ''' </summary>
  Public Overridable Sub DoGetCompatibilityID(ByRef vCompatibilityID As String)
    vCompatibilityID = GetType(Grabber).Name
  End Sub

  ''' <summary>
  ''' Goes through GetCompatibilityID, so it reads empty when AbleToGetCompatibilityID is False.
  ''' </summary>
  Public Overridable ReadOnly Property CompatibilityID() As String Implements IGrabber.CompatibilityID
    Get
      Dim vID As String = Nothing
      Me.GetCompatibilityID(vID)
      Return vID
    End Get
  End Property

  ''' <summary>
  ''' Falls back to 25 frames per second when the hook leaves the value untouched.
  ''' </summary>
  Public Overridable Sub GetMaxFPS(ByRef vMaxFPS As Double) Implements IGrabber.GetMaxFPS

    'default
    vMaxFPS = 25.0R

    Try
      Me.DoGetMaxFPS(vMaxFPS)
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Never returns empty: a null or empty result, including one after a hook failure, becomes
  ''' MsgUnknown in the Finally.
  ''' </summary>
  Public Overridable Sub GetInputVideoNorm(ByRef value As String) Implements IGrabber.GetInputVideoNorm
    'clear arg
    value = String.Empty
    Try
      Me.DoGetVideoInputNorm(value)
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    Finally
      If String.IsNullOrEmpty(value) Then
        value = Helper.Constants.MsgUnknown
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Array.Resize on Nothing creates a new empty array, so the Finally can always read Length. The
  ''' result always holds at least one entry, a lone MsgUnknown when the hook gave nothing.
  ''' </summary>
  Public Overridable Sub GetInputVideoNorms(ByRef vArray As String()) Implements IGrabber.GetInputVideoNorms
    'clear arg
    System.Array.Resize(vArray, 0)
    Try
      Me.DoGetInputVideoNorms(vArray)
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    Finally
      If vArray Is Nothing Then
        System.Array.Resize(vArray, 0)
      End If
      If vArray.Length = 0 Then
        System.Array.Resize(vArray, 1)
        vArray(0) = Helper.Constants.MsgUnknown
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Changes the norm only when it is offered and not already current. With norms PAL and NTSC and
  ''' PAL current, NTSC calls DoSetInputVideoNorm and raises _EInputVideoNormChanged; PAL, or an
  ''' unlisted SECAM, does nothing and raises no error.
  ''' </summary>
  Public Overridable Sub SetInputVideoNorm(ByVal value As String) Implements IGrabber.SetInputVideoNorm
    'you can only try to set input video norm to a valid value
    Dim vInputVideoNormExists As Boolean = CBool(CheckInputVideoNormExists(value, Me))
    Dim vInputVideoNormIsSelected As Boolean = CBool(CheckInputVideoNormSelected(value, Me))
    If vInputVideoNormExists AndAlso Not vInputVideoNormIsSelected Then
      Try
        Me.DoSetInputVideoNorm(value)
        Me.OnInputVideoNormChanged(System.EventArgs.Empty)
      Catch ex As Exception
        Me.BaseClass.SetError(ex, True)
      End Try
    End If
  End Sub

  Public Overridable ReadOnly Property StatusFlags() As GrabberStatusFlags Implements IGrabber.StatusFlags
    Get
      Return Me._vStatusFlags
    End Get
  End Property

  Public Overridable ReadOnly Property Assembly() As Reflection.Assembly Implements IGrabber.Assembly
    Get
      Dim vSystemType As System.Type = Me.GetType()
      Return vSystemType.Assembly
    End Get
  End Property

  ''' <summary>
  ''' Returns the runtime type's name, not the assembly's, with underscores turned into spaces.
  ''' </summary>
  Public Overridable ReadOnly Property AssemblyName() As String Implements IGrabber.AssemblyName
    Get
      Dim vSystemType As System.Type = Me.GetType()
      Dim vResultName As String = vSystemType.Name
      If Not vResultName Is Nothing Then
        vResultName = vResultName.Replace("_", Space(1))
      End If
      vSystemType = Nothing
      Return vResultName
    End Get
  End Property

  Public Overridable ReadOnly Property AssemblyVersion() As String Implements IGrabber.AssemblyVersion
    Get
      Dim vSystemType As System.Type = Me.GetType()
      ' AssemblyQualifiedName reads "Type, Assembly, Version=…, Culture=…, PublicKeyToken=…".
      ' Field 2 is " Version=…", and removing the label and the spaces leaves the bare version
      ' number.
      Dim vResultVersion As String = vSystemType.AssemblyQualifiedName
      vResultVersion = Trim(vResultVersion.Split(","c)(2).Replace("Version=", Nothing))
      vSystemType = Nothing
      Return vResultVersion
    End Get
  End Property

  Public Overridable Property Parent() As Object Implements IGrabber.Parent
    Get
      Return Me._Parent
    End Get
    Set(ByVal value As Object)
      Me._Parent = value
    End Set
  End Property

  Public Overridable Sub SetDefaultSettings() Implements IGrabber.SetDefaultSettings
    Try
      Me.DoSetDefaultSettings()
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' Value equality, not identity: instances with equal CompatibilityID and equal StatusFlags,
  ''' compared by GrabberStatusFlags' own =, are equal. Use Is for identity.
  ''' </summary>
  Public Shared Operator =(ByVal Obj1 As Grabber, ByVal Obj2 As Grabber) As Boolean
    If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then Return True
    If Not Obj1 Is Nothing AndAlso Obj2 Is Nothing Then Return False
    If Obj1 Is Nothing AndAlso Not Obj2 Is Nothing Then Return False

    Return _
      Obj1.CompatibilityID = _
        Obj2.CompatibilityID AndAlso _
          Obj1.StatusFlags = _
            Obj2.StatusFlags

  End Operator

  ''' <summary>
  ''' Mirrors =; Or evaluates both comparisons, so both CompatibilityID getters always run.
  ''' </summary>
  Public Shared Operator <>(ByVal Obj1 As Grabber, ByVal Obj2 As Grabber) As Boolean
    If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then Return False
    If Not Obj1 Is Nothing AndAlso Obj2 Is Nothing Then Return True
    If Obj1 Is Nothing AndAlso Not Obj2 Is Nothing Then Return True

    Return _
      (Not Obj1.CompatibilityID = _
        Obj2.CompatibilityID) Or _
      (Obj1.StatusFlags <> _
        Obj2.StatusFlags)

  End Operator

#End Region

#Region "event triggers"

  Public Overridable Sub OnDiscoverBegin(ByVal e As System.EventArgs) Implements IGrabberEvents.OnDiscoverBegin
    ' Logs the MsgProzessBegin template with x1 replaced by the method name and the grabber type
    ' name.
    Debug.WriteLine(Me, Helper.Constants.MsgProzessBegin.Replace("x1", MethodBase.GetCurrentMethod.Name + " {Cur Grabber type=" + Me.GetType().Name.Replace("_", Space(1)) + "}"))
    RaiseEvent _EDiscoverBegin(Me, e)
  End Sub

  Public Overridable Sub OnFound(ByVal e As GrabberFoundEventArgs) Implements IGrabberEvents.OnFound
    RaiseEvent _EFound(Me, e)
  End Sub

  Public Overridable Sub OnInitialized(ByVal e As System.EventArgs) Implements IGrabberEvents.OnInitialized
    Dim vMaxBitmapSize As New Size
    Me.GetSize(vMaxBitmapSize)
    Dim vMaxFPS As Integer = 0
    ' vMaxFPS is an Integer passed to a ByRef Double, so the value goes through a temporary and is
    ' rounded on return: 29.97 logs as 30.
    Me.GetMaxFPS(vMaxFPS)
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name + " {bitmap max size=" + vMaxBitmapSize.ToString + "; max fps=" + CStr(vMaxFPS) + "}")
    RaiseEvent _EInitialized(Me, e)
  End Sub

  ''' <summary>
  ''' SetInputVideoNorm calls this after a change, and it logs the size reported under the new norm;
  ''' no EventSource is set around this raise.
  ''' </summary>
  Public Sub OnInputVideoNormChanged(ByVal e As System.EventArgs) Implements IGrabberEvents.OnInputVideoNormChanged
    Dim vMaxBitmapSize As New Size
    Me.GetSize(vMaxBitmapSize)
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name + " {bitmap max size=" + vMaxBitmapSize.ToString + "}")
    RaiseEvent _EInputVideoNormChanged(Me, e)
  End Sub

  Public Overridable Sub OnDiscoverEnd(ByVal e As System.EventArgs) Implements IGrabberEvents.OnDiscoverEnd
    ' Logs 1 or 0 found, taken from IsFound at the end of discovery.
    Debug.WriteLine(Me, Helper.Constants.MsgProzessEnd.Replace("x1", MethodBase.GetCurrentMethod.Name + " {" & IIf(Me.StatusFlags.IsFound, "1", "0") & " found}"))
    RaiseEvent _EDiscoverEnd(Me, e)
  End Sub

  Public Overridable Sub OnRun(ByVal e As System.EventArgs) Implements IGrabberEvents.OnRun
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name)
    RaiseEvent _ERun(Me, e)
  End Sub

  Public Overridable Sub OnStop(ByVal e As System.EventArgs) Implements IGrabberEvents.OnStop
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name)
    RaiseEvent _EStop(Me, e)
  End Sub

  Public Overridable Sub OnUnpluged(ByVal e As System.EventArgs) Implements IGrabberEvents.OnUnpluged
    ' Logs Success when IsFound is already cleared, which Unplug does after DoUnplug.
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name + " {" & IIf(Not Me.StatusFlags.IsFound, "Success", "Failed") & "}")
    RaiseEvent _EUnpluged(Me, e)
  End Sub

  Public Overridable Sub OnLost(ByVal e As System.EventArgs) Implements IGrabberEvents.OnLost
    RaiseEvent _ELost(Me, e)
  End Sub

  Public Overridable Sub OnDisposed(ByVal e As System.EventArgs) Implements IGrabberEvents.OnDisposed
    Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name)
    RaiseEvent _EDisposed(Me, e)
  End Sub

  ''' <summary>
  ''' Unplug, and so Stop, runs before DoDispose. The status flags and the base are disposed even
  ''' when DoDispose fails, and _vIsDisposing blocks re-entry until the end.
  ''' </summary>
  Public Overrides Sub Dispose()
    If Me.IsDisposed Or Me._vIsDisposing Then Exit Sub
    Me._vIsDisposing = True
    Me.Unplug()
    Try
      Me.DoDispose()
      Me._vStatusFlags.IsDisposed = True
      'event triggering
      Me._vStatusFlags.EventSource = "_EDisposed"
      Me.OnDisposed(New System.EventArgs)
      Me._vStatusFlags.EventSource = Nothing
    Catch ex As Exception
      Me.BaseClass.SetError(ex, True)
    End Try
    Me._vStatusFlags.Dispose()
    MyBase.Dispose()
    Me._vIsDisposing = False
  End Sub

#End Region

#Region "overwriten methods/operators"

  ''' <summary>
  ''' Combines the runtime type name, ".dll v" and the version from AssemblyVersion.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.AssemblyName + ".dll v" + Me.AssemblyVersion
  End Function

#End Region

End Class

End Namespace
