''' <summary>
''' Reads an i12 file through i12Reader and replays its samples as events. Open reads the header
''' once on the caller's thread, derives per-device ranges and compression flags, raises _Begin with
''' them and queues ProgressMethod on the thread pool. ProgressMethod reopens the file and raises
''' _Progress for every device of every sample, sample by sample, repeating until its thread is
''' aborted or a read fails. Close aborts that thread, waits for it and raises _End; the two sides
''' share _ProgressThread, _i12Reader, _i12FullFilename and _CloseRequested.
''' </summary>
Public Class i12Demo
  Implements INTERFACEs.IDisposableEx

  Public Class i12ProgressEventArgs
    Inherits System.EventArgs
    Public DeviceNr As Integer
    Public SampleNr As Integer
    Public Header As i12HeaderData
    Public Sample As i12SampleData
    ''' <summary>
    ''' Carries one device's value for one sample to _Progress handlers; Header is the header read
    ''' at the start of the current pass.
    ''' </summary>
    Public Sub New(ByVal deviceNr As Integer, ByVal sampleNr As Integer, ByVal header As i12HeaderData, ByVal sample As i12SampleData)
      Me.DeviceNr = deviceNr
      Me.SampleNr = sampleNr
      Me.Header = header
      Me.Sample = sample
    End Sub
  End Class
  Public Event _Begin(ByVal sender As Object, ByVal e As OsiOnlineData)
  Public Event _Progress(ByVal sender As Object, ByVal e As i12ProgressEventArgs)
  Public Event _End(ByVal sender As Object, ByVal e As System.EventArgs)
  Friend WithEvents _i12Reader As i12Reader
  Friend _ProgressThread As Threading.Thread
  Friend _i12FullFilename As String
  Private _CloseRequested As Boolean

  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ByVal i12File As String)
    MyBase.New()
    Open(i12File)
  End Sub

#Region " IDisposable "
  Private _IsDisposed As Boolean
  Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
    Get
      Return _IsDisposed
    End Get
  End Property
  ''' <summary>
  ''' Close runs only on the first call made with disposing True, but _IsDisposed is set on every
  ''' call.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _IsDisposed Then
      If disposing Then
        Close()
      End If
    End If
    _IsDisposed = True
  End Sub
  Public Sub Dispose() Implements System.IDisposable.Dispose
    Dispose(True)
    System.GC.SuppressFinalize(Me)
  End Sub
#End Region

  Public Overridable Sub Open(ByVal i12FullFilename As String)
    _i12Reader = New i12Reader(i12FullFilename)
    Try
    Dim header As i12HeaderData = _i12Reader.ReadHeader


    '-------------- #### KÖNNEN NACH BELIEBEN ANGEPASST WERDEN ........
    Dim chRanges As New List(Of Structures.RangeF)
    Dim chCompress As New List(Of Enums.UniqueState)
    For i As Integer = 1 To header.DevicesNrs
      ' Each range widens the recorded limits by 20 below and 50 above. For example, device 2 with
      ' Minimum 0 and Maximum 150 gets -20 to 200, and because 150 - 0 < 200 it is also flagged
      ' for compression; device 1 is never flagged.
      chRanges.Add(New Structures.RangeF(-20 + header.Minimum(i), header.Maximum(i) + 50))
      chCompress.Add(IIf((i > 1 AndAlso header.Maximum(i) - header.Minimum(i) < 200), True, False))
    Next
    RaiseEvent _Begin(Me, New OsiOnlineData(header.DevicesNrs, 5000, chRanges.ToArray, Nothing, Nothing, Nothing, chCompress.ToArray, 0, Nothing, 0, False, False, Nothing, Nothing, CType(1, Enums.OsiHistoryStandardSource), Nothing, 3, Integer.MaxValue, "{time}/{date}/{sw}", 1000))
    '--------------


    Finally
      ' Runs even if ReadHeader or a _Begin handler throws; the exception then leaves Open before
      ' any worker is queued.
      _i12Reader.Close()
      _i12Reader = Nothing
    End Try
    _i12FullFilename = i12FullFilename
    _CloseRequested = False
    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ProgressMethod)
  End Sub

  Friend Sub ProgressMethod()
    Try
      ' Recording the thread lets Close abort it, and the barrier lets a Close that ran before the
      ' worker started stop it at the check below.
      _ProgressThread = System.Threading.Thread.CurrentThread
      System.Threading.Thread.MemoryBarrier()
      If _CloseRequested Then Return
      System.Threading.Thread.Sleep(300)
      _i12Reader = New i12Reader(_i12FullFilename)
      Do While 1 = 1
        Dim swipeNr As Integer = 0
        Dim header As i12HeaderData = _i12Reader.ReadHeader
        For sampleNr As Long = 1 To header.Count
          For deviceNr As Integer = 1 To header.DevicesNrs
            Dim sample As i12SampleData = _i12Reader.ReadSample(header.DevicesNrs, deviceNr, sampleNr, True)

            RaiseEvent _Progress(Me, New i12ProgressEventArgs(deviceNr, sampleNr, header, sample))

            sample = Nothing
          Next
        Next
      Loop
    Catch ex As Exception
      If TypeOf ex Is Threading.ThreadAbortException Then Return
      MsgBox(ex.Message, MsgBoxStyle.Critical)
    Finally
      ' Clearing _ProgressThread here makes IsBusy false, which ends the wait loop in Close.
      If Not _i12Reader Is Nothing Then
        _i12Reader.Close()
        _i12Reader = Nothing
      End If
      _ProgressThread = Nothing
      _i12FullFilename = Nothing
    End Try
  End Sub

  Public Overridable Sub Close()
    _CloseRequested = True
    System.Threading.Thread.MemoryBarrier()
    Dim progressThread As Threading.Thread = _ProgressThread
    ' With no worker recorded, Close returns without raising _End.
    If progressThread Is Nothing Then Return
    progressThread.Abort()
    Dim t As Date = Date.Now.AddMilliseconds(5000)
    ' Spins until the aborted worker's Finally clears _ProgressThread or five seconds pass; _End
    ' is raised in either case.
    Do While IsBusy AndAlso t > Date.Now
    Loop
    RaiseEvent _End(Me, System.EventArgs.Empty)
  End Sub
  Public ReadOnly Property IsBusy() As Boolean
    Get
      Return Not _ProgressThread Is Nothing
    End Get
  End Property


End Class
