' Finds devices on the network by UDP broadcast and turns each reply into an EtBroadcastResult.
' AvailableNetworks lists the local non-IPv6 addresses and then the global broadcast address. The
' parameterless Broadcast calls the per-network overload once for each of these addresses and
' joins the results in that order. The per-network overload first builds an x.y.z.255 target from
' the address. It sends that target's four bytes followed by an ASCII query to sendPort, then
' gathers replies on recvPort until a wait times out. No state is shared between calls; each call
' opens and closes its own UdpClient.
Imports Microsoft.VisualBasic
Imports System
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Imports System.Net
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Text


Namespace Classes
'Funktionen zum Suchen eines Pyrometers auf Empfang von Außen, sowie auf Netzwerkebene via Broadcast
Public Class EtSearch

    ''' <summary>
    ''' Results from all networks are joined as they are, so a device that answers on two networks
    ''' appears twice. expectedDeviceCount applies to each network separately, not to the total.
    ''' </summary>
    Public Shared Function Broadcast(Optional ByVal recvPort As Integer = 6600, _
                                     Optional ByVal sendPort As Integer = 6601, _
                                     Optional ByVal timeout As Integer = 1000, _
                                     Optional ByVal expectedDeviceCount As Integer = -1 _
                                     ) As EtBroadcastResult()

        Dim lst_results As New List(Of EtBroadcastResult)

        ' The calls run one after another, so each call can bind recvPort again after the previous
        ' call has closed it.
        For Each networkAddress As String In EtSearch.AvailableNetworks
            lst_results.AddRange(Broadcast(networkAddress, recvPort, sendPort, timeout, expectedDeviceCount))
        Next

        Return lst_results.ToArray()

    End Function

    ''' <summary>
    ''' Resolves the local host name on every access. IPv4 addresses are kept in the order DNS
    ''' returns them.
    ''' </summary>
    Public Shared ReadOnly Property AvailableNetworks() As String()
        Get
            Dim hostName As String
            Dim arrIP As System.Net.IPAddress()
            Dim lst_resultingNetworks As New List(Of String)
            Dim searchNetwork As String

            hostName = Dns.GetHostName()
            searchNetwork = Nothing
            arrIP = System.Net.Dns.GetHostEntry(hostName).AddressList()

            For Each ip As System.Net.IPAddress In arrIP
                If ip.AddressFamily <> Sockets.AddressFamily.InterNetworkV6 Then 'NOT IPv6
                    lst_resultingNetworks.Add(ip.ToString())
                End If
            Next

            ' Added last, so the list never comes back empty, even when the host has no IPv4
            ' address.
            lst_resultingNetworks.Add("255.255.255.255")

            Return lst_resultingNetworks.ToArray()

        End Get
    End Property

    Public Shared Function Broadcast(ByVal NetworkIP As String, _
                                 Optional ByVal recvPort As Integer = 6600, _
                                 Optional ByVal sendPort As Integer = 6601, _
                                 Optional ByVal timeout As Integer = 1000, _
                                 Optional ByVal expectedDeviceCount As Integer = -1 _
                                 ) As EtBroadcastResult()

        Dim lst_results As New List(Of EtBroadcastResult)
        ' Binding happens before the Try, so if recvPort is already in use the exception leaves
        ' without anything needing to be closed.
        Dim udpclient As New UdpClient(recvPort)

        Try
            ' Receive overwrites this endpoint with each sender's address, so port 8000 does not
            ' restrict which replies are accepted.
            Dim epRemote_receive As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 8000)
            Dim broadCastToIP As String = ipToBroadcast(NetworkIP)

            Dim lst_sender As New List(Of Byte)
            ' The packet starts with the four target bytes, for example 192,168,5,255, followed by
            ' the query text.
            lst_sender.AddRange(Parse_IpArray_FromIP(broadCastToIP))
            lst_sender.AddRange(System.Text.Encoding.ASCII.GetBytes("DALDATOR_Pyro?"))

            Dim sendBytes() As Byte = lst_sender.ToArray()
            ' The Broadcast socket option must be set before sending to a broadcast address.
            udpclient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, True)
            udpclient.Send(sendBytes, sendBytes.Length, broadCastToIP, sendPort)
            ' The timeout applies to each Receive call separately. Collection therefore continues
            ' as long as every reply arrives within timeout of the one before it.
            udpclient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, timeout)

            Try
                ' Without an expected count, the loop only ends when Receive throws on timeout.
                ' The empty Catch swallows that exception and keeps the replies gathered so far.
                Do
                    lst_results.Add(New EtBroadcastResult(NetworkIP, System.Text.Encoding.ASCII.GetString(udpclient.Receive(epRemote_receive))))
                    ' A value of zero or less means: collect until timeout.
                    If (expectedDeviceCount > 0) AndAlso (lst_results.Count = expectedDeviceCount) Then
                        Exit Do
                    End If

                Loop

            Catch ex As Exception

            End Try

        Finally
            ' Closing always frees recvPort, even on a send error, so the next network's call can
            ' bind it.
            udpclient.Close()

        End Try

        Return lst_results.ToArray()

    End Function

    ''' <summary>
    ''' Throws on Nothing or on anything that does not split into four parts. The parts are not
    ''' checked to be numbers.
    ''' </summary>
    Private Shared Function ipToBroadcast(ByVal ip As String) As String
        If (ip Is Nothing) Then
            Throw New ExNullParamException("IP")
        End If
        Dim arr As String() = ip.Split("."c)
        If (arr.Length <> 4) Then
            Throw New ExNullParamException("IP.Length")
        End If

        Return String.Format("{0}.{1}.{2}.{3}", arr(0), arr(1), arr(2), "255")
    End Function

    ''' <summary>
    ''' Returns four bytes. A part that does not parse or is above 255 stays 0, for example
    ''' "10.0.x.300" gives 10,0,0,0. Nothing, an empty string, or a wrong part count gives all
    ''' zeros.
    ''' </summary>
    Private Shared Function Parse_IpArray_FromIP(ByVal ip As String) As Byte()
        Dim ipBytes(3) As Byte
        ipBytes(0) = 0
        ipBytes(1) = 0
        ipBytes(2) = 0
        ipBytes(3) = 0

        If Not String.IsNullOrEmpty(ip) Then
            Dim arr_str_byte As String() = ip.Split("."c)
            If arr_str_byte.Length = 4 Then
                Dim newUintValue As UInteger
                For n As Integer = 0 To arr_str_byte.Length - 1
                    If UInteger.TryParse(arr_str_byte(n), newUintValue) Then
                        If newUintValue >= 0 AndAlso newUintValue <= 255 Then
                            ipBytes(n) = CByte(newUintValue)
                        End If
                    End If
                Next
            End If
        End If

        Return ipBytes
    End Function

End Class
End Namespace
