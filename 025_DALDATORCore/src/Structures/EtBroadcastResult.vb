' Splits a device's broadcast reply into fixed-position text fields and records the network
' address it arrived on. Every field is read-only and is set once in the constructor. On failure,
' every text field holds "fault answer" and Portnumber holds 0.
Imports Microsoft.VisualBasic
Imports System
Imports System.Diagnostics

Namespace Structures

<DebuggerDisplay("{ToString}")> _
Public Structure EtBroadcastResult

    Public Overrides Function ToString() As String
        Return String.Format("@pc_{0} : device_{1}, port={2}", Me.IP_Network, Me.IP, Me.Portnumber)

    End Function

    ''' <summary>
    ''' Columns are 1-based through Mid. The spaces between fields are skipped, for example column
    ''' 18 between the MAC and the IP. Mid returns shorter or empty strings instead of throwing, so
    ''' a short reply still ends with Valid set.
    ''' </summary>
    Public Sub New(ByVal ipPC As String, ByVal answer As String)
        Me.IP_Network = ipPC
        Me.Answer = answer

        Try

            Me.MAC = Mid(answer, 1, 17)                    'MAC Adresse
            Me.IP = Trim(Mid(answer, 19, 15))              'IP Adresse
            ' Val reads the leading digits, for example "6600 " gives 6600; a non-numeric field
            ' gives 0.
            Me.Portnumber = CInt(Val(Mid(answer, 35, 5)))  'Port
            Me.SubnetMask = Mid(answer, 41, 15)            'SubnetMask
            Me.Gateway = Mid(answer, 57, 15)               'Gateway
            Me.Name = Mid(answer, 73, 16)                  'Name
            Me.Softwarestand = Mid(answer, 90, 14)         'Version
            Me.Seriennummer = Mid(answer, 105, 5)          'Seriennummer
            Me.Softwarestand_EthModul = Mid(answer, 111, 14)  'Version Ethernetmodul

            ' Valid holds the text "True" or "False", not a Boolean.
            Me.Valid = CStr(True)


        Catch ex As Exception
            Me.MAC = "fault answer"
            Me.IP = "fault answer"
            Me.Portnumber = 0
            Me.SubnetMask = "fault answer"
            Me.Gateway = "fault answer"
            Me.Name = "fault answer"
            Me.Softwarestand = "fault answer"
            Me.Seriennummer = "fault answer"
            Me.Softwarestand_EthModul = "fault answer"
            Me.Valid = CStr(False)

        End Try
    End Sub

    Public ReadOnly IP_Network As String

    Public ReadOnly Answer As String

    Public ReadOnly Valid As String
    Public ReadOnly MAC As String
    Public ReadOnly IP As String
    Public ReadOnly Portnumber As Integer
    Public ReadOnly SubnetMask As String
    Public ReadOnly Gateway As String
    Public ReadOnly Name As String
    Public ReadOnly Softwarestand As String
    Public ReadOnly Seriennummer As String
    Public ReadOnly Softwarestand_EthModul As String

End Structure
End Namespace
