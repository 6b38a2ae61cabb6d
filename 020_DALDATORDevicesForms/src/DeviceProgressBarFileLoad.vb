Imports System.Windows.Forms

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Stellt eine ProgressBar für Fileoperationen der Klasse DeviceCollection dar.
''' </summary>
Public Class DeviceProgressBarFileLoad
    Inherits DeviceProgressBarText

    Private _running As Boolean

    Private _file As String
    Private _e As DALDATOR.Devices.FileLoadProgressedEventArgs

    Private _tooltip As ToolTip
    Private ReadOnly _thread As Threading.Thread = Threading.Thread.CurrentThread

    ''' <summary>
    ''' The DeviceCollection events are subscribed on the type, not an instance. They must be
    ''' removed in Dispose, or the handlers keep this control referenced.
    ''' </summary>
    Sub New()
        _tooltip = New ToolTip
        AddHandler DeviceCollection.FileLoadBegin, AddressOf Devices_FileLoadBegin
        AddHandler DeviceCollection.FileLoadCompleted, AddressOf Devices_FileLoadCompleted
        AddHandler DeviceCollection.FileLoadProgressed, AddressOf Devices_FileLoadProgressed

        UpdatePresentation()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        RemoveHandler DeviceCollection.FileLoadBegin, AddressOf Devices_FileLoadBegin
        RemoveHandler DeviceCollection.FileLoadCompleted, AddressOf Devices_FileLoadCompleted
        RemoveHandler DeviceCollection.FileLoadProgressed, AddressOf Devices_FileLoadProgressed

        If _tooltip Is Nothing = False Then
            _tooltip.Dispose()
            _tooltip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' May be raised off the UI thread. The tooltip is set through Invoke when the control has a
    ''' handle on another thread (Invoke needs one), else directly (a bar in a menu overflow never
    ''' shown has no handle).
    ''' </summary>
    Friend Sub Devices_FileLoadBegin(ByVal sender As Object, ByVal e As DALDATOR.Devices.FileLoadBeginEventArgs)
        _e = Nothing
        _running = True
        _file = e.FullFileName

        If IsHandleCreated AndAlso InvokeRequired Then Invoke(New Threading.ThreadStart(AddressOf SetToolTip)) Else SetToolTip()

        UpdatePresentation()
    End Sub

    Friend Sub SetToolTip()
        _tooltip.SetToolTip(Me, _file)
    End Sub

    Friend Sub Devices_FileLoadCompleted(ByVal sender As Object, ByVal e As DALDATOR.Devices.FileLoadCompletedEventArgs)
        ' The final progress values are applied while the bar is being hidden. Only then is the
        ' progress data dropped.
        _running = False
        UpdatePresentation()
        _e = Nothing
    End Sub

    Friend Sub Devices_FileLoadProgressed(ByVal sender As Object, ByVal e As DALDATOR.Devices.FileLoadProgressedEventArgs)
        _e = e
        UpdatePresentation()
    End Sub

    Friend Sub UpdatePresentation()
        ' Off its own thread a bar with no handle is left as it is: there is nothing to Invoke on,
        ' and the thread that owns the menu holding it lays it out meanwhile.
        If Not IsHandleCreated AndAlso Threading.Thread.CurrentThread IsNot _thread Then Return
        If InvokeRequired Then
            Invoke(New Threading.ThreadStart(AddressOf UpdatePresentation))
            Return
        End If

        If _e Is Nothing Then
            If Minimum = 0 Then Minimum = 1
            Value = Minimum
        Else
            ' ProgressBar throws if Value lies outside Minimum..Maximum. The event's value must
            ' lie within the range it reports.
            Maximum = _e.ProgressMaximum
            Minimum = _e.ProgressMinimum
            Value = _e.ProgressValue
        End If

        If Visible <> _running Then
            Visible = _running
        End If
    End Sub

    Protected Overrides Function ProgressText() As String
        ' Shows the position of Value within Minimum..Maximum as the percentage. For example,
        ' Value 50 with Minimum 0 and Maximum 200 reads "25%".
        Dim range As Integer = Maximum - Minimum
        Dim percent As Integer = 0
        If range > 0 Then percent = CInt((CLng(Value) - Minimum) * 100L \ range)
        Return String.Format("{0} {1}%", IO.Path.GetFileName(_file), percent)
    End Function

    Private Sub DeviceProgressBarFileLoad_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Setting Visible here raises VisibleChanged again. The static flag stops that recursion.
        ' Outside the designer, visibility always follows _running.
        Static locked As Boolean = False
        If locked = True Then Return
        locked = True

        If DesignModeEx Then
            Visible = True
        Else
            Visible = _running
        End If

        locked = False
    End Sub

End Class
End Namespace
