' A WebClient that tracks its asynchronous downloads for display. Each request hook records the
' address in use, and each progress event stores the byte counts and percentage. SetState then
' derives a bytes-per-second rate from a stopwatch, and an estimated time left from that rate. The
' completion event records whether the file download succeeded and refreshes the state again, and
' the text properties format these values for status labels, returning Nothing while the client is
' idle.
Imports System.Diagnostics.Stopwatch
Imports System.ComponentModel.AsyncCompletedEventArgs
Imports System.Net.DownloadProgressChangedEventArgs
Imports System.Net
Imports System.Windows.Forms
Imports System.Math
Imports DALDATOR.Core.Helper

Namespace Classes

    Partial Public Class WebClientEx
        Inherits WebClient

#Region "Events"

#End Region

#Region "Variables"

        ''' <summary>
        ''' Runs only while the client is busy: the first busy SetState starts it, and it is stopped
        ''' and reset once the client is idle.
        ''' </summary>
        Private _Stopwatch As New System.Diagnostics.Stopwatch
        ''' <summary>
        ''' -1 means no rate is known yet; the text readers show a wait message for it.
        ''' </summary>
        Private _TransferRate As Long
        Private _EstimatedTimeLeft As TimeSpan
        Private _BytesReceived As Long
        Private _TotalBytesToReceive As Long
        Private _ProgressPercentage As Integer
        Private _Uri As Uri
        Private _DownloadFileSucceed As Boolean

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The client is not busy at construction, so the rate starts at -1 and the time left at
        ''' zero.
        ''' </summary>
        Public Sub New()
            Me.SetState()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns False when the network is reported unavailable or when pinging the host throws
        ''' for any reason; a ping that returns without throwing counts as connected.
        ''' </summary>
        Public Function IsInternetConnectionAvailable() As Boolean
            If Not My.Computer.Network.IsAvailable Then
                Return False
            End If

            Try
                My.Computer.Network.Ping("www.vendor.example")
                Return True
            Catch ex As Exception

            End Try

            Return False
        End Function

#Region "Url"

        ''' <summary>
        ''' Every request and response path records its address here, so Uri names the address of
        ''' the most recent request or response.
        ''' </summary>
        Protected Overrides Function GetWebResponse(ByVal request As System.Net.WebRequest) As System.Net.WebResponse
            _Uri = request.RequestUri
            Return MyBase.GetWebResponse(request)
        End Function

        Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest
            _Uri = address
            Return MyBase.GetWebRequest(address)
        End Function

        Protected Overrides Function GetWebResponse(ByVal request As System.Net.WebRequest, ByVal result As System.IAsyncResult) As System.Net.WebResponse
            _Uri = request.RequestUri
            Return MyBase.GetWebResponse(request, result)
        End Function

#End Region

        Friend Sub SetState()
            Me.SetStateTransferRate()
            Me.SetStateEstimatedTimeLeft()
        End Sub

        ''' <summary>
        ''' Bytes per second since the download started; -1 while idle or before the first timed
        ''' event (the stopwatch starts on the first busy call).
        ''' </summary>
        Friend Sub SetStateTransferRate()
            If IsBusy = False Then
                _TransferRate = -1
                _Stopwatch.Stop()
                _Stopwatch.Reset()
            Else
                If _Stopwatch.IsRunning = False Then
                    _Stopwatch.Start()
                Else
                    ' The first busy call only starts the stopwatch, so the rate keeps its
                    ' previous value; a zero elapsed time exits before the division.
                    If _Stopwatch.ElapsedMilliseconds = 0 Then Exit Sub
                    ' Bytes received divided by elapsed seconds, formatted to one decimal and
                    ' converted back to a whole number; for example 2,048,000 bytes after 4,000 ms
                    ' gives 512,000.
                    _TransferRate = CLng(CDbl(_BytesReceived / (_Stopwatch.ElapsedMilliseconds / 1000)).ToString("0.0"))
                    ' Remaining bytes over the rate, scaled by 10,000,000 ticks per second. For
                    ' example 1,024,000 bytes left at 512,000 per second gives 20,000,000 ticks,
                    ' two seconds. SetStateEstimatedTimeLeft runs right after and recomputes this
                    ' with its own guards.
                    _EstimatedTimeLeft = New TimeSpan(CDbl(_TotalBytesToReceive - _BytesReceived) / _TransferRate * 10000000)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Time left at the current rate; zero while idle or while the rate or length is unknown.
        ''' </summary>
        Friend Sub SetStateEstimatedTimeLeft()
            ' Nothing for a TimeSpan is TimeSpan.Zero.
            If IsBusy = False Then
                _EstimatedTimeLeft = Nothing
            Else
                ' An unknown length arrives as -1, so no estimate is made until a total is
                ' reported.
                If _TransferRate = -1 OrElse _TotalBytesToReceive < 0 Then
                    _EstimatedTimeLeft = Nothing
                Else
                    _EstimatedTimeLeft = New TimeSpan(CDbl(_TotalBytesToReceive - _BytesReceived) / _TransferRate * 10000000)
                End If
            End If
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Stores the event's figures before SetState, which reads them.
        ''' </summary>
        Private Sub WebClientEx_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles Me.DownloadProgressChanged
            Me._BytesReceived = e.BytesReceived
            Me._ProgressPercentage = e.ProgressPercentage
            Me._TotalBytesToReceive = e.TotalBytesToReceive
            Me.SetState()
        End Sub

        Private Sub WebClientEx_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles Me.DownloadFileCompleted
            ' Success means no error or cancellation and, when the length is known, the received
            ' count equals the reported total. An unknown length reports -1. If no progress event
            ' arrived, both are 0 and this yields True.
            Me._DownloadFileSucceed = (e.Error Is Nothing AndAlso Not e.Cancelled AndAlso (Me._TotalBytesToReceive < 0 OrElse Me._TotalBytesToReceive = Me._BytesReceived))
            Me.SetState()
        End Sub

#End Region

#Region "Functions"

#Region "Tools"

#Region "TransferRate"

        ReadOnly Property TransferRate() As Long
            Get
                Return Me._TransferRate
            End Get
        End Property

        ReadOnly Property TransferRateText() As String
            Get
                If Not IsBusy Then
                    Return Nothing
                End If

                Dim _KBSec As String
                Dim Einheit As String


                ' The thresholds pick the unit: up to 1,023 shows bytes, up to 1,048,576 shows KB,
                ' and anything larger shows MB. For example 1,536 becomes "1.5 KB/Sec" and
                ' 3,145,728 becomes "3.0 MB/Sec".
                Select Case Me.TransferRate
                    Case -1
                        Return Helper.Messages.WAIT
                    Case Is <= 1023
                        _KBSec = Me.TransferRate.ToString()
                        Einheit = "Byte"
                    Case Is <= 1048576
                        _KBSec = (Me.TransferRate / 1024).ToString("0.0")
                        Einheit = "KB"
                    Case Else
                        _KBSec = (Me.TransferRate / (1024 ^ 2)).ToString("0.0")
                        Einheit = "MB"
                End Select

                Return String.Format("{0} {1}/Sec", _KBSec, Einheit)
            End Get
        End Property

#End Region

#Region "EstimatedTimeLeft"

        ReadOnly Property EstimatedTimeLeft() As TimeSpan
            Get
                Return Me._EstimatedTimeLeft
            End Get
        End Property

        ReadOnly Property EstimatedTimeLeftText() As String
            Get
                If Not IsBusy Then
                    Return Nothing
                End If

                Return EstimatedTimeToString(Me._EstimatedTimeLeft)
            End Get
        End Property

#End Region

#Region "BytesReceived"

        ReadOnly Property BytesReceived() As Long
            Get
                Return Me._BytesReceived
            End Get
        End Property

        ReadOnly Property BytesReceivedText() As String
            Get
                If Not IsBusy Then
                    Return Nothing
                End If

                ' Both counts are shown in MB with one decimal; for example 5,242,880 of
                ' 10,485,760 bytes gives "5.0 / 10.0 MB".
                Return String.Format("{0} / {1} MB", (Me.BytesReceived / (1024 ^ 2)).ToString("0.0"), (Me.TotalBytesToReceive / (1024 ^ 2)).ToString("0.0"))
            End Get
        End Property

#End Region

#Region "TotalBytesToReceive"


        ReadOnly Property TotalBytesToReceive() As Long
            Get
                Return Me._TotalBytesToReceive
            End Get
        End Property

#End Region

#Region "ProgressPercentage"

        ReadOnly Property ProgressPercentage() As Integer
            Get
                Return Me._ProgressPercentage
            End Get
        End Property

#End Region

#Region "Uri"

        ReadOnly Property Uri() As Uri
            Get
                Return Me._Uri
            End Get
        End Property

#End Region

#Region "DownloadFileSucceed"

        ''' <summary>
        ''' Set only by the completion event, so it holds the outcome of the last finished file
        ''' download.
        ''' </summary>
        ReadOnly Property DownloadFileSucceed() As Boolean
            Get
                Return Me._DownloadFileSucceed
            End Get
        End Property

#End Region

#End Region

#End Region

    End Class

End Namespace
