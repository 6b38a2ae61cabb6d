' Buffers pixel arrays handed to SetBitmapByteArray and applies them to the base bitmap, either on
' a background worker woken once per frame or at once on the caller's thread when the worker is
' not running. SetBitmapByteArrayReferences stores the array references and which overload they
' belong to, then sets the update event. The worker waits on that event and runs
' ThreadDoFPSUpdateMethod, which hands the work to the ISynchronizeInvoke target's thread through
' BeginInvoke when that is required. UpdateBitmap copies the stored arrays into the base bitmap
' and raises BitmapAvailable. Events from the base class pass only while _vMyBaseEventsEnabled is
' briefly set around chosen calls. Start must run before frames are delivered for threaded
' updates, and Stop must run before Dispose can close the wait handles.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.Drawing

Namespace Classes
Public Class BitmapExUpdater : Inherits BitmapEx : Implements IBitmapExUpdater

    ''' <summary>
    ''' Auto-reset, so each Set releases exactly one WaitOne in the worker; set once per accepted
    ''' frame and once by Stop.
    ''' </summary>
    Private _vAutoResetEvent_Update As System.Threading.AutoResetEvent 'UpDate-Bitmap
    ''' <summary>
    ''' Set by the worker after it leaves its loop; Stop waits on it.
    ''' </summary>
    Private _vAutoResetEvent_Stop As System.Threading.AutoResetEvent 'Stop ResetEvent
    Private _vAutoResetEvent_Pause As System.Threading.AutoResetEvent 'Pause ResetEvent

    Private _vThreadFPSUpdate As Threading.Thread
    Private Delegate Sub _vThreadFPSUpdateDeleagte()
    ''' <summary>
    ''' Shared by every instance and only used to build a distinct Name: the first instance becomes
    ''' "BitmapExUpdater1", the second "BitmapExUpdater2", even for subclasses, because the
    ''' declaring type of CreateInstance is this class.
    ''' </summary>
    Private Shared InstanceCounter As Integer

    ''' <summary>
    ''' True while a stored frame waits to be applied; while it is true,
    ''' SetBitmapByteArrayReferences refuses new frames.
    ''' </summary>
    Private _vSetChanged As Boolean
    Private _vSetBitmapByteArray_Byte As Boolean
    Private _vSetBitmapByteArray_BRGB As Boolean
    ''' <summary>
    ''' Gate checked by the OnBitmapAvailable and OnBitmapDisposed overrides; outside the short
    ''' spans that set it, those events are dropped.
    ''' </summary>
    Private _vMyBaseEventsEnabled As Boolean
    ''' <summary>
    ''' When Nothing, frames are applied on the worker thread itself.
    ''' </summary>
    Private _vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke
    Private _vThreadDoFPSUpdateEnabled As Boolean
    Private _vThreadDoFPSUpdateRunning As Boolean
    Private _vThreadDoFPSUpdateMethodBusy As Boolean
    Private _vByteArray() As Byte
    Private _vRedArray() As Byte
    Private _vGreenArray() As Byte
    Private _vBlueArray() As Byte
    Private _vBottomTop As Boolean
    Private _vFPS As Integer
    Private _vLiveVideoThreadPriority As System.Threading.ThreadPriority

    ''' <summary>
    ''' Without a size the bitmap may not exist yet, and frames are ignored while Bitmap is Nothing.
    ''' </summary>
    Public Sub New(vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke)
        CreateInstance(vISynchronizeInvoke)
    End Sub

    Public Sub New(vWidth As Integer, vHeight As Integer, vPixelFormat As Imaging.PixelFormat)
        MyBase.New(vWidth, vHeight, vPixelFormat)
        CreateInstance(Nothing)
    End Sub

    Public Sub New(vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke, vWidth As Integer, vHeight As Integer, vPixelFormat As Imaging.PixelFormat)
        MyBase.New(vWidth, vHeight, vPixelFormat)
        CreateInstance(vISynchronizeInvoke)
    End Sub

    Private Sub CreateInstance(vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke)
        _vISynchronizeInvoke = vISynchronizeInvoke
        _vMyBaseEventsEnabled = False
        _vAutoResetEvent_Update = New System.Threading.AutoResetEvent(False)
        _vAutoResetEvent_Stop = New System.Threading.AutoResetEvent(False)
        _vAutoResetEvent_Pause = New System.Threading.AutoResetEvent(False)
        InstanceCounter += 1
        Name = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & InstanceCounter.ToString
        ' The priority field starts at enum value 0 (Lowest), so this call really changes it
        ' rather than hitting the equality exit.
        SetThreadPriority(Threading.ThreadPriority.Normal)
    End Sub

    ''' <summary>
    ''' The delegate overloads let a caller replace the base copy step while keeping the flag
    ''' handling and the event.
    ''' </summary>
    Public Overloads Sub UpdateBitmap(vDelegate As IBitmapExUpdaterDelegate.SetBitmapByteArrayDelegate) Implements IBitmapExUpdater.UpdateBitmap
        DoUpdateBitmap(vDelegate, Nothing)
    End Sub

    Public Overloads Sub UpdateBitmap(vDelegate As IBitmapExUpdaterDelegate.SetBitmapByteArrayRGBDelegate) Implements IBitmapExUpdater.UpdateBitmap
        DoUpdateBitmap(Nothing, vDelegate)
    End Sub

    Public Overridable Overloads Sub UpdateBitmap() Implements IBitmapExUpdater.UpdateBitmap
        DoUpdateBitmap(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the caller's delegate when one matches the stored overload, otherwise the base copy,
    ''' then clears the pending state and raises BitmapAvailable.
    ''' </summary>
    Private Overloads Sub DoUpdateBitmap(vDelegateByte As IBitmapExUpdaterDelegate.SetBitmapByteArrayDelegate,
                                         vDelegateByteRGB As IBitmapExUpdaterDelegate.SetBitmapByteArrayRGBDelegate)

        If _vSetChanged = False Then Exit Sub
        If _vSetBitmapByteArray_Byte Then
            If vDelegateByte Is Nothing Then
                MyBase.SetBitmapByteArray(_vByteArray, _vBottomTop)
            Else
                vDelegateByte.Invoke(_vByteArray, _vBottomTop)
            End If
        ElseIf _vSetBitmapByteArray_BRGB Then
            If vDelegateByteRGB Is Nothing Then
                MyBase.SetBitmapByteArray(_vByteArray, _vRedArray, _vGreenArray, _vBlueArray, _vBottomTop)
            Else
                vDelegateByteRGB.Invoke(_vByteArray, _vRedArray, _vGreenArray, _vBlueArray, _vBottomTop)
            End If
        End If
        ' Clearing these lets SetBitmapByteArrayReferences accept the next frame.
        _vSetBitmapByteArray_Byte = False
        _vSetBitmapByteArray_BRGB = False
        _vSetChanged = False

        ' Opening the gate is needed because the overridden OnBitmapAvailable drops the event
        ' otherwise.
        _vMyBaseEventsEnabled = True
        OnBitmapAvailable(New EventArgs.BitmapAvailableEventArgs(Bitmap))
        _vMyBaseEventsEnabled = False
    End Sub

    Public Overridable Sub Start() Implements IBitmapExUpdater.Start
        ' IsRunning turns true here, before the thread starts, so a second Start straight after
        ' cannot create a second thread.
        If _vThreadDoFPSUpdateRunning Then Exit Sub
        _vSetChanged = False
        _vThreadFPSUpdate = New Threading.Thread(AddressOf ThreadDoFPSUpdate)
        _vThreadDoFPSUpdateEnabled = True
        _vThreadFPSUpdate.Priority = _vLiveVideoThreadPriority
        _vThreadFPSUpdate.Name = "ThreadFPSUpdate"
        _vThreadDoFPSUpdateRunning = True
        ' A stop signal left by an earlier thread must not release the next Stop early.
        _vAutoResetEvent_Stop.Reset()
        _vThreadFPSUpdate.Start()
    End Sub

    Public Overridable Sub [Stop]() Implements IBitmapExUpdater.Stop
        'Stop Thread
        If IsRunning = False Then Exit Sub

        ' The worker is blocked in WaitOne; setting the update event wakes it so it can see the
        ' cleared flag and leave its loop, while ThreadDoFPSUpdateMethod returns early.
        _vThreadDoFPSUpdateEnabled = False
        _vAutoResetEvent_Update.Set() 'create "not busy" signal

        'Wait for not busy confirmation
        _vAutoResetEvent_Stop.WaitOne(5000)
        _vThreadFPSUpdate = Nothing
    End Sub

    Public Overridable Sub SetFPS(vFPS As Integer) Implements IBitmapExUpdater.SetFPS
        ' Values outside 1 to 60 are ignored, e.g. 0 or 61 keep the previous FPS.
        If (vFPS < 1) OrElse (vFPS > 60) Then Exit Sub
        _vFPS = vFPS
    End Sub

    Public Overridable Sub SetThreadPriority(value As System.Threading.ThreadPriority) Implements IBitmapExUpdater.SetThreadPriority
        If _vLiveVideoThreadPriority = value Then Exit Sub
        _vLiveVideoThreadPriority = value
    End Sub

#Region " Overridables aus Baseclass "
    ''' <summary>
    ''' These overrides wrap the base call with the gate open, so a BitmapAvailable or
    ''' BitmapDisposed raised by the base during the call gets through.
    ''' </summary>
    Public Overrides Sub ClearBitmapByteArray()
        _vMyBaseEventsEnabled = True
        MyBase.ClearBitmapByteArray()
        _vMyBaseEventsEnabled = False
    End Sub

    Public Overrides Sub ClearBitmapByteArray(vColor As Color)
        _vMyBaseEventsEnabled = True
        MyBase.ClearBitmapByteArray(vColor)
        _vMyBaseEventsEnabled = False
    End Sub

    ''' <summary>
    ''' Does not copy into the bitmap here; the array references are stored and applied later by
    ''' UpdateBitmap.
    ''' </summary>
    Public Overrides Sub SetBitmapByteArray(ByRef vByteArray() As Byte, vBottomTop As Boolean)
        SetBitmapByteArrayReferences(vByteArray, Nothing, Nothing, Nothing, vBottomTop)
    End Sub

    Public Overrides Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte, vBottomTop As Boolean)
        SetBitmapByteArrayReferences(vByteArray, vRedArray, vGreenArray, vBlueArray, vBottomTop)
    End Sub

    Public Overrides Sub SetBitmapSize(vWidth As Integer, vHeight As Integer)
        _vMyBaseEventsEnabled = True
        MyBase.SetBitmapSize(vWidth, vHeight)
        _vMyBaseEventsEnabled = False
    End Sub

    Public Overrides Sub SetBitmap(ByRef vBitmap As Drawing.Bitmap)
        _vMyBaseEventsEnabled = True
        MyBase.SetBitmap(vBitmap)
        _vMyBaseEventsEnabled = False
    End Sub

    Public Overrides Sub OnBitmapAvailable(e As EventArgs.BitmapAvailableEventArgs)
        If _vMyBaseEventsEnabled = False Then Exit Sub
        MyBase.OnBitmapAvailable(e)
    End Sub

    Public Overrides Sub OnBitmapDisposed(e As System.EventArgs)
        If _vMyBaseEventsEnabled = False Then Exit Sub
        MyBase.OnBitmapDisposed(e)
    End Sub
#End Region

    ''' <summary>
    ''' One loop pass per update signal: wait, then apply the pending frame.
    ''' </summary>
    Private Sub ThreadDoFPSUpdate()
        _vThreadDoFPSUpdateRunning = True
        While _vThreadDoFPSUpdateEnabled
            'If Thread-Priority changes
            If Threading.Thread.CurrentThread.Priority <> _vLiveVideoThreadPriority Then Threading.Thread.CurrentThread.Priority = _vLiveVideoThreadPriority
            _vThreadDoFPSUpdateMethodBusy = False
            _vAutoResetEvent_Update.WaitOne()
            _vThreadDoFPSUpdateMethodBusy = True
            ThreadDoFPSUpdateMethod()
        End While
        _vThreadDoFPSUpdateRunning = False
        'Thread stopped
        _vAutoResetEvent_Stop.Set()
    End Sub

    Private Sub ThreadDoFPSUpdateMethod()
        ' Also guards calls queued through BeginInvoke before Stop, which then do nothing.
        If _vThreadDoFPSUpdateEnabled = False Then Exit Sub
        Try
            'DoUpdate
            If _vISynchronizeInvoke Is Nothing Then
                UpdateBitmap()
            Else
                If _vISynchronizeInvoke.InvokeRequired Then
                    ' This is a worker thread, so delegate the task.
                    _vISynchronizeInvoke.BeginInvoke(New _vThreadFPSUpdateDeleagte(AddressOf ThreadDoFPSUpdateMethod), Nothing)
                Else
                    UpdateBitmap()
                End If
            End If
        Catch ex As Exception
            ' The worker leaves its loop the next time it checks the flag, so an error ends
            ' threaded updating until Start is called again.
            _vThreadDoFPSUpdateEnabled = False
            BaseClass.SetError(ex, False)
        End Try
    End Sub

    Private Sub SetBitmapByteArrayReferences(ByRef vByteArray() As Byte,
                                             ByRef vRedArray() As Byte,
                                             ByRef vGreenArray() As Byte,
                                             ByRef vBlueArray() As Byte,
                                             vBottomTop As Boolean)

        ' Static local kept per instance across calls; it measures how long frames have been
        ' refused.
        Static STW_SetBitmapByteArray As Stopwatch

        If Bitmap Is Nothing Then Exit Sub
        If STW_SetBitmapByteArray Is Nothing Then STW_SetBitmapByteArray = New Stopwatch


        ' A frame arriving while the bitmap is locked or the previous one is still pending is
        ' dropped.
        If Locked OrElse _vSetChanged Then
            If STW_SetBitmapByteArray.IsRunning = False Then
                STW_SetBitmapByteArray.Reset()
                STW_SetBitmapByteArray.Start()
            End If
            ' Example: frames refused from t=0; the first refusal after 210 ms stops the watch and
            ' clears the pending flag, so the next frame is accepted, though this one is still
            ' dropped.
            If STW_SetBitmapByteArray.ElapsedMilliseconds > 210 Then
                STW_SetBitmapByteArray.Stop()
                _vSetChanged = False
                Debug.WriteWarning(Me, "Cur" & Me.GetType.Name & " wurde aus unbekanntem Grund gestört ")
            End If
            Debug.WriteWarning(Me, "Cur" & Me.GetType.Name & " ist langsamer als die verlangte FPS")
            Exit Sub
        Else
            ' An accepted frame stops the watch, so the next busy spell is timed from zero after
            ' Reset.
            STW_SetBitmapByteArray.Stop()
        End If


        ' One array with no colour arrays selects the single-array overload, all four select the
        ' RGB one; any other mix, e.g. red Nothing but green set, leaves both false and nothing is
        ' applied.
        _vSetBitmapByteArray_Byte = vByteArray IsNot Nothing AndAlso
                                    vRedArray Is Nothing AndAlso
                                    vGreenArray Is Nothing AndAlso
                                    vBlueArray Is Nothing
        _vSetBitmapByteArray_BRGB = vByteArray IsNot Nothing AndAlso
                                    vRedArray IsNot Nothing AndAlso
                                    vGreenArray IsNot Nothing AndAlso
                                    vBlueArray IsNot Nothing


        _vSetChanged = _vSetBitmapByteArray_Byte Or _vSetBitmapByteArray_BRGB
        _vByteArray = vByteArray
        _vRedArray = vRedArray
        _vGreenArray = vGreenArray
        _vBlueArray = vBlueArray
        _vBottomTop = vBottomTop
        ' With the worker running it applies the frame; otherwise the frame is applied
        ' synchronously on the caller's thread.
        If Me.IsRunning Then
            _vAutoResetEvent_Update.Set() 'create "not busy" signal
        Else
            Debug.WriteWarning(Me, "Cur" & Me.GetType.Name & " ist ausgeschaltet")

            Try
                UpdateBitmap()
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try

        End If
    End Sub

    Public Overridable ReadOnly Property FPS As Integer Implements IBitmapExUpdater.FPS
        Get
            Return _vFPS
        End Get
    End Property

    Public Overridable ReadOnly Property IsRunning As Boolean Implements IBitmapExUpdater.IsRunning
        Get
            Return _vThreadDoFPSUpdateRunning
        End Get
    End Property

    Public Overridable ReadOnly Property ThreadPriority As Threading.ThreadPriority Implements IBitmapExUpdater.ThreadPriority
        Get
            Return _vLiveVideoThreadPriority
        End Get
    End Property

    ''' <summary>
    ''' Keeps returning the last stored reference after it has been applied.
    ''' </summary>
    Public ReadOnly Property ByteArray As Byte() Implements IBitmapExUpdater.ByteArray
        Get
            Return _vByteArray
        End Get
    End Property

    ''' <summary>
    ''' Reports the orientation of the last stored frame instead of the base value.
    ''' </summary>
    Public Overrides ReadOnly Property BottomTop As Boolean
        Get
            Return _vBottomTop
        End Get
    End Property

    Shadows ReadOnly Property IsDisposed As Boolean Implements IBitmapExUpdater.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Stops the worker, closes the handles, disposes the base, then raises BitmapDisposed with the
    ''' gate open, passing the current Bitmap in a BitmapAvailableEventArgs.
    ''' </summary>
    Overrides Sub Dispose()
        If IsRunning Then [Stop]()
        ' After a Stop time-out the thread may still signal, so the handles are closed only once
        ' it has left its loop.
        If Not IsRunning Then
            _vAutoResetEvent_Update.Close()
            _vAutoResetEvent_Stop.Close()
            _vAutoResetEvent_Pause.Close()
        End If
        MyBase.Dispose()
        _vMyBaseEventsEnabled = True
        OnBitmapDisposed(New EventArgs.BitmapAvailableEventArgs(Bitmap))
        _vMyBaseEventsEnabled = False
    End Sub

End Class
End Namespace
