' Runs one discovery pass on a background thread. For each available port, each of its devices
' names the sub ports to search, and each sub port is opened if needed, searched by the device and
' closed again if it was opened here. Progress goes out through DiscoverAsyncProgress events
' raised on the worker thread, between one begin event and one completed event. Cancellation is
' checked before each main port and each sub port.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
''' <summary>
''' Runs a discovery on a background thread over the manager's available ports: each port's
''' device templates give the sub ports to search, each sub port is opened, searched and closed.
''' </summary>
Public Class Discover

    Private _deviceManager As IDeviceManager
    Private _asyncProgress As DiscoverAsyncProgress

    ''' <summary>
    ''' Starts a run and returns its progress at once; a run already going is left alone.
    ''' </summary>
    Public Function i(ByVal deviceManager As IDeviceManager, ByVal asyncProgress As DiscoverAsyncProgress) As DiscoverAsyncProgress
        ' The running flag is set before the thread starts, so a second call made right after sees
        ' Running and gets the same progress back.
        If asyncProgress.Running Then Return asyncProgress
        _deviceManager = deviceManager
        _asyncProgress = asyncProgress
        asyncProgress._running = True
        Dim t As New Threading.Thread(AddressOf run)
        t.IsBackground = True
        t.Start()
        Return asyncProgress
    End Function

    Private Sub run()
        Try
            _asyncProgress.RaisBegin()
            ' The port and device lists are turned into arrays, so the loops are unaffected if
            ' those lists change during the run.
            For Each mainPort As IPORT In _deviceManager.AvailablePorts.ToArray
                If _asyncProgress._cancel Then Exit For
                _asyncProgress.RaisPortCreated(New DiscoverPortCreatedEventArgs(mainPort))
                Dim err As Exception = Nothing
                Try
                    For Each device As IDevice In mainPort.Devices.ToArray
                        For Each subPort As IPORT In device.GetDiscoverSubPorts(_asyncProgress, mainPort, mainPort.Devices)
                            If _asyncProgress._cancel Then Exit For
                            If subPort IsNot mainPort Then
                                subPort.Node = mainPort
                                _asyncProgress.RaisPortCreated(New DiscoverPortCreatedEventArgs(subPort))
                            End If
                            ' An error on a separate sub port is reported in that sub port's own
                            ' completion. An error on the main port itself is rethrown, which
                            ' skips the remaining devices of that port and is passed to the main
                            ' port's completion.
                            discoverPort(device, subPort, subPort IsNot mainPort)
                        Next
                    Next
                Catch ex As Exception
                    err = ex
                End Try
                _asyncProgress.RaisPortCompleted(New DiscoverPortCompletedEventArgs(mainPort, err))
            Next
        Catch ex As Exception
            SdkLogger.LogError(ex)
        Finally
            ' Raised even after an error or a cancel, so listeners always see the run end.
            _asyncProgress.RaisCompleted()
        End Try
    End Sub

    Private Sub discoverPort(ByVal device As IDevice, ByVal port As IPORT, ByVal bReportCompleted As Boolean)
        Dim err As Exception = Nothing
        Dim bOpened As Boolean
        Try
            ' A port that was already open is searched as it is and left open.
            If Not port.IsOpen Then port.Open() : bOpened = True
            device.doDiscover(_asyncProgress, port)
        Catch ex As Exception
            err = ex
        Finally
            If bOpened AndAlso port.IsOpen Then port.Close()
        End Try
        If bReportCompleted Then
            _asyncProgress.RaisPortCompleted(New DiscoverPortCompletedEventArgs(port, err))
        ElseIf err IsNot Nothing Then
            Throw err
        End If
    End Sub

End Class
End Namespace
