' Builds and refreshes a history view that snapshots the points of an online ImpacosiControl.
' Every CopyHistory overload ends in the three-parameter version. That version checks that the
' source can supply history, creates a target viewer if none is given and blocks point removal on
' the source while it snapshots the points into an OsiHistoryData. It then refreshes or reopens
' the target, hands it the point arrays and raises the copied event. RefreshHistory without
' arguments re-copies from the stored source control into this control.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Exceptions
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.STRUCTUREs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class ImpacosiControl


    ''' <summary>
    ''' Das History-Modus wird (im bedarfen neu erstellt) angezeigt
    ''' </summary>
    Friend Function RefreshHistory(historyData As OsiHistoryData) As IOsiControl
        ' A null snapshot throws the same closed exception as a closed control.
        If historyData Is Nothing Then Throw New ExOsiClosedException

        ' Refreshing in place needs this control to be open and already holding history data;
        ' otherwise the caller reopens it instead.
        If Not Me.IsOpen OrElse Me.HistoryData Is Nothing Then Throw New ExOsiClosedException


        Dim refStartDate As Date = historyData.HistoryRamStartDate
        Dim refTimeSpane As TimeSpan = historyData.HistoryRamEndDate - historyData.HistoryRamStartDate
        ' For example, a start of 10:00:00 and an end of 10:00:30 give 30000, so each channel's X
        ' range becomes 0..30000 ms; a span longer than Integer milliseconds makes CInt throw an
        ' OverflowException.
        Dim historyClipLenghtMSeconds As Integer = CInt(refTimeSpane.TotalMilliseconds)

        Me.SetRangeXstartDate(refStartDate)
        Me.SetRangeXtotalClip()

        For Each channel As IOsiChannel In Me.OsiChannels
            CType(channel, ICarSystem).SetRangeX(New RangeF(0, historyClipLenghtMSeconds))
        Next

        ' The data is swapped only when a new snapshot object arrives; the old offline data is
        ' kept so it can be released after the new data is set.
        If Not Object.ReferenceEquals(Me.HistoryData, historyData) Then
            Dim oldOfflineData As OsiOfflineData = _offlineData
            Me.SetOfflineData(historyData)
            deleteOpenData(oldOfflineData)
        End If

        Return Me

    End Function
    ''' <summary>
    ''' Re-copies from the online control that produced the current history, using this control as
    ''' the target.
    ''' </summary>
    Public Overridable Function RefreshHistory() As IOsiControl Implements IOsiControl.RefreshHistory
        If Me.HistoryData Is Nothing Then Throw New ExNullParamException("HistoryData")
        If Me.HistoryData.SourceOnlineControl Is Nothing Then Throw New ExNullParamException("HistoryData.SourceOnlineViewer")

        Return CopyHistory(Me.HistoryData.SourceOnlineControl, Me)

    End Function

    Public Overridable Function CopyHistory() As IOsiControl Implements IOsiControl.CopyHistory
        Return CopyHistory(Me, Nothing, Me.OnlineHistoryAutoSource)
    End Function
    Public Overridable Function CopyHistory(toHistoryControl As IOsiControl) As IOsiControl Implements IOsiControl.CopyHistory
        Return CopyHistory(Me, toHistoryControl, Me.OnlineHistoryAutoSource)
    End Function
    ''' <summary>
    ''' The history source is taken from the source control, not from this control.
    ''' </summary>
    Protected Overridable Function CopyHistory(sourceControl As IOsiControl, targetHistoryControl As IOsiControl) As IOsiControl Implements IOsiControl.CopyHistory
        Return CopyHistory(sourceControl, targetHistoryControl, sourceControl.OnlineHistoryAutoSource)
    End Function

    Public Overridable Function CopyHistory(historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory
        Return CopyHistory(Me, Nothing, historySource)
    End Function
    Public Overridable Function CopyHistory(toHistoryControl As IOsiControl, historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory
        Return CopyHistory(Me, toHistoryControl, historySource)
    End Function

    Protected Overridable Function CopyHistory(sourceControl As IOsiControl, targetHistoryControl As IOsiControl, historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory
        ' Only OsiHistorySource.Online is accepted; any other value throws an ArgumentException.
        Select Case historySource
            Case OsiHistorySource.Online
            Case Else
                Throw New ArgumentException(New ArgumentException().Message, "historySource")
        End Select

        ' Throws if the source is closed or has no online data.
        sourceControl.CheckHistorySupport()

        ' HistoryControl erstellen wenn nicht angegeben

        If targetHistoryControl Is Nothing Then
            targetHistoryControl = sourceControl.CreateHistoryViewer
        End If


        Try
            Dim targetHistoryData As OsiHistoryData

            Dim refEndDate As Date = Date.Now
            refEndDate.AddSeconds(5)

            ' While any source channel is removing points, the target is returned as it is, with
            ' no copy and no event; the Finally block below still runs.
            For Each channel As IOsiChannel In sourceControl.OsiChannels
                If channel.Points.Removing Then
                    Return targetHistoryControl
                End If
            Next

            ' Daten blokieren
            sourceControl.BlockPointArrays()

            ' HistoryData informationen festlegen
            targetHistoryData = New OsiHistoryData(sourceControl)

            ' Daten in History Control übergeben

            If targetHistoryControl.IsOpen AndAlso targetHistoryControl.HistoryData IsNot Nothing AndAlso
                Object.ReferenceEquals(targetHistoryControl.HistoryData.SourceOnlineControl, sourceControl) Then
                '--------------------------------------------------------------------------------------
                CType(targetHistoryControl, ImpacosiControl).RefreshHistory(targetHistoryData)
            Else
                ' A target that shows another source, or none, is closed and reopened with the new
                ' snapshot.
                targetHistoryControl.Close()
                targetHistoryControl.Open(targetHistoryData)
            End If


            ' Daten in History Control übernehmen
            If targetHistoryData.HistoryRamSampleCount > 0 Then
                ' Loops over the source's channel count, so the target needs at least as many
                ' channels; each old point array is disposed before the snapshot array at the same
                ' index replaces it.
                For i As Integer = 0 To sourceControl.OsiChannelCount - 1
                    targetHistoryControl.OsiChannel(i).Points.Dispose()
                    targetHistoryControl.OsiChannel(i).SetPoints(targetHistoryData.HistoryRamPointArrays(i))
                Next
            End If

            ' Set Refresh Control Same Scale
            With targetHistoryControl
                ' A counted X range is applied again between the force and de-force calls, and the
                ' Finally block makes sure DeForceNextSetXXX runs even if setting the range
                ' throws.
                If .RangeXcounted Then
                    Try
                        CType(targetHistoryControl, ICarSystemControl).ForceNextSetXXX()
                        .SetRangeXcounted(True)
                    Finally
                        CType(targetHistoryControl, ICarSystemControl).DeForceNextSetXXX()
                    End Try
                End If

            End With


        Finally

            ' Runs on every exit from the Try block, so removal on the source channels resumes
            ' even after an exception or the early return.
            sourceControl.UnBlockPointArrays()

        End Try


        ' CopyHistory Event aufrufen
        RaisHistoryCopied(sourceControl, targetHistoryControl)

        Return targetHistoryControl
    End Function

    ''' <summary>
    ''' Repeats the X-range setup of the internal RefreshHistory, but with no open check and no data
    ''' swap; a null argument fails on its first use.
    ''' </summary>
    Public Sub SetHistoryData(historyData As OsiHistoryData)
        Dim refStartDate As Date = historyData.HistoryRamStartDate
        Dim refTimeSpane As TimeSpan = historyData.HistoryRamEndDate - historyData.HistoryRamStartDate
        Dim historyClipLenghtMSeconds As Integer = CInt(refTimeSpane.TotalMilliseconds)

        SetRangeXstartDate(refStartDate)
        SetRangeXtotalClip()

        For Each channel As IOsiChannel In OsiChannels
            CType(channel, ICarSystem).SetRangeX(New RangeF(0, historyClipLenghtMSeconds))
        Next

    End Sub

    ''' <summary>
    ''' History needs an open control with online data; offline controls throw the not-supported
    ''' exception.
    ''' </summary>
    Protected Overridable Sub CheckHistorySupport() Implements IOsiControl.CheckHistorySupport
        If Not Me.IsOpen Then
            Throw New ExOsiClosedException()
        End If

        If Me.OnlineData Is Nothing Then
            Throw New ExOsiHistoryNotSupportedException()
        End If

    End Sub

End Class ' end of Class impacosiControl


End Namespace ' end of DALDATOR.Framework.Core.Classes
