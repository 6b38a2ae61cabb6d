' Runs a point-stream measurement through an injected device manager and shows it in an explorer
' with two viewers: an online viewer for live samples and an offline viewer for files. The buttons
' call start, stop and pause on DeviceManager.Measurement. The measurement's events can arrive on
' another thread, so they are first moved onto the InvokableForm's thread. Their handlers then
' build the online channels, keep axis ranges, offer to save and refresh the trend. Live data is
' written to OnlineDir\standard.dl.txt, and history copies it to OfflineDir\VIEW.dl.txt before
' loading the copy. setState runs after nearly every action: it recomputes which buttons are
' enabled and rewires the selection and discovery events.
Imports System.IO
Imports System.Threading
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Namespace Classes
''' <summary> A measurement control. </summary>
Public Class MeasurementControl

#Region "properties"

    ' --- directorys ----------------------

    Private _fileOpenSaveDir As String = CurDir()

    ''' <summary>
    ''' tells where Filedialogs should start
    ''' </summary>
    Public Property FileOpenSaveDir() As String
        Get
            Return Me._fileOpenSaveDir
        End Get
        Set(ByVal value As String)
            Me._fileOpenSaveDir = value
        End Set
    End Property

    ' ------------------------------------
    Private _onlineDir As String
    Private _offlineDir As String
    ''' <summary>
    ''' Path of the file shown in the offline viewer. OfflineFilename returns it, LoadFileAsync
    ''' reads it through that property, and setting OfflineDir resets it to OfflineStandardFilename.
    ''' </summary>
    Friend _ofline_file As String
    ''' <summary>
    ''' Holds entries 0 to 50 (51 slots), indexed by a parameter's position in SelectedParams. It
    ''' keeps the Y range each channel had when the last measurement stopped, so the next start can
    ''' reuse what the user adjusted.
    ''' </summary>
    Private _userRangeArrayF(50) As RangeF
    ''' <summary>
    ''' Holds the parameter's own range as seen at the last start, per position. A later start
    ''' compares against it to tell whether the parameter's range changed since the user range was
    ''' stored.
    ''' </summary>
    Private _sensorRangeArrayF(50) As RangeF

    ''' <summary>
    ''' Returns the array object itself, so writing into the returned array changes the stored
    ''' ranges directly.
    ''' </summary>
    Public Property UserRangeArrayF() As RangeF()
        Get
            Return Me._userRangeArrayF
        End Get
        Set(ByVal Value As RangeF())
            Me._userRangeArrayF = Value
        End Set
    End Property
    Public Property SensorRangeArrayF() As RangeF()
        Get
            Return Me._sensorRangeArrayF
        End Get
        Set(ByVal Value As RangeF())
            Me._sensorRangeArrayF = Value
        End Set
    End Property
#End Region

#Region "member variables"

    ''' <summary>
    ''' Explorer inside ExplorerEx1, assigned in the constructor. It is declared WithEvents so that
    ''' _ViewerLoadBegin reaches the handler below.
    ''' </summary>
    Friend WithEvents _explorer As DaldatorPointStreamTrendViewerExplorer
    ''' <summary>
    ''' Created lazily by tryAddOnline and created again once the previous instance is disposed.
    ''' </summary>
    Public WithEvents _online As DaldatorPointStreamTrendViewerOnline
    ''' <summary>
    ''' Created lazily by tryAddOfline under the same rule as the online viewer.
    ''' </summary>
    Public WithEvents _ofline As DaldatorPointStreamTrendViewerOffline
    Friend WithEvents _deviceManager As IDeviceManager

    ''' <summary>
    ''' Copied from DeviceManager.Measurement when DeviceManager is set. This WithEvents hookup is
    ''' what routes the measurement events to the handlers in this class.
    ''' </summary>
    Friend WithEvents _measurement As IPointStreamMeasurement
    ''' <summary>
    ''' Reassigned by setState and the DeviceManager setter. Setting it to Nothing detaches the
    ''' Completed handler.
    ''' </summary>
    Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress
    Friend WithEvents _selectedParams As ParamSelection

#End Region

#Region "NEW & DISPOSE ---------------------------"

    ''' <summary> new instance. </summary>
    Public Sub New()
        '/// This call is required by the designer.
        InitializeComponent()
        Me.Button_start.Image = Global.DALDATOR.Core.My.Resources.play_x32
        Me.Button_pause.Image = Global.DALDATOR.Core.My.Resources.pause_x32
        Me.Button_stop.Image = Global.DALDATOR.Core.My.Resources.stop_x32
        Me.Button_history.Image = Global.DALDATOR.Core.My.Resources.discover_x32
        Me.Button_open.Image = Global.DALDATOR.Core.My.Resources.open_32
        Me.ExplorerEx1.HideMenuItemComment()
        Me.ExplorerEx1.HideDataGridView()
        Me.ExplorerEx1.HideMenuStrip()
        ' Index 7 is removed first so that the lower indexes stay valid. Each later RemoveAt(1)
        ' then takes the item that has just shifted into slot 1, so items originally at 1 and 2
        ' go.
        Me.ExplorerEx1.ContextMenuStrip.Items.RemoveAt(7) ' "Show DataGridView"
        Me.ExplorerEx1.ContextMenuStrip.Items.RemoveAt(1) ' // remove separator
        Me.ExplorerEx1.ContextMenuStrip.Items.RemoveAt(1) '    // remove "&Add new Sensor Transfer Function"
        Me._explorer = ExplorerEx1.Explorer
        ' A wide drop-down keeps long legend texts, such as "device >> sensor >> param", readable.
        Me._explorer.OsiChannelSelector_Left.DropDownWidth = 3000
        Me._explorer.OsiChannelSelector_Right.DropDownWidth = 3000

        ' The OfflineDir setter also points _ofline_file at CurDir()\VIEW.dl.txt, so both
        ' directories start at the process's current directory.
        Me.OfflineDir = CurDir()
        Me.OnlineDir = CurDir()

        '/// Add any initialization after the InitializeComponent() call.
        Me.setState()
    End Sub

    ''' <summary>
    ''' Assigning Nothing to a WithEvents field removes its Handles subscriptions. After this, the
    ''' measurement and progress objects no longer call into the disposed control.
    ''' </summary>
    Private Sub MeasurementControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me._measurement = Nothing 'to keep Garbage Collection Alive
        Me._selectedParams = Nothing
        Me._discoverAsyncProgress = Nothing
    End Sub

#End Region
#Region "DRIVER"
    ''' <summary>
    ''' Creates the offline viewer only when OfflineOpened is False, meaning none exists or the old
    ''' one was disposed. It turns on point markers and a stepped X range, adds the viewer as an
    ''' "Offline" tab and selects it.
    ''' </summary>
    Private Sub tryAddOfline()
        If Not (OfflineOpened) Then
            _ofline = New DaldatorPointStreamTrendViewerOffline
            _ofline.SetPointMarked(True)
            _ofline.SetRangeXstepped(True)
            Me.ExplorerEx1.Explorer.AddViewer(_ofline, New OsiTabpageSettings("Offline", "Offline", False, Color.Transparent))
            Me.ExplorerEx1.Explorer.SelectViewer(_ofline)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as tryAddOfline, but the online viewer keeps its default marker and X settings.
    ''' </summary>
    Private Sub tryAddOnline()
        If Not (OnlineOpened) Then
            _online = New DaldatorPointStreamTrendViewerOnline
            Me.ExplorerEx1.Explorer.AddViewer(_online, New OsiTabpageSettings("Online", "Online", False, Color.Transparent))
            Me.ExplorerEx1.Explorer.SelectViewer(_online)
        End If
    End Sub
    ''' <summary>
    ''' Every viewer loaded into the explorer except the online one gets point markers on and a
    ''' stepped X range off. The online viewer is left as configured.
    ''' </summary>
    Private Sub _explorer__ViewerLoadBegin(ByVal sender As Object, ByVal e As PointStreamViewerOfflineCancelEventArgs) Handles _explorer._ViewerLoadBegin
        If e.Viewer Is _online Then
        Else
            e.Viewer.SetPointMarked(True)
            e.Viewer.SetRangeXstepped(False)
        End If
    End Sub
#Region "ParamSelection"

    ''' <summary>
    ''' Start requires at least one selected parameter, so each selection change re-evaluates the
    ''' buttons.
    ''' </summary>
    Private Sub _selectedParams_ParamSelected(ByVal sender As Object, ByVal e As ParamSelectEventArgs) Handles _selectedParams.ParamSelected
        Me.setState()
    End Sub

    Private Sub _selectedParams_ParamDeselected(ByVal sender As Object, ByVal e As ParamSelectEventArgs) Handles _selectedParams.ParamDeselected
        Me.setState()
    End Sub

#End Region

#Region "DiscoverAsyncProgress"

    ''' <summary>
    ''' When discovery ends, DiscoverAsyncProgress.Running is false, so setState can enable Start if
    ''' parameters are selected.
    ''' </summary>
    Private Sub _discoverAsyncProgress_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
        Me.setState()
    End Sub

#End Region
#Region "IPointStreamMeasurement"

    ''' <summary>
    ''' The forwarders run on whichever thread raised the event. Each handle__ method decides itself
    ''' whether to marshal to the UI thread.
    ''' </summary>
    Private Sub _measurement_MeasureAvailable(ByVal sender As Object, ByVal e As MeasureAvailableEventArgs) Handles _measurement.MeasureAvailable
        handle__measurement_MeasureAvailable(e)
    End Sub

    Private Sub _measurement_MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStarted
        handle__measurement_MeasurementStarted(e)
    End Sub

    Private Sub _measurement_MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStopped
        handle__measurement_MeasurementStopped(e)
    End Sub

    Private Sub _measurement_MeasurementPaused(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementPaused
        handle__measurement_MeasurementPaused(e)
    End Sub

    Private Sub _measurement_SampleCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.SampleCountChanged
        handle__measurement_SampleCountChanged(e)
    End Sub


    ''' <summary>
    ''' Port open and close are subscribed but intentionally produce no UI change.
    ''' </summary>
    Private Sub _measurement_PortClosed(ByVal sender As Object, ByVal e As PortEventArgs) Handles _measurement.PortClosed

    End Sub

    Private Sub _measurement_PortOpened(ByVal sender As Object, ByVal e As PortEventArgs) Handles _measurement.PortOpened

    End Sub


#End Region

#End Region

    ''' <summary>
    ''' One handler serves all five buttons, and Select Case True picks the branch by the sender's
    ''' reference. Exceptions, including a missing DeviceManager, are logged rather than rethrown.
    ''' setState runs in Finally, so the buttons reflect the resulting state even after a failure.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_start.Click, Button_stop.Click, Button_pause.Click, Button_history.Click, Button_open.Click
        Try
            Select Case True
                Case sender Is Me.Button_start
                    Me.DeviceManager.Measurement.MeasuringStart()
                Case sender Is Me.Button_stop
                    Me.DeviceManager.Measurement.MeasuringStop()
                Case sender Is Me.Button_pause
                    Me.DeviceManager.Measurement.MeasuringPause()
                Case sender Is Me.Button_history
                    ShowHisory()
                Case sender Is Me.Button_open
                    ShowOpenFileDialog()
            End Select
        Catch ex As Exception
            SdkLogger.LogError(ex)
        Finally
            Me.setState()
        End Try
    End Sub
#Region "FILE| open/ save "

    ''' <summary>
    ''' Copies the current online file to the standard view file and loads that copy. The offline
    ''' viewer therefore reads a snapshot, not the file still being written by the online viewer.
    ''' </summary>
    Public Sub ShowHisory()
        Me.SaveOnlineFileAs(Me.OfflineStandardFilename)
        Me.LoadOfflineFile(Me.OfflineStandardFilename)
    End Sub
    ''' <summary>
    ''' _ofline_file is set before LoadFileAsync because the load reads OfflineFilename. The folder
    ''' is remembered only for user-chosen files: loading C:\data\a.dl.txt sets FileOpenSaveDir to
    ''' C:\data, while loading VIEW.dl.txt leaves it unchanged.
    ''' </summary>
    Public Sub LoadOfflineFile(ByVal filename As String)
        Me.tryAddOfline()
        ' tryAddOfline selects the viewer only when it creates one, so this selects an existing
        ' viewer as well.
        Me._explorer.SelectViewer(Me._ofline)
        Me._ofline_file = filename
        If filename <> Me.OfflineStandardFilename Then
            Me.FileOpenSaveDir = System.IO.Path.GetDirectoryName(filename)
        End If
        Me._ofline.LoadFileAsync(Me.OfflineFilename)
    End Sub
    ''' <summary>   Saves the online file as. </summary>
    ''' <param name="trgfilename">  Filename of the file. </param>
    Public Sub SaveOnlineFileAs(ByVal trgfilename As String)
        ' File.Copy without an overwrite flag throws if the target exists, so any old target is
        ' deleted first.
        If IO.File.Exists(trgfilename) Then
            IO.File.Delete(trgfilename)
        End If
        If IO.File.Exists(Me.OnlineFilename) Then
            IO.File.Copy(Me.OnlineFilename, trgfilename)
        Else
            ' If no online file exists yet, an empty target file is created, so a following
            ' LoadOfflineFile still finds a file.
            Using file As New IO.StreamWriter(trgfilename)
            End Using
        End If

        If (trgfilename <> Me.OfflineStandardFilename) Then
            Me.FileOpenSaveDir = System.IO.Path.GetDirectoryName(trgfilename)
        End If
    End Sub
    Public Sub ShowOpenFileDialog()
        Using ofd As New OpenFileDialog
            ofd.InitialDirectory = Me.FileOpenSaveDir
            ofd.Multiselect = False
            ofd.Filter = "data logger text file (*.dl.txt)|*.dl.txt"
            If ofd.ShowDialog = DialogResult.OK Then
                Me.LoadOfflineFile(ofd.FileName)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Returns True only when the user confirmed and the online file was copied. The stop handler
    ''' uses False to mark the unsaved file with protection.
    ''' </summary>
    Public Function ShowSaveFileDialog() As Boolean
        Using sfd As New SaveFileDialog
            sfd.InitialDirectory = Me.FileOpenSaveDir
            sfd.Filter = "data logger text file (*.dl.txt)|*.dl.txt"
            ' The suggested name comes from Basics.GetFileNameAsDate. With AddExtension off, the
            ' name is used exactly as entered or suggested.
            sfd.FileName = Basics.GetFileNameAsDate()
            sfd.AddExtension = False
            If sfd.ShowDialog = DialogResult.OK Then
                Me.SaveOnlineFileAs(sfd.FileName)
                Return True
            Else
                Return False
            End If
        End Using
    End Function

#End Region
#Region "handle Events in UI Thread"

    ''' <summary>
    ''' Raised on the UI thread after the online viewer is set up. It is not raised if setup throws.
    ''' </summary>
    Public Event _MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' If all four checks pass and invoke is required, the method re-enters itself synchronously
    ''' through InvokableForm.Invoke with the same e. If any check fails, the setup runs on the
    ''' caller's thread.
    ''' </summary>
    Friend Sub handle__measurement_MeasurementStarted(ByVal e As System.EventArgs)
        If (Me.DeviceManager.Measurement IsNot Nothing) AndAlso _
                   (Me.DeviceManager.Measurement.DeviceManager IsNot Nothing) AndAlso _
                   (Me.DeviceManager.InvokableForm IsNot Nothing) AndAlso _
                   (Me.DeviceManager.InvokableForm.InvokeRequired) Then
            Me.DeviceManager.InvokableForm.Invoke(New WaitCallback(AddressOf handle__measurement_MeasurementStarted), New Object() {e})
        Else
            Dim userRangeF As RangeF
            Try

                Dim rangeArrayF As New List(Of RangeF)
                Dim legendArray As New List(Of String)
                Dim paramUnits As New List(Of String)
                Dim UniqeState As New List(Of UniqueState)

                Dim zeroLine As Boolean = False
                Dim OSD As Boolean = False

                Dim i, j As Integer
                j = 0

                ' j walks the positions in SelectedParams and indexes both range arrays. The lists
                ' built here line up channel by channel for the online viewer.
                For Each Parameter As ParamSelect In _
                              Me.DeviceManager.SelectedParams

                    'update these values, if they have changed
                    Parameter.Param.Sensornumber = Parameter.Sensornumber

                    ' The parameter's own range is the starting point. It may be replaced by the
                    ' zero-width default or by a remembered user range below.
                    userRangeF = Parameter.Param.ParamRangeF


                    ' A zero-width range would give the axis no extent. For example, a parameter
                    ' ranged 5..5 has Diff 0 and is shown as -10..10 instead.
                    If userRangeF.Diff = 0 Then
                        userRangeF = New RangeF(-10, 10)
                    End If

                    ' Ranges topping out at 255 or less go to the OSD group, and larger ones to
                    ' Systemwert. For example, 0..100 gives OSD and 0..1000 gives Systemwert.
                    If userRangeF.Max <= 255 Then
                        UniqeState.Add(UniqueState.OSD)
                    Else
                        UniqeState.Add(UniqueState.Systemwert)
                    End If

                    ' Example: the first start with 0..100 finds SensorRangeArrayF(0) different,
                    ' records 0..100 and displays 0..100. Stop then stores the channel's range,
                    ' say 0..50, into UserRangeArrayF(0). The next start finds 0..100 equal, so it
                    ' displays 0..50. A changed parameter range replaces the sensor entry and is
                    ' used as is.
                    If Me.SensorRangeArrayF(j) = userRangeF Then

                        ' Comparing with Nothing tests for the structure's default value, meaning
                        ' no user range has been stored yet at this position.
                        If (Me.UserRangeArrayF(j) = Nothing) Then
                            Me.UserRangeArrayF(j) = userRangeF
                        Else
                            userRangeF = Me.UserRangeArrayF(j)
                        End If
                    Else
                        Me.SensorRangeArrayF(j) = userRangeF
                    End If
                    j += 1
                    rangeArrayF.Add(userRangeF)

                    ' Sensor number 0 means the device itself. A positive number n takes the
                    ' sensor's name from entry n-1. Daldator devices use their device name, and
                    ' others use DisplayText. A negative number matches neither case and adds no
                    ' legend text.
                    If (Parameter.Param.Device.IsDaldatorDevice) Then
                        Select Case Parameter.Sensornumber
                            Case 0
                                legendArray.Add(String.Format("{0} >> {1}", Parameter.Param.Device.ToDaldatorDevice.DeviceName.DeviceName, Parameter.Param.ParamText))
                            Case Is > 0
                                legendArray.Add(String.Format("{0} >> {1} >> {2}", Parameter.Param.Device.ToDaldatorDevice.DeviceName.DeviceName, Parameter.Param.Device.ToDaldatorDevice.DeviceSensors.ParamValueToStringArray(Parameter.Sensornumber - 1), Parameter.Param.ParamText))
                        End Select
                    Else
                        Select Case Parameter.Sensornumber
                            Case 0
                                legendArray.Add(String.Format("{0} >> {1}", Parameter.Param.Device.DisplayText, Parameter.Param.ParamText))
                            Case Is > 0
                                legendArray.Add(String.Format("{0} >> {1} >> {2}", Parameter.Param.Device.DisplayText, Parameter.Param.Device.DeviceSensors.ParamValueToStringArray(Parameter.Sensornumber - 1), Parameter.Param.ParamText))
                        End Select
                    End If

                    paramUnits.Add(Parameter.Param.ParamUnit)
                Next

                ' The previous online data is discarded here. If the offline viewer has that same
                ' path loaded, it is closed first so the file is not held open during the delete.
                If (IO.File.Exists(Me.OnlineFilename)) Then ' Delete previous File (stream is already closed)
                    If (Me.OfflineFilename = Me.OnlineFilename) Then
                        _ofline.Close()
                    End If
                    IO.File.Delete(Me.OnlineFilename)
                End If
                Me.tryAddOnline()

                ' Protection on the offline file marks a previous measurement the user declined to
                ' save at stop. It is removed and the user is asked once more.
                If (FileEx.IsFileProtected(Me.OfflineFilename)) Then
                    FileEx.RemoveFileProtection(Me.OfflineFilename)
                    If (MessageBox.Show("Save previous measurement before starting a new measurement?", Global.DALDATOR.Core.My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes) Then
                        Me.ShowSaveFileDialog()
                    End If
                End If

                ' One channel per selected parameter, using the range, unit, legend and group
                ' lists built above in the same order. Samples are written to OnlineFilename.
                Me._online.Open(New OsiOnlineData( _
                                      Me.DeviceManager.SelectedParams.Count, _
                                       60000, _
                                       rangeArrayF.ToArray, _
                                       paramUnits.ToArray, _
                                      legendArray.ToArray, _
                                      Nothing, _
                                       UniqeState.ToArray, _
                                       0, _
                                      Me.OnlineFilename, _
                                      0, False, False, _
                                      New OsiTabpageSettings("Online", "Online", False, Color.Transparent), _
                                      Nothing, OsiHistoryStandardSource.NotSet, Nothing, 3, 3, _
                                      "{time}/{date}/{sw}", _
                                       1000))
                ' Live channels draw plain lines, unlike offline viewers, which mark every point.
                For Each channel As IOsiChannel In Me._online.OsiChannels
                    channel.SetPointMarked(False)
                Next

                'Autoscaling:
                Dim channelCount_Left As Integer = Me._online.OsiChannels(UniqueState.All).Count
                If (channelCount_Left = 1) Then Me._online.SelectChannel(Me._online.FirstChannel(UniqueState.All))
                If (channelCount_Left > 1) Then Me._online.SelectChannel(Me._online.SameScalingChannel_Right)

                Dim channelCount_Right As Integer = Me._online.OsiChannels(UniqueState.Custom).Count
                If (channelCount_Right = 1) Then Me._online.SelectChannel(Me._online.FirstChannel(UniqueState.Custom))
                If (channelCount_Right > 1) Then Me._online.SelectChannel(Me._online.SameScalingChannel_Left)

                Me._explorer.SelectViewer(Me._online)

                RaiseEvent _MeasurementStarted(Me, e)

            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                Me.setState()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Marshals exactly like the start handler. It then captures each channel's current RangeYbase,
    ''' in channel order, into UserRangeArrayF so the next start can restore it.
    ''' </summary>
    Friend Sub handle__measurement_MeasurementStopped(ByVal e As System.EventArgs)
        If (Me.DeviceManager.Measurement IsNot Nothing) AndAlso _
                   (Me.DeviceManager.Measurement.DeviceManager IsNot Nothing) AndAlso _
                   (Me.DeviceManager.InvokableForm IsNot Nothing) AndAlso _
                   (Me.DeviceManager.InvokableForm.InvokeRequired) Then
            Me.DeviceManager.InvokableForm.Invoke(New WaitCallback(AddressOf handle__measurement_MeasurementStopped), New Object() {e})
        Else
            Try
                Dim i As Integer = 0
                For Each channel As IOsiChannel In Me._online.OsiChannels
                    Me.UserRangeArrayF(i) = channel.RangeYbase
                    i += 1
                Next

                i = 0

                ' If the save dialog is cancelled, protection is put on the offline file. The next
                ' start detects it and asks again.
                If (Not Me.ShowSaveFileDialog) Then
                    FileEx.AddFileProtection(Me.OfflineFilename)
                End If
                ' The online viewer is closed only after the save dialog, so the copy is made from
                ' the file it wrote.
                Me._online.Close()

                RaiseEvent _MeasurementStopped(Me, e)

            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                Me.setState()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Pausing changes no data; only the button states follow.
    ''' </summary>
    Friend Sub handle__measurement_MeasurementPaused(ByVal e As System.EventArgs)
        If (Me.DeviceManager.Measurement IsNot Nothing) AndAlso _
           (Me.DeviceManager.Measurement.DeviceManager IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm.InvokeRequired) Then
            Me.DeviceManager.InvokableForm.Invoke(New WaitCallback(AddressOf handle__measurement_MeasurementPaused), New Object() {e})
        Else
            Try
                Me.setState()
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' No thread check is made here. Each value is stamped with the local time of arrival, written
    ''' to channel e.iChannel, and logged.
    ''' </summary>
    Friend Sub handle__measurement_MeasureAvailable(ByVal e As MeasureAvailableEventArgs)
        Me._online.SetSample(e.iChannel, DateTime.Now, e.MeasureValue)
        SdkLogger.Log(SdkLogTask.Misc, CStr(e.MeasureValue))
    End Sub


    ''' <summary>
    ''' Redraws on the UI thread. A failed redraw is logged and the measurement is stopped rather
    ''' than left running.
    ''' </summary>
    Friend Sub handle__measurement_SampleCountChanged(ByVal e As System.EventArgs)
        If (Me.DeviceManager.Measurement IsNot Nothing) AndAlso _
           (Me.DeviceManager.Measurement.DeviceManager IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm.InvokeRequired) Then
            Me.DeviceManager.InvokableForm.Invoke(New WaitCallback(AddressOf handle__measurement_SampleCountChanged), New Object() {e})
        Else
            Try
                Me._online.Refresh(100)
            Catch ex As Exception
                SdkLogger.LogError(New Exception("Measurement will be closed. Reason:" & vbNewLine & vbNewLine & ex.Message))
                Me.DeviceManager.Measurement.MeasuringStop()
            End Try
        End If
    End Sub

#End Region

#Region "IDeviceManager"

    ''' <summary> Sets the state. </summary>
    Friend Sub setState()
        ' Re-enters itself on the InvokableForm's thread when needed. The states are then checked
        ' in order: no manager, no measurement, no discovery progress, all present.
        If (Me.DeviceManager IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm IsNot Nothing) AndAlso _
           (Me.DeviceManager.InvokableForm.InvokeRequired) Then
            Me.DeviceManager.InvokableForm.Invoke(New ThreadStart(AddressOf setState))
        Else
            ' Negative padding moves the error icon into the control's own bounds.
            ErrorProvider1.SetIconPadding(Me, -20)
            If (Me.DeviceManager Is Nothing) Then
                Me.Button_start.Enabled = False
                Me.Button_stop.Enabled = False
                Me.Button_pause.Enabled = False
                Me.Button_open.Enabled = False
                Me.ExplorerEx1.Visible = True
                ' Clearing the WithEvents fields stops selection and discovery events until a
                ' complete device manager is available again.
                Me._selectedParams = Nothing
                Me._discoverAsyncProgress = Nothing
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
            ElseIf (Me.DeviceManager.Measurement Is Nothing) Then
                Me.Button_start.Enabled = False
                Me.Button_stop.Enabled = False
                Me.Button_pause.Enabled = False
                Me.Button_open.Enabled = False
                Me.ExplorerEx1.Visible = True
                Me._selectedParams = Nothing
                Me._discoverAsyncProgress = Nothing
                ErrorProvider1.SetError(Me, "<Measurement=null>")
            ElseIf (Me.DeviceManager.DiscoverAsyncProgress Is Nothing) Then
                Me.Button_start.Enabled = False
                Me.Button_stop.Enabled = False
                Me.Button_pause.Enabled = False
                ' Opening files needs only a measurement object, so Open stays available while
                ' discovery progress is missing.
                Me.Button_open.Enabled = True
                Me.ExplorerEx1.Visible = True
                Me._selectedParams = Nothing
                Me._discoverAsyncProgress = Nothing
                ErrorProvider1.SetError(Me, "<DeviceManager.DiscoverAsyncProgress=null>")
            Else
                Try
                    ErrorProvider1.Clear()
                Catch ex As Exception
                End Try
                ' Hooks the current selection and progress objects, so their events call setState
                ' again.
                Me._selectedParams = Me.DeviceManager.SelectedParams
                Me._discoverAsyncProgress = Me.DeviceManager.DiscoverAsyncProgress
                Me.ExplorerEx1.Visible = True
                Try
                    ' Reads as "discovery finished and at least one parameter selected". Otherwise
                    ' only Open is enabled.
                    If Not (Not (Me.DeviceManager.DiscoverAsyncProgress.Running) AndAlso Me.DeviceManager.SelectedParams.Count <> 0) Then
                        ' discovery is running or no parameter is selected
                        Me.Button_start.Enabled = False
                        Me.Button_stop.Enabled = False
                        Me.Button_pause.Enabled = False
                        Me.Button_open.Enabled = True
                    Else
                        ' Idle enables Start and Open. Running enables Stop and Pause. Running and
                        ' paused enables Start and Stop. Open is off whenever the measurement is
                        ' running or paused.
                        Me.Button_start.Enabled = Not (Me.DeviceManager.Measurement.MeasuringRunning AndAlso Not (Me.DeviceManager.Measurement.MeasuringPaused))
                        Me.Button_stop.Enabled = (Me.DeviceManager.Measurement.MeasuringRunning)
                        Me.Button_pause.Enabled = (Me.DeviceManager.Measurement.MeasuringRunning AndAlso Not (Me.DeviceManager.Measurement.MeasuringPaused))
                        Me.Button_open.Enabled = (Not (Me.DeviceManager.Measurement.MeasuringRunning) AndAlso Not (Me.DeviceManager.Measurement.MeasuringPaused))
                    End If
                Catch ex As Exception
                    SdkLogger.LogError(ex)
                End Try
            End If
        End If
    End Sub

    ''' <summary> background device manager. </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), _
     ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced), _
     ComponentModel.Browsable(False)> _
    Public Property DeviceManager() As IDeviceManager
        Get
            Return _deviceManager
        End Get
        Set(ByVal Value As IDeviceManager)

            ' Assigning the same instance again returns early and skips the rewiring and setState.
            If (_deviceManager Is Value) Then Exit Property
            _deviceManager = Value

            If (Me.DeviceManager Is Nothing) Then
                Me._measurement = Nothing
                Me._discoverAsyncProgress = Nothing
            Else
                ' Assigning the WithEvents fields detaches the handlers from the old manager's
                ' objects and attaches them to the new ones.
                Me._measurement = Me.DeviceManager.Measurement
                Me._discoverAsyncProgress = Me.DeviceManager.DiscoverAsyncProgress
            End If
            Me.setState()
        End Set
    End Property

#End Region

    Public Property OnlineDir() As String
        Get
            Return Me._onlineDir
        End Get
        Set(ByVal value As String)
            Me._onlineDir = value
        End Set
    End Property

    Public Property OfflineDir() As String
        Get
            Return Me._offlineDir
        End Get
        Set(ByVal value As String)
            Me._offlineDir = value
            ' Changing the directory drops any file chosen earlier, so OfflineFilename points at
            ' the new VIEW.dl.txt.
            Me._ofline_file = Me.OfflineStandardFilename
        End Set
    End Property

    ReadOnly Property OnlineFilename() As String
        Get
            ' Fixed name under OnlineDir. For example, OnlineDir "C:\m" gives
            ' "C:\m\standard.dl.txt".
            Return Me.OnlineDir & "\standard.dl.txt"
        End Get
    End Property

    ReadOnly Property OfflineFilename() As String
        Get
            Return _ofline_file
        End Get
    End Property
    ''' <summary>
    ''' Besides naming the history snapshot, this path is compared against to keep FileOpenSaveDir
    ''' from moving to OfflineDir.
    ''' </summary>
    ReadOnly Property OfflineStandardFilename$()
        Get
            Return Me.OfflineDir & "\VIEW.dl.txt"
        End Get
    End Property

    ''' <summary>
    ''' A disposed viewer counts as not opened, so tryAddOfline builds a new one.
    ''' </summary>
    ReadOnly Property OfflineOpened() As Boolean
        Get
            Return (_ofline IsNot Nothing) AndAlso Not (_ofline.IsDisposed)
        End Get
    End Property
    ReadOnly Property OnlineOpened() As Boolean
        Get
            Return (_online IsNot Nothing) AndAlso Not (_online.IsDisposed)
        End Get
    End Property


End Class
End Namespace
