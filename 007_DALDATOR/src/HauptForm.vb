''' <summary>
''' Main window that restores saved window bounds, user and sensor ranges, file folder and grid
''' visibility on load, then starts device discovery. On closing while discovery or measurement
''' runs, it stops both, cancels the close and sets Tag to "Close", so the stop/discover-completed
''' handler closes the window once the device control finishes. Ranges are stored as "min#max"
''' strings scaled by ten and divided by ten when read back. ShowBars is pushed to the live view at
''' each measurement start and read back at stop or discovery completion.
''' </summary>
Public Class HauptForm
    Inherits System.Windows.Forms.Form
#Region "private member"
    ''' <summary>
    ''' Shared by LoadFromSettings on load and SaveToSettings on close.
    ''' </summary>
    Friend _tool As Core.Classes.ToolFormRestoreData
    Private _infra600Dir As String

#End Region
#Region "property"
    Public Property Infra600Dir() As String
        Get
            Return _infra600Dir
        End Get
        Set(ByVal value As String)
            _infra600Dir = value
        End Set
    End Property
#End Region
    Private Sub Form_DeviceParamUPP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window state, ranges and folder saved on the last close come back first.
        _tool = New Core.Classes.ToolFormRestoreData(Me)
        ' Nothing is saved before the first close (size 0, 0), and an empty bounds is refused.
        If Not My.Settings.size.IsEmpty Then Core.Classes.FormEx.LoadFromSettings(Me._tool, My.Settings.loc, My.Settings.size, My.Settings.winState)
        If My.Settings.userRanges Is Nothing Then My.Settings.userRanges = New Specialized.StringCollection
        If My.Settings.sensorRanges Is Nothing Then My.Settings.sensorRanges = New Specialized.StringCollection
        For i As Integer = 0 To My.Settings.userRanges.Count - 1
            Dim minMax = My.Settings.userRanges(i).Split("#"c)
            ' Each entry must contain a "#", or minMax(1) is out of range. Example: "125#250"
            ' gives a range of 12.5 to 25, entry i going to index i.
            DeviceControl1.MeasurementControl1.UserRangeArrayF(i) = New Core.Structures.RangeF(CSng(Val(minMax(0)) / 10), CSng(Val(minMax(1)) / 10))
        Next
        For i As Integer = 0 To My.Settings.sensorRanges.Count - 1
            Dim minMax = My.Settings.sensorRanges(i).Split("#"c)
            DeviceControl1.MeasurementControl1.SensorRangeArrayF(i) = New Core.Structures.RangeF(CSng(Val(minMax(0)) / 10), CSng(Val(minMax(1)) / 10))
        Next
        ' The setting's default is the text "" (two quotes), no folder: the dialogs then keep theirs.
        If IO.Directory.Exists(My.Settings.fileSaveOpenDir) Then DeviceControl1.MeasurementControl1.FileOpenSaveDir = My.Settings.fileSaveOpenDir
        DeviceControl1.MeasurementControl1.ExplorerEx1.DataGridView.Visible = My.Settings.ShowGridView
        ' Runs only after all settings are applied; its completion is handled by
        ' DiscoverControl1__DiscoverCompleted.
        Me.DeviceControl1.Discover()
    End Sub

    Private Sub DeviceControl1__MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceControl1._MeasurementStarted
        ' The saved bar choice is applied anew at every measurement start.
        DeviceControl1.MeasurementControl1._online.ShowBars = My.Settings.ShowBars
        DeviceControl1.MeasurementControl1._online.PointMarked = True
        DeviceControl1.MeasurementControl1._online.SetShowCursors(True)

    End Sub

    Private Sub DiscoverControl1__DiscoverCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceControl1._MeasurementStopped, DeviceControl1._DiscoverCompleted
        ' "Close" is set only by a closing that had to be cancelled; clearing it first keeps later
        ' events from closing again.
        If Me.Tag = "Close" Then
            Me.Tag = Nothing
            Me.Close()
        End If
        ' The live view may not exist yet; when it does, its current bar choice becomes the saved
        ' default.
        If DeviceControl1.MeasurementControl1._online IsNot Nothing Then
            My.Settings.ShowBars = DeviceControl1.MeasurementControl1._online.ShowBars
        End If
    End Sub

    Private Sub Form_Discover_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing waits for the device control: e.Cancel keeps the window open until the stop or
        ' completed event calls Close again.
        If DeviceControl1.DiscoverRunning OrElse DeviceControl1.MeasuringRunning Then
            DeviceControl1.CancelDiscover()
            DeviceControl1.MeasuringStop()
            e.Cancel = True
            Me.Text = "Closing pending.."
            Me.Tag = "Close"
        End If
        My.Settings.ShowGridView = DeviceControl1.MeasurementControl1.ExplorerEx1.DataGridView.Visible
        ' Settings are written on every closing attempt, the cancelled one included, and again on
        ' the final close.
        Core.Classes.FormEx.SaveToSettings(Me._tool, My.Settings.loc, My.Settings.size, My.Settings.winState)
        ' Cleared first so the collection mirrors the current arrays instead of growing.
        My.Settings.userRanges.Clear()
        For Each range In DeviceControl1.MeasurementControl1.UserRangeArrayF
            ' Example: a range of 12.5 to 25 is stored as "125#250", the inverse of the division
            ' on load.
            My.Settings.userRanges.Add(((range.Min * 10).ToString) & "#" & ((range.Max * 10).ToString))
        Next
        My.Settings.sensorRanges.Clear()
        For Each range In DeviceControl1.MeasurementControl1.SensorRangeArrayF
            My.Settings.sensorRanges.Add(((range.Min * 10).ToString) & "#" & ((range.Max * 10).ToString))
        Next

        My.Settings.fileSaveOpenDir = DeviceControl1.MeasurementControl1.FileOpenSaveDir
        ' Without Save the changed values would last only for this run.
        My.Settings.Save()
    End Sub
End Class
