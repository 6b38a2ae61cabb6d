' Searches a COM or TCP port for devices that answer a "ve" request. A port-specific subclass
' picks the baud rates and hands them to a helper object. The helper first polls address "99" at
' each rate and, only if none of those succeeds, sweeps every address at every rate. Each request
' raises a progress event, and each parsed answer becomes a device passed to the found-device
' event, whose return value decides whether the request counts as a success. The _cancel flag on
' the progress object is checked after each rate and each address, so a cancel takes effect once
' the current request finishes.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Enums
Imports System.Threading.Thread
Namespace Classes

    ''' <summary>
    ''' Base for the per-port discovery strategies; a subclass only chooses the baud rate list and
    ''' calls the protected helper below.
    ''' </summary>
    Public MustInherit Class DaldatorDiscoverPort
        Public MustOverride Sub DiscoverPort(asyncProgress As DiscoverAsyncProgress, port As IPORT)
        Protected Sub discoverPort__openDiscClose(asyncProgress As DiscoverAsyncProgress, port As IPORT, baudArary() As Integer)
            ' A fresh helper bound to this instance is created for each run, so nothing from one
            ' discovery carries over to the next.
            Dim discoverFunctions As New DaldatorPortDiscoverFunctions(Me)
            discoverFunctions.discoverPort__openDiscClose(asyncProgress, port, baudArary)
            discoverFunctions = Nothing
        End Sub
    End Class

    Public Class DaldatorPortDiscoverFunctions
        Friend _daldatorPortDiscover As DaldatorDiscoverPort
        Friend Sub New(daldatorPortDiscover As DaldatorDiscoverPort)
            Me._daldatorPortDiscover = daldatorPortDiscover
        End Sub
        ''' <summary>
        ''' Runs two passes over the baud array. Pass n=1 uses address "99" and returns as soon as
        ''' one rate gets an accepted answer; pass n=2 switches to "AA" and scans all addresses at
        ''' every rate. For example, with rates {19200, 9600} and no accepted answer on "99", the
        ''' order is 99 at 19200, 99 at 9600, then the full address list at 19200 and again at 9600.
        ''' Zero entries are skipped in both passes.
        ''' </summary>
        Protected Friend Sub discoverPort__bauds_Adr99OrElseAA(asyncProgress As DiscoverAsyncProgress, port As IPORT, baudrateArray() As Integer)
            Dim errOpen As Boolean
            Dim err As Exception
            Dim address As String = "99"
            For n As Integer = 1 To 2
                For i As Integer = 0 To baudrateArray.Length - 1
                    If baudrateArray(i) = 0 Then Continue For

                    ' On a COM port the rate is applied before any request, and a rate that throws
                    ' when set is skipped. On a TCP port no rate is set; the value only travels
                    ' into the progress event, the timeout lookup and the device.
                    If port.IsCOM Then
                        Try
                            errOpen = False
                            port.ToCOM.Baudrate = baudrateArray(i)
                        Catch ex As Exception
                            errOpen = True
                            err = ex
                        End Try
                    ElseIf port.IsTCP Then
                        errOpen = False
                    End If
                    If errOpen = False Then
                        If address = "99" Then
                            Dim resp As DALDATOR.Core.Structures.PortResponse
                            ' Progress runs from 0 to the array length with value i+1, so the last
                            ' rate shows as complete.
                            resp = discoverPort__Adr99(asyncProgress, port, baudrateArray(i), 0, baudrateArray.Length, i + 1, Enums.DaldatorDiscoverProgressOwner.Baudrate)

                            If resp.Result = Core.Enums.PortRequestResult.SUCCESS Then
                                Exit Sub
                            End If
                        ElseIf address = "AA" Then
                            ' The result is not checked here, so the sweep always covers every
                            ' address at this rate, even after a device is found.
                            discoverPort__AdrAA(asyncProgress, port, baudrateArray(i))
                        End If
                    End If

                    ' Reached after each rate, including rates whose setting failed, but not for
                    ' zero entries, which continue before this point.
                    If asyncProgress._cancel = True Then
                        Exit Sub
                    End If
                Next
                address = "AA"
            Next
        End Sub
        Protected Friend Function discoverPort__Adr99(asyncProgress As DiscoverAsyncProgress, port As IPORT, baudrate As Integer, min As Integer, max As Integer, value As Integer, owner As Enums.DaldatorDiscoverProgressOwner) As DALDATOR.Core.Structures.PortResponse
            Return discoverPort__sendRequest(asyncProgress, port, "99", baudrate, min, max, value, owner)
        End Function
        ''' <summary>
        ''' Iterates the values of the Address enum, formats each as two digits (5 becomes "05"),
        ''' and stops after the first 98 entries even if the enum has more.
        ''' </summary>
        Protected Friend Sub discoverPort__AdrAA(asyncProgress As DiscoverAsyncProgress, port As IPORT, baudrate As Integer)
            Dim array() As Integer = System.Enum.GetValues(GetType(Enums.Address))
            Dim adr As String
            For n As Integer = 0 To array.Length - 1
                If n >= 98 Then Exit Sub
                adr = array(n).ToString("00")
                discoverPort__sendRequest(asyncProgress, port, adr, baudrate, 0, array.Length, n + 1, Enums.DaldatorDiscoverProgressOwner.Address)
                ' Cancel is checked after each address; found devices do not stop the sweep.
                If asyncProgress._cancel = True Then
                    Exit Sub
                End If
            Next
        End Sub

        Protected Friend Sub discoverPort__openDiscClose(asyncProgress As DiscoverAsyncProgress, port As IPORT, baudArary() As Integer)
            discoverPort__bauds_Adr99OrElseAA(asyncProgress, port, baudArary)
        End Sub

        ''' <summary>
        ''' Probes one address. It writes "99" plus CR, then sends "&lt;address&gt;ve" plus CR and
        ''' waits for a CR-terminated reply. An answer containing "?" is retried after another
        ''' sleep, up to six requests in all. A successful reply that veData parses becomes a
        ''' DaldatorDevice, and the original response is returned only if the found-device handler
        ''' returns True.
        ''' </summary>
        Protected Friend Function discoverPort__sendRequest(asyncProgress As DiscoverAsyncProgress, requestPort As IPORT, address As String, baud As Integer, min As Integer, max As Integer, value As Integer, owner As Enums.DaldatorDiscoverProgressOwner) As DALDATOR.Core.Structures.PortResponse
            asyncProgress.RaisPortProgressed(New DaldatorDiscoverPortProgressEventArgs(requestPort, min, max, value, baud, address, owner))
            Dim count As Integer
            Dim resp As DALDATOR.Core.Structures.PortResponse
            'Fix ve answer with "?"
            Dim readtimeout As Integer = CType(requestPort, PORT).GetReadTimeoutForUsedThisBaudrate_ve(baud)
            count = 0
            requestPort.Write("99" & ControlChars.Cr)
            While True
                Sleep(readtimeout)
                resp = requestPort.SendRequest(String.Format("{0}{1}{2}", address, "ve", ControlChars.Cr), ControlChars.Cr, readtimeout)
                If resp.Result = Enums.PortRequestResult.SUCCESS AndAlso resp.Answer.Contains("?") Then
                Else
                    Exit While
                End If
                ' Trace: the first "?" reply sets count to 1, and so on. When the sixth reply
                ' still holds "?", count is 5, so the loop ends and that last response goes on to
                ' parsing below.
                If count < 5 Then
                    count += 1
                Else
                    Exit While
                End If
            End While
            If resp.Result = Enums.PortRequestResult.SUCCESS Then
                Dim ve As New veData
                Dim isDaldatorVE As Boolean = ve.TryParse(resp.Answer)
                If isDaldatorVE Then
                    Dim device As IDevice = New DaldatorDevice(requestPort, address, baud)
                    If asyncProgress.RaisDeviceFound(New DiscoverDeviceCancelEventArgs(device, requestPort)) = True Then
                        Return resp
                    End If
                End If
            End If
            ' Reached on a failed request, an unparsable answer, or a handler that did not accept
            ' the device; the answer is kept but the result is FAILED.
            Dim nResp As New DALDATOR.Core.Structures.PortResponse(resp.Answer, DALDATOR.Core.Enums.PortRequestResult.FAILED)
            Return nResp
        End Function
    End Class

    Public Class DaldatorDiscoverCom : Inherits DaldatorDiscoverPort
        Public Overrides Sub DiscoverPort(asyncProgress As DiscoverAsyncProgress, port As IPORT)
            ' The port's supported rates are tried in reverse of the order SupportedBaudrates
            ' returns them.
            Dim baudArray() As Integer = port.ToCOM.SupportedBaudrates.ToArray
            Array.Reverse(baudArray)
            discoverPort__openDiscClose(asyncProgress, port, baudArray)
        End Sub
    End Class

    Public Class DaldatorDiscoverTcp : Inherits DaldatorDiscoverPort
        Public Overrides Sub DiscoverPort(asyncProgress As DiscoverAsyncProgress, port As IPORT)
            ' On an adapter port, the $BR command is sent first with a 2000 ms timeout to classify
            ' the adapter. A "no" answer marks a 140-series device; otherwise IsCLAdapter is set
            ' to whether the answer parses as an integer. Any exception is swallowed, so discovery
            ' still runs.
            If port.IsTCP_DALDATOR Then
                Try
                    Dim brData As New BRDataEt
                    Dim resp As DALDATOR.Core.Structures.PortResponse = port.SendRequest(brData.CMD & ControlChars.Cr, ControlChars.Cr, 2000)
                    If resp.Result = PortRequestResult.SUCCESS Then
                        If resp.Answer_no Then
                            port.ToTCP_DALDATOR.Is140SeriesDevice = True
                        Else
                            Dim isClAdapter As Integer
                            port.ToTCP_DALDATOR.IsCLAdapter = Integer.TryParse(resp.Answer, isClAdapter)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            ' TCP discovery always uses the single rate 19200.
            discoverPort__openDiscClose(asyncProgress, port, {19200})
        End Sub
    End Class
End Namespace
