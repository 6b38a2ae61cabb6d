' Buffers pixel arrays handed to SetBitmapByteArray and applies them to the base bitmap later,
' either on a background worker thread after Start or at once on the caller's thread when the
' worker is not running. The worker blocks on an auto-reset event, wakes when a new frame is
' accepted, and calls UpdateBitmap. If an ISynchronizeInvoke target was given and requires it,
' that call is first posted to the target's thread. Base events pass only while
' _vMyBaseEventsEnabled is briefly raised around this class's own calls, so base work done in
' other calls raises nothing. A pending frame blocks new ones until it is applied or 210 ms of
' rejections have passed.
#Region " Imports "

Imports DALDATOR.Core.Extensions.ThreadExt
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

#End Region

Namespace Classes

    Public Class BitmapExUpdater
        Inherits BitmapEx
        Implements IBitmapExUpdater

#Region " Variables "

        ''' <summary>
        ''' Set when a frame is accepted while running, and by Stop to wake the worker so it sees
        ''' the cleared enable flag; several Sets before one wait give a single wakeup.
        ''' </summary>
        Private _vAutoResetEvent_Update As System.Threading.AutoResetEvent
        ''' <summary>
        ''' Set by the worker as its last step; Stop waits on it.
        ''' </summary>
        Private _vAutoResetEvent_Stop As System.Threading.AutoResetEvent
        Private _vAutoResetEvent_Pause As System.Threading.AutoResetEvent
        Private _vThreadFPSUpdate As System.Threading.Thread

        ''' <summary>
        ''' Shared by all instances, so names number across every instance: the first is
        ''' BitmapExUpdater1, the next BitmapExUpdater2, even for subclasses, because
        ''' CreateInstance's declaring type is always this class.
        ''' </summary>
        Private Shared InstanceCounter As Integer
        ''' <summary>
        ''' True from the moment a frame is accepted until DoUpdateBitmap consumes it; while True,
        ''' further frames are rejected.
        ''' </summary>
        Private _vSetChanged As Boolean
        ''' <summary>
        ''' At most one of these two is True: the byte form needs all three colour arrays to be
        ''' Nothing, while the RGB form needs all of them set.
        ''' </summary>
        Private _vSetBitmapByteArray_Byte As Boolean
        Private _vSetBitmapByteArray_BRGB As Boolean

        ''' <summary>
        ''' Gate read by OnBitmapAvailable and OnBitmapDisposed; any call made while it is False is
        ''' dropped.
        ''' </summary>
        Private _vMyBaseEventsEnabled As Boolean

        ''' <summary>
        ''' Nothing means updates always run on whichever thread calls UpdateBitmap.
        ''' </summary>
        Private _vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke

        Private _vThreadDoFPSUpdateEnabled As Boolean
        Private _vThreadDoFPSUpdateRunning As Boolean
        Private _vThreadDoFPSUpdateMethodBusy As Boolean

        ''' <summary>
        ''' These hold the caller's array references, not copies, so the caller's later writes are
        ''' seen by a pending update.
        ''' </summary>
        Private _vByteArray As Byte()
        Private _vRedArray As Byte()
        Private _vGreenArray As Byte()
        Private _vBlueArray As Byte()
        Private _vBottomTop As Boolean

        Private _vFPS As Integer
        Private _vLiveVideoThreadPriority As System.Threading.ThreadPriority

#End Region

#Region " Construction and Destruction "

        Public Sub New(ByVal vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke)
            CreateInstance(vISynchronizeInvoke)
        End Sub

        Public Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vPixelFormat As PixelFormat)
            MyBase.New(vWidth, vHeight, vPixelFormat)
            CreateInstance(Nothing)
        End Sub

        Public Sub New(ByVal vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke, _
                       ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vPixelFormat As PixelFormat)
            MyBase.New(vWidth, vHeight, vPixelFormat)
            CreateInstance(vISynchronizeInvoke)
        End Sub

        ''' <summary>
        ''' Shared by every constructor. The constructor that takes only the sync target uses the
        ''' base parameterless constructor.
        ''' </summary>
        Private Sub CreateInstance(ByVal vISynchronizeInvoke As ComponentModel.ISynchronizeInvoke)
            _vISynchronizeInvoke = vISynchronizeInvoke
            _vMyBaseEventsEnabled = False
            _vAutoResetEvent_Update = New System.Threading.AutoResetEvent(False)
            _vAutoResetEvent_Stop = New System.Threading.AutoResetEvent(False)
            _vAutoResetEvent_Pause = New System.Threading.AutoResetEvent(False)
            InstanceCounter += 1
            Name = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name & InstanceCounter.ToString()
            ' The field starts at ThreadPriority.Lowest (value 0), so this call is not skipped by
            ' the equality check and stores Normal.
            SetThreadPriority(System.Threading.ThreadPriority.Normal)
        End Sub

#End Region


#Region " Security Approved Interface - IBitmapExUpdater "

        ''' <summary>
        ''' The delegate replaces the base apply step only when the pending frame has the matching
        ''' shape; for example, a byte delegate with an RGB frame pending still uses the base RGB
        ''' overload.
        ''' </summary>
        Public Sub UpdateBitmap(ByVal vDelegate As IBitmapExUpdaterDelegate.SetBitmapByteArrayDelegate) Implements IBitmapExUpdater.UpdateBitmap
            DoUpdateBitmap(vDelegate, Nothing)
        End Sub

        Public Sub UpdateBitmap(ByVal vDelegate As IBitmapExUpdaterDelegate.SetBitmapByteArrayRGBDelegate) Implements IBitmapExUpdater.UpdateBitmap
            DoUpdateBitmap(Nothing, vDelegate)
        End Sub

        Public Overridable Sub UpdateBitmap() Implements IBitmapExUpdater.UpdateBitmap
            DoUpdateBitmap(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Returns at once when no frame is pending. The flags are cleared only after the apply
        ''' step, so if that step throws, the frame stays pending and new frames are rejected until
        ''' the 210 ms limit clears it.
        ''' </summary>
        Private Sub DoUpdateBitmap(ByVal vDelegateByte As IBitmapExUpdaterDelegate.SetBitmapByteArrayDelegate, ByVal vDelegateByteRGB As IBitmapExUpdaterDelegate.SetBitmapByteArrayRGBDelegate)

            If Not _vSetChanged Then Exit Sub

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

            _vSetBitmapByteArray_Byte = False
            _vSetBitmapByteArray_BRGB = False
            _vSetChanged = False

            _vMyBaseEventsEnabled = True
            ' Raised with the gate open, after the flags are cleared, so a handler that supplies a
            ' new frame is accepted.
            OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
            _vMyBaseEventsEnabled = False
        End Sub

        Public Overridable Sub Start() Implements IBitmapExUpdater.Start

            If _vThreadDoFPSUpdateRunning Then Exit Sub

            ' Drops any frame left pending from before, so the new worker does not apply stale
            ' data.
            _vSetChanged = False

            _vThreadFPSUpdate = New System.Threading.Thread(New ThreadStart(AddressOf ThreadDoFPSUpdate))
            ' Enabled before the thread starts, so its loop condition holds on the first check.
            _vThreadDoFPSUpdateEnabled = True
            _vThreadFPSUpdate.Priority = _vLiveVideoThreadPriority
            _vThreadFPSUpdate.Name = "ThreadFPSUpdate"
            _vThreadDoFPSUpdateRunning = True
            ' A stop signal left by an earlier thread must not release the next Stop early.
            _vAutoResetEvent_Stop.Reset()
            _vThreadFPSUpdate.Start()
        End Sub

        Public Overridable Sub [Stop]() Implements IBitmapExUpdater.Stop

            If Not IsRunning Then Exit Sub

            ' The worker only checks this flag after a wakeup, so the Set that follows is needed
            ' to release it from WaitOne.
            _vThreadDoFPSUpdateEnabled = False

            _vAutoResetEvent_Update.Set()
            ' Waits up to 5 seconds. On time-out it carries on while the worker may still be
            ' running, and IsRunning can then stay True.
            _vAutoResetEvent_Stop.WaitOne(5000)

            _vThreadFPSUpdate = Nothing
        End Sub

        Public Overridable Sub SetFPS(ByVal vFPS As Integer) Implements IBitmapExUpdater.SetFPS
            ' Values outside 1 to 60 are ignored and keep the old value; for example 0 or 75
            ' change nothing, and FPS reads 0 until a valid call.
            If vFPS < 1 Or vFPS > 60 Then Exit Sub

            _vFPS = vFPS
        End Sub

        ''' <summary>
        ''' A running worker applies the new priority at the top of its loop, that is, after its
        ''' next wakeup.
        ''' </summary>
        Public Overridable Sub SetThreadPriority(ByVal value As System.Threading.ThreadPriority) Implements IBitmapExUpdater.SetThreadPriority
            If _vLiveVideoThreadPriority = value Then Exit Sub
            _vLiveVideoThreadPriority = value
        End Sub

#End Region

#Region " BitmapEx Overrides "

        Public Overrides Sub ClearBitmapByteArray()
            _vMyBaseEventsEnabled = True
            MyBase.ClearBitmapByteArray()
            _vMyBaseEventsEnabled = False
        End Sub

        Public Overrides Sub ClearBitmapByteArray(ByVal vColor As Color)
            _vMyBaseEventsEnabled = True
            MyBase.ClearBitmapByteArray(vColor)
            _vMyBaseEventsEnabled = False
        End Sub

        ''' <summary>
        ''' Both array overloads defer the work. DoUpdateBitmap later calls the base overloads
        ''' directly, so these overrides are not re-entered.
        ''' </summary>
        Public Overrides Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean)
            SetBitmapByteArrayReferences(vByteArray, Nothing, Nothing, Nothing, vBottomTop)
        End Sub

        Public Overrides Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte, ByVal vBottomTop As Boolean)
            SetBitmapByteArrayReferences(vByteArray, vRedArray, vGreenArray, vBlueArray, vBottomTop)
        End Sub

        Public Overrides Sub SetBitmapSize(ByVal vWidth As Integer, ByVal vHeight As Integer)
            _vMyBaseEventsEnabled = True
            MyBase.SetBitmapSize(vWidth, vHeight)
            _vMyBaseEventsEnabled = False
        End Sub

        Public Overrides Sub SetBitmap(ByRef vBitmap As Bitmap)
            _vMyBaseEventsEnabled = True
            MyBase.SetBitmap(vBitmap)
            _vMyBaseEventsEnabled = False
        End Sub

        Public Overrides Sub OnBitmapAvailable(ByVal e As BitmapAvailableEventArgs)
            If Not _vMyBaseEventsEnabled Then Exit Sub
            MyBase.OnBitmapAvailable(e)
        End Sub

        Public Overrides Sub OnBitmapDisposed(ByVal e As System.EventArgs)
            If Not _vMyBaseEventsEnabled Then Exit Sub
            MyBase.OnBitmapDisposed(e)
        End Sub

#End Region

#Region " Private "

#Region " ThreadDoFPSUpdate "

        ''' <summary>
        ''' Each pass blocks until signalled, then runs one update. Running is cleared before the
        ''' Stop event is set, so once Stop's wait returns, IsRunning already reads False and
        ''' Dispose can close the handles.
        ''' </summary>
        Private Sub ThreadDoFPSUpdate()
            _vThreadDoFPSUpdateRunning = True
            Do While _vThreadDoFPSUpdateEnabled
                If Thread.CurrentThread.Priority <> _vLiveVideoThreadPriority Then
                    Thread.CurrentThread.Priority = _vLiveVideoThreadPriority
                End If
                _vThreadDoFPSUpdateMethodBusy = False
                _vAutoResetEvent_Update.WaitOne()
                _vThreadDoFPSUpdateMethodBusy = True
                ThreadDoFPSUpdateMethod()
            Loop
            _vThreadDoFPSUpdateRunning = False
            _vAutoResetEvent_Stop.Set()
        End Sub

        ''' <summary>
        ''' Rechecks the enable flag because a call posted with BeginInvoke can run after Stop.
        ''' BeginInvoke does not wait, so the worker returns to its wait while the target thread
        ''' runs this method again. There InvokeRequired is False, and the overridable UpdateBitmap
        ''' is called. Any exception disables the loop and is passed to SetError; the worker then
        ''' exits after its next wakeup.
        ''' </summary>
        Private Sub ThreadDoFPSUpdateMethod()
            If Not _vThreadDoFPSUpdateEnabled Then Exit Sub
            Try

                If _vISynchronizeInvoke Is Nothing Then
                    UpdateBitmap()
                ElseIf _vISynchronizeInvoke.InvokeRequired Then
                    _vISynchronizeInvoke.BeginInvoke(New _vThreadFPSUpdateDeleagte(AddressOf ThreadDoFPSUpdateMethod), Nothing)
                Else
                    UpdateBitmap()
                End If

            Catch ex As Exception
                _vThreadDoFPSUpdateEnabled = False
                BaseClass.SetError(ex, False)
            End Try
        End Sub

        Private Delegate Sub _vThreadFPSUpdateDeleagte()

#End Region


        ''' <summary>
        ''' Returns without effect when no bitmap exists. The Static stopwatch belongs to this
        ''' instance and keeps its state between calls.
        ''' </summary>
        Private Sub SetBitmapByteArrayReferences(ByRef vByteArray() As Byte, ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte, ByVal vBottomTop As Boolean)
            If Bitmap Is Nothing Then Exit Sub

            Static sw As Stopwatch

            If sw Is Nothing Then
                sw = New Stopwatch
            End If

            ' While the base is Locked or a frame is still pending, each new frame is dropped and
            ' timed. Example: a frame is pending from t=0, and calls at 50 and 100 ms are dropped.
            ' A call at 220 ms clears the pending flag but is itself dropped, and the next call is
            ' accepted if the base is not Locked.
            If Locked OrElse _vSetChanged Then
                If Not sw.IsRunning Then
                    sw.Reset()
                    sw.Start()
                End If
                If sw.ElapsedMilliseconds > 210 Then
                    sw.Stop()
                    _vSetChanged = False
                    Debug.WriteWarning(Me, "Cur" & Me.GetType().Name & " wurde aus unbekanntem Grund gestört ")
                End If
                Debug.WriteWarning(Me, "Cur" & Me.GetType().Name & " ist langsamer als die verlangte FPS")
            Else
                sw.Stop()
                ' A byte array with only some colour arrays set leaves both flags False. Nothing
                ' is pending then, although the references are still stored.
                _vSetBitmapByteArray_Byte = (Not vByteArray Is Nothing) AndAlso vRedArray Is Nothing AndAlso vGreenArray Is Nothing AndAlso vBlueArray Is Nothing
                _vSetBitmapByteArray_BRGB = (Not vByteArray Is Nothing) AndAlso (Not vRedArray Is Nothing) AndAlso (Not vGreenArray Is Nothing) AndAlso (Not vBlueArray Is Nothing)
                _vSetChanged = _vSetBitmapByteArray_Byte Or _vSetBitmapByteArray_BRGB
                _vByteArray = vByteArray
                _vRedArray = vRedArray
                _vGreenArray = vGreenArray
                _vBlueArray = vBlueArray
                _vBottomTop = vBottomTop
                ' Without a worker, the update runs synchronously on this caller's thread with no
                ' marshaling, and errors go to SetError instead of the caller.
                If IsRunning Then
                    _vAutoResetEvent_Update.Set()
                Else
                    Debug.WriteWarning(Me, "Cur" & Me.GetType().Name & " ist ausgeschaltet")
                    Try
                        UpdateBitmap()
                    Catch ex As Exception
                        BaseClass.SetError(ex, True)
                    End Try
                End If
            End If
        End Sub

#End Region

#Region " Properties "

        Public Overridable ReadOnly Property FPS As Integer Implements IBitmapExUpdater.FPS
            Get
                Return _vFPS
            End Get
        End Property

        ''' <summary>
        ''' This flag is set by Start before the thread starts, so it already reads True right
        ''' after Start returns.
        ''' </summary>
        Public Overridable ReadOnly Property IsRunning As Boolean Implements IBitmapExUpdater.IsRunning
            Get
                Return _vThreadDoFPSUpdateRunning
            End Get
        End Property

        Public Overridable ReadOnly Property ThreadPriority As System.Threading.ThreadPriority Implements IBitmapExUpdaterProperty.ThreadPriority
            Get
                Return _vLiveVideoThreadPriority
            End Get
        End Property

        ''' <summary>
        ''' Returns the last accepted array reference, which stays available after it has been
        ''' applied.
        ''' </summary>
        Public ReadOnly Property ByteArray As Byte() Implements IBitmapExUpdaterProperty.ByteArray
            Get
                Return _vByteArray
            End Get
        End Property

        ''' <summary>
        ''' Reports the orientation flag from the last accepted frame.
        ''' </summary>
        Public Overrides ReadOnly Property BottomTop As Boolean
            Get
                Return _vBottomTop
            End Get
        End Property

#End Region

#Region " Destruction "

        Public Overloads Overrides ReadOnly Property IsDisposed As Boolean Implements IBitmapExUpdater.IsDisposed
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Stop may time out, which is why the handles are closed only after the check below.
        ''' </summary>
        Public Overrides Sub Dispose()
            If IsRunning Then
                [Stop]()
            End If
            ' After a Stop time-out the thread may still signal, so the handles are closed only once
            ' it has left its loop.
            If Not IsRunning Then
                _vAutoResetEvent_Update.Close()
                _vAutoResetEvent_Stop.Close()
                _vAutoResetEvent_Pause.Close()
            End If
            MyBase.Dispose()
            _vMyBaseEventsEnabled = True
            ' The event carries whatever Bitmap returns after base disposal, and the gate is
            ' opened so it is not dropped.
            OnBitmapDisposed(New BitmapAvailableEventArgs(Bitmap))
            _vMyBaseEventsEnabled = False
        End Sub

#End Region

    End Class

End Namespace
