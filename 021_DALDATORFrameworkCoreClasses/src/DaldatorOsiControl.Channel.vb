' Manages the control's channels as a group. It builds the all-channels view, toggles and shifts
' point arrays on the unique channels, forwards display formats and graphics to the channels, and
' closes the control. Close calls releaseChannels, which moves to the UI thread if needed and
' raises _Closing so a handler can cancel. It then releases open data, disposes each channel,
' clears the collection and raises _Closed only when no channels remain. _isClosing stays True for
' the whole release, so IsClosing reports it to code that runs while channels are disposed.
Imports System.Windows.Forms
Namespace DALDATOR.Framework.Core.Classes
    Partial Public Class DaldatorOsiControl

        Private Sub ctrAllChannels()
            _OsiChannelAllCollection = New OsiChannelAllCollection(OsiChannels)
        End Sub

        Public ReadOnly Property AllOsiChannels() As Core.INTERFACEs.IOsiChannelCollection Implements Core.INTERFACEs.IOsiControl.AllOsiChannels
            <System.Diagnostics.DebuggerNonUserCode()> _
            Get
                Return _OsiChannelAllCollection
            End Get
        End Property

        ''' <summary>
        ''' Sets RemoveBlocked on every channel in the HasUnique selection, and UnBlockPointArrays
        ''' below clears it for the same set.
        ''' </summary>
        Public Overridable Sub BlockPointArrays()
            Dim channelItem As Core.INTERFACEs.IOsiChannel
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                channelItem.Points.RemoveBlocked = True
            Next
        End Sub
        Public Overridable Sub ShiftPointArrays()
            Dim channelItem As Core.INTERFACEs.IOsiChannel
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                ' Only concrete OsiChannel items are shifted; other IOsiChannel implementations in
                ' the set are skipped without notice.
                If TypeOf channelItem Is OsiChannel Then DirectCast(channelItem, OsiChannel).ShiftPointArray()
            Next
        End Sub

        Public Overridable Sub UnBlockPointArrays()
            Dim channelItem As Core.INTERFACEs.IOsiChannel
            For Each channelItem In OsiChannels(Enums.UniqueState.HasUnique)
                channelItem.Points.RemoveBlocked = False
            Next
        End Sub

        Public Sub ClearClipBoard()
            Dim channelItem As Core.INTERFACEs.IOsiChannel
            For Each channelItem In OsiChannels
                channelItem.ClearClipBoard()
            Next
        End Sub

        ''' <summary>
        ''' The function's return variable is set inside Try so the Finally can read it. On success
        ''' a Refresh happens here, on top of the one releaseChannels always does.
        ''' </summary>
        Public Overridable Function Close() As Boolean Implements Core.INTERFACEs.IOsiControl.Close
            Try
                Close = releaseChannels()
            Finally
                If Close Then Me.Refresh()
            End Try
        End Function
        Protected Overridable Sub releaseOsiChannel(ByVal channelItem As Core.INTERFACEs.IOsiChannel)
            If channelItem Is Nothing Then Exit Sub
            channelItem.Dispose()
        End Sub
        Private Function releaseChannels() As Boolean
            ' With no channels there is nothing to close, so it returns True without raising
            ' _Closing or _Closed.
            If OsiChannels.Count = 0 Then Return True

            Dim topLevelOwner As System.Windows.Forms.Control = Me.TopLevelControl
            ' Off the UI thread the work is marshalled with Invoke. An exception there goes to
            ' HandleException, and the result is judged only by whether any channels are left.
            If Me.InvokeRequired Then
                Try
                    Me.Invoke(New System.Threading.WaitCallback(AddressOf releaseChannels))
                Catch ex As System.Exception
                    HandleException(Me, ex)
                End Try
                Return OsiChannelCount = 0
            End If
            Try
                _isClosing = True
                Dim intOpenDataCounter As Integer
                Dim cancelArgs As New Core.EventArgs.OsiControlCancelEventArgs(Me)
                OnClosing(cancelArgs)
                ' A handler that sets Cancel stops the close before any data or channel is
                ' released, and the result is then False because channels remain.
                If cancelArgs.Cancel Then Return OsiChannelCount = 0

                Paused = False
                ReleaseOpenData()
' The count is taken again here, and the For Each starts over whenever disposing a channel changes
' OsiChannels. Example: with 3 channels, if disposing the first removes it, the count drops from 3
' to 2 and the loop restarts over the 2 that are left.
tryAgain:
                intOpenDataCounter = OsiChannels.Count
                For Each channelItem As OsiChannel In OsiChannels
                    releaseOsiChannel(channelItem)
                    If OsiChannels.Count <> intOpenDataCounter Then GoTo tryAgain
                Next
                OsiChannels.ClearItems()
                releaseChannels = OsiChannelCount = 0
            Finally
                ' Runs even after a cancel or an exception, so the flag is reset and the control
                ' is redrawn; _Closed fires only when the channel count really reached zero.
                _isClosing = False
                Refresh()
                If OsiChannelCount = 0 Then OnClosed(System.EventArgs.Empty)
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overridable Function OnClosing(ByVal e As Core.EventArgs.OsiControlCancelEventArgs) As Boolean
            RaiseEvent _Closing(Me, e)

            Return e.Cancel
        End Function
        Public Event _Closing As Core.INTERFACEs.IOsiControl._ClosingEventHandler Implements Core.INTERFACEs.IOsiControl._Closing

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overridable Sub OnClosed(ByVal e As System.EventArgs)
            RaiseEvent _Closed(Me, e)
        End Sub
        Public Event _Closed As Core.INTERFACEs.IOsiControl._ClosedEventHandler Implements Core.INTERFACEs.IOsiControl._Closed

        Public Overrides Function SetRangeXdisplayFormat(ByVal value As String) As Boolean Implements DALDATOR.Framework.Core.INTERFACEs.IZoomControl.SetRangeXdisplayFormat
            ' Channels get the format only after the base control accepts it; if the base rejects
            ' it, nothing is forwarded and False is returned.
            If MyBase.SetRangeXdisplayFormat(value) Then
                If Me.AllOsiChannels IsNot Nothing Then
                    Dim channelItem As Core.INTERFACEs.IOsiChannel
                    For Each channelItem In OsiChannels
                        channelItem.SetRangeXdisplayFormat(value)
                    Next
                End If
                Return True
            End If
            Return False
        End Function
        Public Overrides Function SetRangeYdisplayFormat(ByVal value As String) As Boolean Implements DALDATOR.Framework.Core.INTERFACEs.IZoomControl.SetRangeYdisplayFormat
            If MyBase.SetRangeYdisplayFormat(value) Then
                If Me.AllOsiChannels IsNot Nothing Then
                    Dim channelItem As Core.INTERFACEs.IOsiChannel
                    For Each channelItem In Me.AllOsiChannels
                        channelItem.SetRangeYdisplayFormat(value)
                    Next
                End If
                Return True
            End If
            Return False
        End Function
        Public Overridable Sub DrawChannels() Implements Core.INTERFACEs.IOsiControl.DrawChannels
            If Not Me.Enabled Then Exit Sub
            If Not Me.Visible Then Exit Sub

            Dim channelItem As Core.INTERFACEs.IOsiChannel
            ' Each channel is given the control's current Graphics g just before it draws, so it
            ' paints on the surface the control holds now.
            For Each channelItem In _osiChannelCollection
                channelItem.SetGraphics(g)
                channelItem.DrawChannel()
            Next
        End Sub

        Public Overridable Sub DrawTitles() Implements Core.INTERFACEs.IOsiControl.DrawTitles
            ' As in DrawChannels, nothing is drawn while the control is disabled or hidden; the X
            ' title is drawn before the Y title.
            If Not Me.Enabled Then Exit Sub
            If Not Me.Visible Then Exit Sub
            DrawTitleX()
            DrawTitleY()
        End Sub

    End Class
End Namespace
