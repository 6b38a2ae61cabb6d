' Detects changes to a registry key tree by polling. Start takes a first text snapshot of the key,
' its values and all of its sub keys, and then starts a thread-pool timer. Each tick, poll builds
' a new snapshot and compares it with the previous one. _last is shared between Start and the
' timer callbacks. Both events are raised on timer threads, not on the thread that called Start.
Imports Microsoft.Win32

Namespace Classes

    ''' <summary>
    ''' Watches a registry key with its sub keys and values: between Start and Stop it compares the
    ''' key's content every PollInterval milliseconds and raises _RegChanged when it differs from the
    ''' previous look, or _Error when the key cannot be read.
    ''' </summary>
    Public Class RegistryMonitor

        Public Event _RegChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event _Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs)

        Private ReadOnly _hive As RegistryHive
        Private ReadOnly _subKey As String
        Private _timer As System.Threading.Timer
        ''' <summary>
        ''' Text of the previous snapshot. A difference from it is the only trigger for _RegChanged.
        ''' </summary>
        Private _last As String

        ''' <summary>
        ''' Read only when Start creates the timer, so a change takes effect only after Stop and
        ''' Start.
        ''' </summary>
        Public Property PollInterval As Integer = 1000

        Public Sub New(ByVal hive As RegistryHive, ByVal subKey As String)
            _hive = hive
            _subKey = subKey
        End Sub

        Public Sub Start()
            ' A second Start while running is ignored and keeps the existing baseline.
            If _timer IsNot Nothing Then Return
            ' The baseline is built on the caller's thread, so a read failure here throws to the
            ' caller instead of raising _Error.
            _last = snapshot()
            _timer = New System.Threading.Timer(AddressOf poll, Nothing, PollInterval, PollInterval)
        End Sub

        Public Sub [Stop]()
            If _timer Is Nothing Then Return
            _timer.Dispose()
            _timer = Nothing
        End Sub

        Public ReadOnly Property IsMonitoring As Boolean
            Get
                Return _timer IsNot Nothing
            End Get
        End Property

        Private Sub poll(ByVal state As Object)
            Dim current As String
            Try
                current = snapshot()
            Catch ex As Exception
                RaiseEvent _Error(Me, New System.IO.ErrorEventArgs(ex))
                Return
            End Try
            ' A failed read returns before this line, so _last keeps the last good snapshot and
            ' the next successful read is compared with it.
            If current = _last Then Return
            _last = current
            RaiseEvent _RegChanged(Me, System.EventArgs.Empty)
        End Sub

        Private Function snapshot() As String
            Dim sb As New System.Text.StringBuilder
            ' A missing sub key leaves the builder empty. A key that disappears therefore reads as
            ' "", which differs from its earlier text and raises _RegChanged.
            Using root As RegistryKey = RegistryKey.OpenBaseKey(_hive, RegistryView.Default)
                Using key As RegistryKey = root.OpenSubKey(_subKey)
                    If key IsNot Nothing Then append(sb, key)
                End Using
            End Using
            Return sb.ToString
        End Function

        Private Shared Sub append(ByVal sb As System.Text.StringBuilder, ByVal key As RegistryKey)
            sb.Append("[").Append(key.Name).Append("]")
            For Each name In key.GetValueNames
                Dim value As Object = key.GetValue(name)
                ' Multi-string values are joined with "|", so a change to any one element changes
                ' the snapshot.
                If TypeOf value Is String() Then value = String.Join("|", DirectCast(value, String()))
                sb.Append(name).Append("=").Append(Convert.ToString(value)).Append(";")
            Next
            ' Recurses depth first, so each sub key's text follows its parent's values in the
            ' snapshot.
            For Each name In key.GetSubKeyNames
                Using subKey As RegistryKey = key.OpenSubKey(name)
                    If subKey IsNot Nothing Then append(sb, subKey)
                End Using
            Next
        End Sub

    End Class

End Namespace
