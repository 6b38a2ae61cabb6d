#If Debug Then
Imports System.Threading
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums


''' <summary>
''' Replays a recorded i12 file as live data. _Begin is raised once from the header, then _Progress
''' for every device and sample in an endless loop until Close aborts the worker thread.
''' </summary>
Public Class i12Demo
    Implements IDisposableEx

#Region "Constructor & Destructor"
    Public Sub New()

    End Sub

    Public Sub New(ByVal i12File As String)
        Me.Open(i12File)
    End Sub

    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed

    ''' <summary>
    '''     frees all object created by this class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.IsDisposed Then
            If disposing Then
                ' Dispose other disposable objects.
                Me.Close()
            End If

            ' Release unmanaged resources.
        End If

        ' The flag is set even when already disposed, so repeated Dispose calls do nothing more.
        _IsDisposed = True
    End Sub

    ''' <summary>
    '''     has public access to dispose this object. (see <seealso cref="IDisposable" />)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose of unmanaged resources.
        Dispose(True)

        ' Suppress call to finalize. 
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Fields & Properties"
    Friend WithEvents _i12Reader As i12Reader

    Friend _ProgressThread As Thread
    Private _CloseRequested As Boolean
    ''' <summary>
    '''     Fully qualified filename
    ''' </summary>
    Friend _i12FullFilename As String
#End Region

#Region "Methods"
    Public Overridable Sub Open(ByVal i12FullFilename As String)
        Me._i12Reader = New i12Reader(i12FullFilename)
        Try

        Dim header As i12HeaderData = Me._i12Reader.ReadHeader

        Dim rangeX As New List(Of Structures.RangeF)
        Dim uniqueArray As New List(Of UniqueState)

        For i As Integer = 1 To header.DevicesNrs
            ' The display range is widened by 20 below and 50 above the recorded limits, e.g.
            ' 0..1000 becomes -20..1050.
            rangeX.Add(New Structures.RangeF(-20.0F + header.Minimum(i), header.Maximum(i) + 50.0F))
            ' The first device is never marked unique. Later devices are marked when their span is
            ' under 200, e.g. 100..250 spans 150.
            uniqueArray.Add(IIf(i > 1 AndAlso header.Maximum(i) - header.Minimum(i) < 200, True, False))
        Next i

        RaiseEvent _Begin(Me, New OsiOnlineData(header.DevicesNrs, 5000, rangeX.ToArray, Nothing, Nothing, Nothing, uniqueArray.ToArray, Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing, 1, Nothing, 3, Integer.MaxValue, "{time}/{date}/{sw}", 1000))

        Finally
        ' This reader only serves the header, and is closed also when reading it or _Begin
        ' fails. The worker opens its own reader from _i12FullFilename.
        Me._i12Reader.Close()
        End Try

        ' The filename must be set before the work item is queued, because the worker reads it.
        Me._i12FullFilename = i12FullFilename
        Me._CloseRequested = False
        ThreadPool.QueueUserWorkItem(AddressOf ProgressMethod)
    End Sub

    Friend Sub ProgressMethod()
        Try
            ' IsBusy is False until this line runs; a Close issued before it is seen here and
            ' ends the worker at once.
            SyncLock Me
                Me._ProgressThread = Thread.CurrentThread
                If Me._CloseRequested Then
                    Me._i12Reader = Nothing
                    Return
                End If
            End SyncLock

            Thread.Sleep(300)

            Me._i12Reader = New i12Reader(_i12FullFilename)
            ' The loop has no exit and replays the whole file again. Only an exception, normally
            ' the abort from Close, leaves it.
            While True
                Dim header As i12HeaderData = Me._i12Reader.ReadHeader
                For i As Long = 1 To header.Count
                    For k As Integer = 1 To header.DevicesNrs
                        Dim sample As i12SampleData = Me._i12Reader.ReadSample(header.DevicesNrs, k, i, True)

                        ' This is raised on a thread-pool thread, so Windows Forms handlers must
                        ' marshal to the UI thread.
                        RaiseEvent _Progress(Me, New i12ProgressEventArgs(k, i, header, sample))

                        sample = Nothing
                    Next k
                Next i
            End While
        Catch ex As Exception
            ' An abort from Close ends the replay silently. Any other error is shown in a message
            ' box.
            If TypeOf ex Is ThreadAbortException Then
                Exit Try
            Else
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End If
        Finally
            ' Clearing _ProgressThread here ends IsBusy, which the wait loop in Close polls.
            If Not Me._i12Reader Is Nothing Then
                Me._i12Reader.Close()
                Me._i12Reader = Nothing
            End If

            SyncLock Me
                Me._ProgressThread = Nothing
            End SyncLock
            Me._i12FullFilename = Nothing
        End Try
    End Sub

    Public Class i12ProgressEventArgs
        Inherits EventArgs

        Public DeviceNr As Integer
        Public SampleNr As Integer
        Public Header As i12HeaderData
        Public Sample As i12SampleData

        Public Sub New(deviceNr As Integer, sampleNr As Integer, header As i12HeaderData, sample As i12SampleData)
            Me.DeviceNr = deviceNr
            Me.SampleNr = sampleNr
            Me.Header = header
            Me.Sample = sample
        End Sub
    End Class

    Public Overridable Sub Close()
        ' When nothing is replaying, Close returns early and _End is not raised.
        Dim progressThread As Thread
        SyncLock Me
            Me._CloseRequested = True
            If Not Me.IsBusy Then Exit Sub
            progressThread = Me._ProgressThread
        End SyncLock

        ' Abort Progess-thread outside the lock, which the worker's Finally takes
        progressThread.Abort()

        ' Ensure that all evens wasn't executed
        Dim timeOut As Date = Date.Now.AddMilliseconds(5000)
        ' Busy-waits up to 5000 ms for the worker's Finally block. _End is raised even if the
        ' timeout expires first.
        Do
            ' warte bis Thread beendet wurde
        Loop Until Me.IsBusy = False OrElse timeOut <= Date.Now

        RaiseEvent _End(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property IsBusy() As Boolean
        Get
            Return Not Me._ProgressThread Is Nothing
        End Get
    End Property

#End Region

#Region "Events"
    Public Event _Begin(ByVal sender As Object, ByVal e As OsiOnlineData)
    Public Event _Progress(ByVal sender As Object, ByVal e As i12ProgressEventArgs)
    Public Event _End(ByVal sender As Object, ByVal e As EventArgs)
#End Region

End Class
#End If
