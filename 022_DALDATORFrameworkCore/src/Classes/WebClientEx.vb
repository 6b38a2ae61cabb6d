' Extends WebClient so that progress events also maintain download statistics.
' DownloadProgressChanged copies the byte counts and percentage, and SetState then derives a
' transfer rate from a stopwatch and an estimated time left. The request and response overrides
' record the address being accessed. The text properties format the statistics and return Nothing
' while the client is idle. DownloadFileCompleted records whether the file download succeeded.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Net
Imports System.xml

Namespace Classes

Public Class WebClientEx : Inherits WebClient

    ''' <summary>
    ''' Measures time from the first busy state refresh. It is reset whenever SetState runs while
    ''' the client is idle.
    ''' </summary>
    Private _Stopwatch As New Stopwatch
    ''' <summary>
    ''' -1 means no rate has been measured yet; TransferRateText shows the wait message for it.
    ''' </summary>
    Private _TransferRate As Long
    Private _EstimatedTimeLeft As TimeSpan
    Private _BytesReceived As Long
    Private _TotalBytesToReceive As Long
    Private _ProgressPercentage As Integer
    Private _Uri As System.Uri
    Private _DownloadFileSucceed As Boolean

    '##################################################################################################################################################################################################################################################################
#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="WebClientEx" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' IsBusy is False at construction, so this sets the rate to -1, resets the stopwatch and
        ' leaves the estimate at zero.
        SetState
    End Sub

#End Region
    '##################################################################################################################################################################################################################################################################
#Region "Methodes"

    ''' <summary>
    ''' Returns False straight away when the network reports itself unavailable. Otherwise it
    ''' returns True once the ping call returns without an exception, and False if the ping throws.
    ''' </summary>
    Public Function IsInternetConnectionAvailable() As Boolean
        If My.Computer.Network.IsAvailable = False Then Exit Function
        Try
            My.Computer.Network.Ping("www.vendor.example")
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The synchronous response, request creation and asynchronous response paths all store the
    ''' address, so Uri holds the address of the most recent request.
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
    '##################################################################################################################################################################################################################################################################
#Region "State"

    ''' <summary>
    ''' The rate must be computed first, because the estimate divides by _TransferRate.
    ''' </summary>
    Friend Sub SetState()
        SetStateTransferRate
        SetStateEstimatedTimeLeft
    End Sub

    Friend Sub SetStateTransferRate()
        ' When idle, the stopwatch is stopped and reset so the next download is timed from zero.
        If IsBusy = False Then
            _TransferRate = -1
            _Stopwatch.stop
            _Stopwatch.Reset
        Else
            ' The first busy refresh only starts the stopwatch and computes no rate yet, so the
            ' rate stays at its idle value of -1.
            If _Stopwatch.IsRunning = False Then
                _Stopwatch.Start
            Else
                ' Skips the refresh when no whole millisecond has elapsed, which would otherwise
                ' divide by zero.
                If _Stopwatch.ElapsedMilliseconds = 0 Then Exit Sub
                ' Bytes per second, formatted to one decimal and then converted to a whole Long.
                ' For example, 500,000 bytes after 2,000 ms gives 250000.0, stored as 250000.
                _TransferRate = CLng(CDbl(_BytesReceived / (_Stopwatch.ElapsedMilliseconds / 1000)).ToString ( "0.0"))
                ' Remaining bytes divided by the rate gives seconds, and multiplying by 10,000,000
                ' gives ticks. 500,000 bytes left at 250,000 B/s is 2 seconds, or 20,000,000
                ' ticks. SetStateEstimatedTimeLeft recomputes this value right afterwards.
                _EstimatedTimeLeft = New TimeSpan(CDbl(_TotalBytesToReceive - _BytesReceived) / _Transferrate * 10000000)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing for a TimeSpan is TimeSpan.Zero, which is what an idle client or an unknown rate or length
    ''' reports.
    ''' </summary>
    Friend Sub SetStateEstimatedTimeLeft
        If IsBusy = False Then
            _EstimatedTimeLeft = Nothing
        Else
           ' WebClient reports TotalBytesToReceive as -1 when the length is unknown, so no
           ' estimate can be made without a rate or a length.
           If _Transferrate = -1 OrElse _TotalBytesToReceive < 0 Then
                _EstimatedTimeLeft = Nothing
            Else
                ' Uses the same formula as the rate step: 1,000,000 total, 400,000 received and a
                ' rate of 200,000 B/s give 3 seconds.
                _EstimatedTimeLeft = New TimeSpan(CDbl(_TotalBytesToReceive - _BytesReceived) / _Transferrate * 10000000)
            End If
        End If
    End Sub

    Private Sub WebClientEx_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles Me.DownloadProgressChanged
        ' The raw values are stored before SetState, which reads them to derive the rate and the
        ' estimate.
        _BytesReceived = e.BytesReceived
        _ProgressPercentage = e.ProgressPercentage
        _TotalBytesToReceive = e.TotalBytesToReceive
        ' Refreshes the rate and estimate on each progress event, so the derived statistics are
        ' only as current as the last event.
        SetState
    End Sub

    Private Sub WebClientEx_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles Me.DownloadFileCompleted
        ' Success means no error or cancellation and, when the length is known, the byte counts
        ' from the last progress event match.
        _DownloadFileSucceed = e.Error Is Nothing AndAlso Not e.Cancelled AndAlso (_TotalBytesToReceive < 0 OrElse _TotalBytesToReceive = _BytesReceived)
        ' Refreshes state after completion; once IsBusy reads False, this returns the rate to -1
        ' and the estimate to zero.
        SetState
    End Sub

#End Region
   '##################################################################################################################################################################################################################################################################
#Region "Properties"

    Public ReadOnly Property TransferRate As Long
        Get
            Return _TransferRate
        End Get
    End Property

    ''' <summary>
    ''' Up to 1023 the unit is Byte, up to 1048576 it is KB, above that MB. Each value is rounded to
    ''' one decimal for KB and MB. Example: 2,500,000 becomes 2.38, then "2.4", giving "2.4 MB/Sec".
    ''' </summary>
    Public ReadOnly Property TransferRateText As String
        Get
            ' Returns Nothing when idle, and the localized wait message while no rate has been
            ' measured yet.
            If IsBusy = False Then Return Nothing
            Dim vValue As String = _TransferRate.ToString
            Dim T As String
            Select Case _TransferRate
                Case -1
                    Return DALDATOR.Framework.Core.Helper.Messages.WAIT
                Case Is <= 1023
                    T = "Byte"
                ' The boundaries are inclusive, so exactly 1,048,576 B/s still counts as KB and
                ' shows "1024.0 KB/Sec".
                Case Is <= 1048576
                    T = "KB"
                    vValue = (_TransferRate / 1024).ToString("0.0")
                Case Else
                    T = "MB"
                    vValue = (_TransferRate / 1048576).ToString("0.0")
            End Select
            Return String.Format("{0} {1}/Sec", vValue, T)
        End Get
    End Property

    Public ReadOnly Property EstimatedTimeLeft As TimeSpan
        Get
            Return _EstimatedTimeLeft
        End Get
    End Property

    Public ReadOnly Property EstimatedTimeLeftText As String
        Get
            If IsBusy = False Then Return Nothing
            Return Basics.EstimatedTimeToString(_EstimatedTimeLeft)
        End Get
    End Property

    Public ReadOnly Property BytesReceived As Long
        Get
            Return _BytesReceived
        End Get
    End Property

    Public ReadOnly Property BytesReceivedText As String
        Get
            If IsBusy = False Then Return Nothing
            ' Shows both counts in MB with one decimal. For example, 5,242,880 of 10,485,760 bytes
            ' gives "5.0 / 10.0 MB".
            Return String.Format("{0} / {1} MB", CDbl(_BytesReceived / 1048576).ToString ( "0.0"), CDbl(_TotalBytesToReceive / 1048576).ToString ( "0.0"))
        End Get
    End Property

    Public ReadOnly Property TotalBytesToReceive As Long
        Get
            Return _TotalBytesToReceive
        End Get
    End Property

    Public ReadOnly Property ProgressPercentage As Integer
        Get
            Return _ProgressPercentage
        End Get
    End Property

    Public ReadOnly Property Uri As System.Uri
        Get
            Return _Uri
        End Get
    End Property

    ''' <summary>
    ''' Set only by DownloadFileCompleted. It starts as False and keeps the last file download's
    ''' result until the next file download completes.
    ''' </summary>
    Public ReadOnly Property DownloadFileSucceed As Boolean
        Get
            Return _DownloadFileSucceed
        End Get
    End Property

#End Region

End Class

End Namespace
