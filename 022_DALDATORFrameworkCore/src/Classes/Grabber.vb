' Abstract base for a frame-grabber driver, where each public operation wraps a subclass Do* hook.
' The lifecycle operations first check a GrabberStatusFlags permission, call the hook, update the
' flags only once the hook returns, and then raise the matching event. Hook failures are routed to
' BaseClass.SetError. The device lifecycle runs Discover (CheckAvailibility marks the device
' found, raises _EFound and then calls Initialize), then Run and Stop, then Unplug and Dispose,
' with Unplug stopping first and Dispose unplugging first. While an On* method raises its event,
' StatusFlags.EventSource holds that event's name and is cleared afterwards. Frame data is read by
' LockFrame, GetFrameBuffer and UnlockFrame in that order.
Imports System.Drawing
Imports System.Threading
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
    Public MustInherit Class Grabber
        Inherits DALDATORBaseClassEx
        Implements INTERFACEs.IGrabber

#Region " Check "

        ''' <summary>
        ''' Reports whether the grabber lists the given norm in GetInputVideoNorms, by exact string
        ''' comparison; a Nothing grabber or an empty list gives False. For a Grabber the list is
        ''' never empty, because GetInputVideoNorms substitutes Constants.MsgUnknown.
        ''' </summary>
        Public Shared Function CheckInputVideoNormExists(ByVal vToBeCheckedInputVideoNorm As String, ByVal vGrabberImpl As INTERFACEs.IGrabber)

            If (vGrabberImpl Is Nothing) Then
                Return False
            End If

            Dim vSupportetSignalTypes As String() = Nothing
            vGrabberImpl.GetInputVideoNorms(vSupportetSignalTypes)

            If (vSupportetSignalTypes Is Nothing) OrElse (vSupportetSignalTypes.Length = 0) Then
                Return False
            End If

            For Each vCurInputVideoNorm As String In vSupportetSignalTypes
                If (vToBeCheckedInputVideoNorm = vCurInputVideoNorm) Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Compares against the grabber's current norm; since Grabber.GetInputVideoNorm turns an
        ''' empty norm into Constants.MsgUnknown, passing that constant matches a grabber whose norm
        ''' is unknown.
        ''' </summary>
        Public Shared Function CheckInputVideoNormSelected(ByVal vInputVideoNorm As String, ByVal vGrabberImpl As INTERFACEs.IGrabber)

            Dim vSelected As String = Nothing
            vGrabberImpl.GetInputVideoNorm(vSelected)

            Return vInputVideoNorm = vSelected

        End Function

#End Region

        ''' <summary>
        ''' Ten events mirror the lifecycle, each raised only from its On* method below, so a
        ''' subclass that overrides an Overridable On* method must call the base version or the
        ''' event is not raised.
        ''' </summary>
        Public Event _EDiscoverBegin(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EDiscoverBegin
        Public Event _EFound(ByVal sender As Object, ByVal e As EventArgs.GrabberFoundEventArgs) Implements INTERFACEs.IGrabberEvents._EFound
        Public Event _EInitialized(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EInitialized
        Public Event _EInputVideoNormChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EInputVideoNormChanged
        Public Event _EDiscoverEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EDiscoverEnd
        Public Event _ERun(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._ERun
        Public Event _EStop(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EStop
        Public Event _EUnpluged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EUnpluged
        Public Event _ELost(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._ELost
        Public Event _EDisposed(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents._EDisposed

        Sub New()

            MyBase.New(True)
            ' The _vStatusFlags field initializer has already run once MyBase.New returns, so the
            ' flags object exists here and is told which grabber owns it.
            _vStatusFlags.BaseClass.SetClassParent(Me)

        End Sub

        Public MustOverride Sub DoDiscover()

        ''' <summary>
        ''' Unplugs first so any device found earlier is stopped and released; if it is still marked
        ''' found afterwards, because unplugging was not allowed or DoUnplug failed, discovery is
        ''' abandoned. Otherwise _EDiscoverBegin is raised, DoDiscover searches, and _EDiscoverEnd
        ''' is raised in the Finally even when the search throws, the exception then propagating to
        ''' the caller.
        ''' </summary>
        Public Overridable Sub Discover() Implements INTERFACEs.IGrabber.Discover
            If Not StatusFlags.AbleToDiscover Then
                Return
            End If

            Unplug()

            If StatusFlags.IsFound Then
                Return
            End If

            ' IsFound is False at this point, so DiscoverFlags takes its Begin branch and raises
            ' _EDiscoverBegin.
            DiscoverFlags(True)
            Try
                DoDiscover()
            Catch ex As Exception
                Throw ex
            Finally
                DiscoverFlags(False)
            End Try

        End Sub

        ''' <summary>
        ''' Marks the device found when it passes a compatibility test and an accessibility test,
        ''' and returns IsFound. The compatibility test passes when CompatibilityID is empty or is a
        ''' substring of the ID from GetCompatibilityID: "AB" inside "XABY" gives IndexOf 1 and
        ''' passes, inside "XYZ" it gives -1 and fails. With the default hook both sides are
        ''' "Grabber", so the test passes. A failed test returns the current IsFound unchanged.
        ''' </summary>
        Public Overridable Function CheckAvailibility() As Boolean

            ' Compare CompatibilityID
            Dim vCurDriverCompatibilityID As String = Me.CompatibilityID
            Dim vResult As Boolean = True
            If Not String.IsNullOrEmpty(vCurDriverCompatibilityID) Then
                Dim vDriverCompatibilityID As String = Nothing
                Me.GetCompatibilityID(vDriverCompatibilityID)
                vResult = vDriverCompatibilityID.IndexOf(vCurDriverCompatibilityID) > -1
            End If
            StatusFlags.IsCompatibile = vResult
            If Not vResult Then
                Return StatusFlags.IsFound
            End If

            ' IsAccessible is a property passed ByRef, so VB copies the hook's answer back through
            ' its setter when the call returns.
            Me.GetAccessible(StatusFlags.IsAccessible)
            If Not StatusFlags.IsAccessible Then
                Return StatusFlags.IsFound
            End If

            StatusFlags.IsFound = True
            ' IsFound was just set, so DiscoverFlags takes its Found branch: _EFound handlers see
            ' the device as found, and unless one cancels, Initialize runs.
            Me.DiscoverFlags(True)

            Return StatusFlags.IsFound

        End Function

        ''' <summary>
        ''' Maps the call to one event. True with IsFound False raises _EDiscoverBegin, True with
        ''' IsFound True raises _EFound and then initializes, and False raises _EDiscoverEnd.
        ''' Handler exceptions are wrapped in ExOnEventException naming the On* method. Nothing
        ''' happens when AbleToDiscover is False.
        ''' </summary>
        Private Sub DiscoverFlags(Byval vIsBegin As Boolean)

            ' Check Discover is allowd 
            If Not _vStatusFlags.AbleToDiscover Then
                Return
            End If
            ' Perform 
            If vIsBegin Then

                If _vStatusFlags.IsFound Then        ' Found

                    _vStatusFlags.EventSource = "_EFound"
                    Try
                        Dim vGrabberFoundEventArgs As New EventArgs.GrabberFoundEventArgs(Me)
                        Me.OnFound(vGrabberFoundEventArgs)
                        ' A handler that sets Cancel rejects the device: IsFound is reverted and
                        ' Initialize is skipped, so the grabber stays unfound.
                        If vGrabberFoundEventArgs.Cancel Then
                            _vStatusFlags.IsFound = False
                            _vStatusFlags.EventSource = Nothing
                            Return
                        End If
                    Catch ex As Exception
                        Throw New ExOnEventException("OnFound", ex)
                    End Try

                    Me.Initialize()

                Else                                ' Begin

                    _vStatusFlags.EventSource = "_EDiscoverBegin"
                    Try
                        Me.OnDiscoverBegin(System.EventArgs.Empty)
                    Catch ex As Exception
                        Throw New ExOnEventException("OnDiscoverBegin", ex)
                    End Try

                End If

            Else                                    ' End

                _vStatusFlags.EventSource = "_EDiscoverEnd"
                Try
                    Me.OnDiscoverEnd(System.EventArgs.Empty)
                Catch ex As Exception
                    Throw New ExOnEventException("OnDiscoverEnd", ex)
                End Try

            End If

            _vStatusFlags.EventSource = Nothing

        End Sub

        Public MustOverride Sub DoInitialize()

        ''' <summary>
        ''' Initialize, Run, Stop and Unplug share one shape: permission check, hook, flag change,
        ''' event. If the hook throws, the flag keeps its previous value, no event is raised and the
        ''' exception goes to SetError.
        ''' </summary>
        Public Overridable Sub Initialize() Implements INTERFACEs.IGrabber.Initialize
            ' Check initialize is allowd 
            If Not _vStatusFlags.AbleToInitialize Then
                Return
            End If
            ' Perform 
            Try
                Me.DoInitialize()
                _vStatusFlags.IsInitialized = True
                _vStatusFlags.EventSource = "_EInitialized"
                Me.OnInitialized(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoRun()

        Public Overridable Sub Run() Implements INTERFACEs.IGrabber.Run
            ' Check run is allowd 
            If Not _vStatusFlags.AbleToRun Then
                Return
            End If
            ' Perform 
            Try
                Me.DoRun()
                ' IsRunning changes only after DoRun returned, so a failing DoRun raises no _ERun
                ' and leaves the running state as it was.
                _vStatusFlags.IsRunning = True
                _vStatusFlags.EventSource = "_ERun"
                Me.OnRun(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoStop()

        Public Overridable Sub [Stop]() Implements INTERFACEs.IGrabber.Stop
            ' Check stop is allowd 
            If Not _vStatusFlags.AbleToStop Then
                Return
            End If
            ' Perform 
            Try
                Me.DoStop()
                ' A DoStop that throws keeps IsRunning True, and Unplug checks exactly that after
                ' calling Stop, so the unplug is then skipped.
                _vStatusFlags.IsRunning = False
                _vStatusFlags.EventSource = "_EStop"
                Me.OnStop(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoUnplug()

        ''' <summary>
        ''' Proceeds only when the grabber is no longer running after Stop; a successful DoUnplug
        ''' clears IsInitialized and IsFound, which lets a following Discover search again.
        ''' </summary>
        Public Overridable Sub Unplug() Implements INTERFACEs.IGrabber.Unplug
            ' Check unplug is allowd 
            If Not _vStatusFlags.AbleToUnplug Then
                Return
            End If
            ' Stop grabber 
            [Stop]()
            ' Check if still running
            If StatusFlags.IsRunning Then
                Return
            End If

            ' Perform 
            Try
                Me.DoUnplug()
                _vStatusFlags.IsInitialized = False
                _vStatusFlags.IsFound = False
                _vStatusFlags.EventSource = "_EUnpluged"
                Me.OnUnpluged(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Private _vThread As Thread
        ''' <summary>
        ''' Raises _ELost on a new thread, so handlers run on that worker thread rather than the
        ''' caller's. While _vThread is set, further calls return at once, so one notification
        ''' thread runs at a time.
        ''' </summary>
        Public Overridable Sub Lost() Implements INTERFACEs.IGrabber.Lost
            If Not _vStatusFlags.AbleToLost Then
                Return
            End If
            ' Check Thread alive
            If _vThread IsNot Nothing Then
                Return
            End If
            Dim vThread As New Thread(AddressOf DoLost)
            _vThread = vThread
            vThread.Start()
        End Sub

        Private Sub DoLost()

            Try
                _vStatusFlags.EventSource = "_ELost"
                OnLost(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                ' This runs on its own thread, where a throw would end the process: the error is
                ' recorded and not thrown on.
                Try
                    BaseClass.SetError(ex, False)
                Catch
                End Try
            Finally
                ' Cleared in the Finally, so a later Lost call can start a new notification thread
                ' even after a failed one.
                _vThread = Nothing
            End Try

        End Sub

        Public MustOverride Sub DoShowgSettingsDialog()

        Public MustOverride ReadOnly Property IsSettingsDialogProvided() As Boolean Implements INTERFACEs.IGrabber.IsSettingsDialogProvided

        Public Overridable Sub ShowgSettingsDialog() Implements INTERFACEs.IGrabber.ShowgSettingsDialog
            If Not IsSettingsDialogProvided Then
                Return
            End If

            Try
                Me.DoShowgSettingsDialog()
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoGetAccessible(ByRef vAccessible As Boolean)

        Public Overridable Sub GetAccessible(ByRef vAccessible As Boolean) Implements INTERFACEs.IGrabber.GetAccessible
            Try
                Me.DoGetAccessible(vAccessible)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

#Region " Frame Lock/Unlock/Get "

        Public MustOverride Sub DoLockFrame()

        ''' <summary>
        ''' Locking twice is an error. The exception built here is passed to SetError like a hook
        ''' failure, and _vlocked becomes True only after DoLockFrame succeeds.
        ''' </summary>
        Public Overridable Sub LockFrame() Implements INTERFACEs.IGrabber.LockFrame
            Try
                If Locked Then
                    Throw New Exception("Frame is locked. Please unlock frame first and then use " & System.Reflection.MethodBase.GetCurrentMethod().Name & ".")
                End If

                Me.DoLockFrame()
                _vlocked = True

            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try
        End Sub

        Private _vlocked As Boolean
        Public Overridable ReadOnly Property Locked() As Boolean Implements INTERFACEs.IGrabber.Locked
            Get
                Return _vlocked
            End Get
        End Property

        Public MustOverride Sub DoGetFrameBuffer(ByRef vFrameBuffer As INTERFACEs.IFrameBuffer)

        ''' <summary>
        ''' Reading requires a held lock; without one the hook is not called and vFrameBuffer keeps
        ''' what the caller passed in.
        ''' </summary>
        Public Overridable Sub GetFrameBuffer(ByRef vFrameBuffer As INTERFACEs.IFrameBuffer) Implements INTERFACEs.IGrabber.GetFrameBuffer
            Try
                If Not Locked Then
                    Throw New Exception("Frame not locked. Please lock frame first and then use " & System.Reflection.MethodBase.GetCurrentMethod().Name & ".")
                End If
                Me.DoGetFrameBuffer(vFrameBuffer)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try
        End Sub

        Public MustOverride Sub DoUnlockFrame()

        ''' <summary>
        ''' Unlocking when not locked does nothing, so UnlockFrame can be called unconditionally,
        ''' for example in a Finally after LockFrame.
        ''' </summary>
        Public Overridable Sub UnlockFrame() Implements INTERFACEs.IGrabber.UnlockFrame
            Try
                If Not Locked Then
                    Return
                End If
                Me.DoUnlockFrame()
                _vlocked = False
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

#End Region

        Public MustOverride Sub DoGetName(ByRef vName As String)

        ''' <summary>
        ''' The output is preset to an empty string, which the caller receives when AbleToGetName is
        ''' False or the hook fails before assigning.
        ''' </summary>
        Public Overridable Sub GetName(ByRef vName As String) Implements INTERFACEs.IGrabber.GetName
            vName = String.Empty
            Try
                If StatusFlags.AbleToGetName Then
                    Me.DoGetName(vName)
                End If
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoGetSerialNumber(ByRef vSerialNumber As String)

        Public Overridable Sub GetSerialNumber(ByRef vSerialNumber As String) Implements INTERFACEs.IGrabber.GetSerialNumber
            vSerialNumber = String.Empty
            Try
                ' Serial-number retrieval is gated by AbleToGetName as well, so it follows the
                ' same permission as GetName.
                If StatusFlags.AbleToGetName Then
                    Me.DoGetSerialNumber(vSerialNumber)
                End If
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoGetSize(ByRef vSizes As Size)

        Public Overridable Sub GetSize(ByRef vSizes As Size) Implements INTERFACEs.IGrabber.GetSize
            ' A zero Size is returned when AbleToGetSize is False or the hook fails before
            ' writing.
            vSizes = New Size(0, 0)
            Try
                If StatusFlags.AbleToGetSize Then
                    Me.DoGetSize(vSizes)
                End If
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public Overridable Sub GetCompatibilityID(ByRef vCompatibilityID As String) Implements INTERFACEs.IGrabber.GetCompatibilityID
            vCompatibilityID = String.Empty
            Try
                If StatusFlags.AbleToGetCompatibilityID Then
                    Me.DoGetCompatibilityID(vCompatibilityID)
                End If
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Uses the Grabber class's own name rather than the runtime subclass's, so every subclass
        ''' that does not override this hook reports "Grabber".
        ''' </summary>
        Public Overridable Sub DoGetCompatibilityID(ByRef vCompatibilityID As String)
            vCompatibilityID = GetType(Grabber).Name
        End Sub

        Public Overridable ReadOnly Property CompatibilityID() As String Implements INTERFACEs.IGrabber.CompatibilityID
            Get
                Dim vCompatibilityID As String = Nothing
                Me.GetCompatibilityID(vCompatibilityID)
                Return vCompatibilityID
            End Get
        End Property

        Public MustOverride Sub DoGetMaxFPS(ByRef vMaxFPS As Double)

        Public Overridable Sub GetMaxFPS(ByRef vMaxFPS As Double) Implements INTERFACEs.IGrabber.GetMaxFPS
            ' 25 is what the caller gets when the hook leaves vMaxFPS untouched or throws before
            ' assigning it.
            vMaxFPS = 25
            Try
                Me.DoGetMaxFPS(vMaxFPS)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub

        Public MustOverride Sub DoGetVideoInputNorm(ByRef Value As String)

        Public Overridable Sub GetInputVideoNorm(ByRef value As String) Implements INTERFACEs.IGrabber.GetInputVideoNorm
            value = String.Empty
            Try
                Me.DoGetVideoInputNorm(value)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            Finally
                ' Runs even after a hook failure, so the caller never receives an empty norm:
                ' Nothing or "" becomes Constants.MsgUnknown.
                If String.IsNullOrEmpty(value) Then
                    value = Constants.MsgUnknown
                End If
            End Try

        End Sub

        Public MustOverride Sub DoGetInputVideoNorms(ByRef vArray As String())

        Public Overridable Sub GetInputVideoNorms(ByRef vArray As String()) Implements INTERFACEs.IGrabber.GetInputVideoNorms
            ' Ensures the hook starts from a non-Nothing, empty array, whatever the caller passed.
            Array.Resize(Of String)(vArray, 0)
            Try
                Me.DoGetInputVideoNorms(vArray)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            Finally
                If vArray Is Nothing Then
                    Array.Resize(Of String)(vArray, 0)
                End If
                ' The result always holds at least one entry: an empty list, whether from the hook
                ' or after a failure, becomes a single Constants.MsgUnknown element.
                If vArray.Length = 0 Then
                    Array.Resize(Of String)(vArray, 1)
                    vArray(0) = Constants.MsgUnknown
                End If
            End Try

        End Sub

        Public MustOverride Sub DoSetInputVideoNorm(ByVal Value As String)

        ''' <summary>
        ''' Changes the norm only when GetInputVideoNorms lists it and it differs from the current
        ''' one. With norms {"N1","N2"} and current "N1", setting "N2" calls the hook and raises
        ''' _EInputVideoNormChanged; "N1" or an unlisted "N3" does nothing. Unlike the lifecycle
        ''' events, EventSource is not set around this one.
        ''' </summary>
        Public Overridable Sub SetInputVideoNorm(ByVal value As String) Implements INTERFACEs.IGrabber.SetInputVideoNorm
            ' check changeflag
            Dim vExists As Boolean = CheckInputVideoNormExists(value, Me)
            Dim vSelected As Boolean = CheckInputVideoNormSelected(value, Me)
            If vExists Then
                If Not vSelected Then
                    Try
                        ' set SignalType
                        Me.DoSetInputVideoNorm(value)
                        ' raise event 
                        OnInputVideoNormChanged(System.EventArgs.Empty)
                    Catch ex As Exception
                        BaseClass.SetError(ex, True)
                    End Try
                End If
            End If

        End Sub

        ''' <summary>
        ''' One flags object per grabber, created with it, exposed through StatusFlags and disposed
        ''' in Dispose.
        ''' </summary>
        Private _vStatusFlags As New GrabberStatusFlags
        Public Overridable ReadOnly Property StatusFlags() As GrabberStatusFlags Implements INTERFACEs.IGrabber.StatusFlags
            Get
                Return _vStatusFlags
            End Get
        End Property

#Region " Assembly stuff "

        Private _vAssembly As Reflection.Assembly
        ''' <summary>
        ''' Uses the runtime type, so this is the subclass's own assembly rather than the one
        ''' holding this base class.
        ''' </summary>
        Public Overridable ReadOnly Property Assembly() As Reflection.Assembly Implements INTERFACEs.IGrabber.Assembly
            Get
                Dim vInterFaceType As Type = Me.GetType()
                Return vInterFaceType.Assembly
            End Get
        End Property

        Public Overridable ReadOnly Property AssemblyName() As String Implements INTERFACEs.IGrabber.AssemblyName
            Get
                Dim vInterFaceType As Type = Me.GetType()
                Dim vInterFaceName As String = vInterFaceType.Name
                ' Underscores become spaces, so a type named "Cam_Driver" yields "Cam Driver"; the
                ' value comes from the type name, not from the assembly's file name.
                vInterFaceName = vInterFaceName?.Replace("_", Space(1))
                vInterFaceType = Nothing
                Return vInterFaceName
            End Get
        End Property

        Public Overridable ReadOnly Property AssemblyVersion() As String Implements INTERFACEs.IGrabber.AssemblyVersion
            Get
                Dim vInterFaceType As Type = Me.GetType()
                Dim vInterFaceQualifiedName As String = vInterFaceType.AssemblyQualifiedName
                ' An assembly-qualified name reads "Type, Assembly, Version=..., Culture=...,
                ' PublicKeyToken=...", so the third comma-separated field holds the version; its
                ' "Version=" prefix is removed and spaces are trimmed.
                vInterFaceQualifiedName = Trim(vInterFaceQualifiedName.Split(New System.Char() {","c})(2).Replace("Version=", vbNullString))
                vInterFaceType = Nothing
                Return vInterFaceQualifiedName
            End Get
        End Property

#End Region

        Public Overridable Property Parent() As Object Implements INTERFACEs.IGrabber.Parent
            Get
                Return _Parent
            End Get
            Set(value As Object)
                _Parent = value
            End Set
        End Property

        Public MustOverride Sub DoSetDefaultSettings()

        Public Overridable Sub SetDefaultSettings() Implements INTERFACEs.IGrabber.SetDefaultSettings
            Try
                Me.DoSetDefaultSettings()
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End Sub


        ''' <summary>
        ''' Two Nothing operands are equal, and exactly one Nothing operand makes them unequal.
        ''' Otherwise grabbers are equal when their CompatibilityID strings match and their
        ''' StatusFlags compare equal under GrabberStatusFlags' own = operator, so equality depends
        ''' on those values rather than on identity.
        ''' </summary>
        Public Shared Operator =(ByVal Obj1 As Grabber, ByVal Obj2 As Grabber) As Boolean

            Dim ReferenceIsEqual As Boolean = (CObj(Obj1) Is Nothing) AndAlso (CObj(Obj2) Is Nothing)
            If (ReferenceIsEqual) Then
                Return True
            End If

            Dim Obj1IsNull As Boolean = (Not CObj(Obj1) Is Nothing) AndAlso (CObj(Obj2) Is Nothing)
            If (Obj1IsNull) Then
                Return False
            End If

            Dim Obj2IsNull As Boolean = (CObj(Obj1) Is Nothing) AndAlso (Not CObj(Obj2) Is Nothing)
            If (Obj2IsNull) Then
                Return False
            End If

            Dim CompareResults As Boolean = (Obj1.CompatibilityID = Obj2.CompatibilityID) AndAlso _
                                            (Obj1.StatusFlags = Obj2.StatusFlags)

            Return (CompareResults)

        End Operator

        Public Shared Operator <>(ByVal Obj1 As Grabber, ByVal Obj2 As Grabber) As Boolean

            Dim ReferenceIsEqual As Boolean = (CObj(Obj1) Is Nothing) AndAlso (CObj(Obj2) Is Nothing)
            If (ReferenceIsEqual) Then
                Return False
            End If

            Dim Obj1IsNull As Boolean = (Not CObj(Obj1) Is Nothing) AndAlso (CObj(Obj2) Is Nothing)
            If (Obj1IsNull) Then
                Return True
            End If

            Dim Obj2IsNull As Boolean = (CObj(Obj1) Is Nothing) AndAlso (Not CObj(Obj2) Is Nothing)
            If (Obj2IsNull) Then
                Return True
            End If

            ' Negation of the = operator; Or, unlike OrElse, evaluates both comparisons every
            ' time.
            Dim CompareResults As Boolean = (Obj1.CompatibilityID <> Obj2.CompatibilityID) Or _
                                            (Obj1.StatusFlags <> Obj2.StatusFlags)

            Return (CompareResults)

        End Operator

#Region " Event Proc "

        Public Overridable Sub OnDiscoverBegin(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnDiscoverBegin
            Debug.WriteLine(Me, Constants.MsgProzessBegin.Replace("x1", System.Reflection.MethodBase.GetCurrentMethod().Name & " {Cur Grabber type=" & Me.GetType().Name.Replace("_", Space(1)) & "}"))
            RaiseEvent _EDiscoverBegin(Me, e)

        End Sub

        ''' <summary>
        ''' The arguments are cancellable, and DiscoverFlags reads Cancel after this returns, so a
        ''' handler can reject a found device.
        ''' </summary>
        Public Overridable Sub OnFound(ByVal e As EventArgs.GrabberFoundEventArgs) Implements INTERFACEs.IGrabberEvents.OnFound
            RaiseEvent _EFound(Me, e)

        End Sub

        Public Overridable Sub OnInitialized(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnInitialized

            Dim vSize = New System.Drawing.Size(0, 0)
            Me.GetSize(vSize)
            Dim vMaxFPS As Integer = 0
            ' vMaxFPS is an Integer passed to a ByRef Double parameter, so VB converts the value
            ' on return: the default 25 stays 25, while 29.97 would come back as 30. The value
            ' only feeds the debug line.
            Me.GetMaxFPS(vMaxFPS)
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " {bitmap max size=" & vSize.ToString & "; max fps=" & vMaxFPS & "}")
            RaiseEvent _EInitialized(Me, e)

        End Sub

        Public Sub OnInputVideoNormChanged(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnInputVideoNormChanged
            Dim vSize = New System.Drawing.Size(0, 0)
            Me.GetSize(vSize)
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " {bitmap max size=" & vSize.ToString & "}")
            RaiseEvent _EInputVideoNormChanged(Me, e)
        End Sub

        Public Overridable Sub OnDiscoverEnd(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnDiscoverEnd
            ' The debug text shows 1 when discovery ended with the device found and 0 otherwise.
            Debug.WriteLine(Me, Constants.MsgProzessEnd.Replace("x1", System.Reflection.MethodBase.GetCurrentMethod().Name & " {" & IIf(StatusFlags.IsFound, "1", "0") & " found}"))
            RaiseEvent _EDiscoverEnd(Me, e)

        End Sub

        Public Overridable Sub OnRun(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnRun
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name)
            RaiseEvent _ERun(Me, e)

        End Sub

        Public Overridable Sub OnStop(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnStop
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name)
            RaiseEvent _EStop(Me, e)

        End Sub

        Public Overridable Sub OnUnpluged(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnUnpluged
            ' When called from Unplug, IsFound has just been cleared, so the debug line reads
            ' Success.
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " {" & IIf(Not(StatusFlags.IsFound), "Success", "Failed") & "}")
            RaiseEvent _EUnpluged(Me, e)

        End Sub

        Public Overridable Sub OnLost(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnLost
            RaiseEvent _ELost(Me, e)
        End Sub

        Public Overridable Sub OnDisposed(ByVal e As System.EventArgs) Implements INTERFACEs.IGrabberEvents.OnDisposed
            Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod().Name)
            RaiseEvent _EDisposed(Me, e)

        End Sub

#End Region

        Public MustOverride Sub DoDispose()

        Private _vIsDisposing As Boolean
        ''' <summary>
        ''' _vIsDisposing blocks re-entry while disposal is under way, for example when a handler
        ''' raised during Unplug or Disposed calls Dispose again; IsDisposed blocks a second
        ''' disposal afterwards. IsDisposed on the flags is set only after DoDispose returns.
        ''' </summary>
        Public Overrides Sub Dispose()
            If Me.IsDisposed Or _vIsDisposing Then
                Return
            End If
            _vIsDisposing = True

            ' Unplugging first stops the grabber and releases the device before DoDispose tears
            ' the subclass down.
            Me.Unplug()

            Try
                Me.DoDispose()
                Me._vStatusFlags.IsDisposed = True
                Me._vStatusFlags.EventSource = "_EDisposed"
                Me.OnDisposed(New System.EventArgs)
                _vStatusFlags.EventSource = Nothing
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

            ' The flags object is disposed only after the _EDisposed handlers have run, so they
            ' can still read it.
            _vStatusFlags.Dispose()
            MyBase.Dispose()
            _vIsDisposing = False

        End Sub

        Public Overrides Function ToString() As String

            ' Produces "<type name with spaces>.dll v<version>" from AssemblyName and
            ' AssemblyVersion.
            Return AssemblyName & ".dll" & " v" & AssemblyVersion

        End Function

        Public MustOverride ReadOnly Property Device() As Object Implements INTERFACEs.IGrabber.Device

        ' This is the parent where the grabber belongs to
        Friend _Parent As Object

        Public MustOverride ReadOnly Property PixelLocationOffset() As Point Implements INTERFACEs.IGrabber.PixelLocationOffset

    End Class

End Namespace
