Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Constants
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Exceptions
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.STRUCTUREs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl, IFotGraphControl, IOsiControl


    ''' <summary>
    ''' Beachte das die Reihenfolge der Leserichtung von DIA nach N und der Rahmen eine Kante hat 
    ''' Achtung: Die Reihenfolge von RangeYpixel and RangeYzoomPixel sind nicht wie das Object RangeF
    ''' </summary>
    Public Overridable Function SetRangeYzoomPixel(value As RangeF) As Boolean _
        Implements ICsharpOsiControl.SetRangeYzoomPixel

        ' A range with positive Diff is reversed, so SetRangeYzoom only ever receives a range
        ' whose Diff is zero or less. Such ranges pass through unchanged.
        If value.Diff > 0 Then
            value = value.Reverse
        End If

        Return CType(Me, IZoomControl).SetRangeYzoom(value)
    End Function


    ''' <summary>
    ''' Beachte das die Reihenfolge der Leserichtung von Links nach Rechts ist und es keinen Rahmen hat
    ''' </summary>
    Public Overridable Property RangeYpixel As RangeF Implements ICsharpOsiControl.RangeYpixel
        Get
            ' Reading returns the base RangeY as stored. Only the setter goes through the
            ' overridable SetRangeYpixel.
            Return MyBase.RangeY
        End Get
        Set(ByVal value As RangeF)
            SetRangeYpixel(value)
        End Set
    End Property

    ''' <summary>
    ''' Beachte das die Reihenfolge der Leserichtung von DIA nach N und der Rahmen eine Kante hat 
    ''' Achtung: Die Reihenfolge von RangeYpixel and RangeYzoomPixel sind nicht wie das Object RangeF
    ''' </summary>
    Public Overridable Property RangeYzoomPixel As RangeF Implements ICsharpOsiControl.RangeYzoomPixel
        Get
            ' The getter returns the stored zoom range, so after assigning an ascending range it
            ' reads back reversed.
            Return MyBase.RangeYzoom
        End Get
        Set(ByVal value As RangeF)
            SetRangeYzoomPixel(value)
        End Set
    End Property


    ''' <summary>
    ''' Must be paired with UnBlockPointArrays. SaveRamToFile and CopyHistory undo the block in a
    ''' Finally.
    ''' </summary>
    Public Overridable Sub BlockPointArrays() Implements IOsiControl.BlockPointArrays
        For Each osiChan As IOsiChannel In Me.OsiChannels
            osiChan.Points.RemoveBlocked = True
        Next
    End Sub

    Public Overridable Sub ShiftPointArrays() Implements IOsiControl.ShiftPointArrays
        ' Each channel is cast to the concrete OsiChannel, so a channel of another IOsiChannel
        ' type makes the loop throw InvalidCastException.
        For Each osiChan As OsiChannel In Me.OsiChannels()
            osiChan.ShiftPointArray()
        Next
    End Sub

    Public Overridable Sub UnBlockPointArrays() Implements IOsiControl.UnBlockPointArrays
        For Each osiChan As IOsiChannel In Me.OsiChannels
            osiChan.Points.RemoveBlocked = False
        Next
    End Sub

    Public Overridable Sub SaveRamToFileAsync(fullFilename As String) Implements IOsiControl.SaveRamToFileAsync
        ' Returns at once. The Boolean result is lost, and errors show up only as a message box
        ' raised from the worker thread.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf SaveRamToFileAsyncMethod, fullFilename)
    End Sub
    Private Sub SaveRamToFileAsyncMethod(fullFilename As String)
        ' Catching here matters because an unhandled exception on a thread pool thread ends the
        ' process.
        Try
            Me.SaveRamToFile(fullFilename)

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Overridable Function SaveRamToFile(fullFilename As String) As Boolean Implements IOsiControl.SaveRamToFile

        ' Saving needs an open control. A closed one throws ExOsiClosedException before any state
        ' is changed.
        If Not Me.IsOpen Then
            Throw New ExOsiClosedException()
        End If

        ' The prior pause state is kept so Finally can restore it; a caller that was already
        ' paused stays paused.
        Dim resultStatePaused As Boolean = Me.Paused

        Dim sampleCount As Integer

        Try
            ' Pausing before blocking stops the live display while the arrays are read.
            Me.Paused = True

            ' PointArrays blockieren
            Me.BlockPointArrays()

            ' Data Logger erzeugen
            Using osiDataLogger As IPointStreamDataLogger = Me.CreateDataLogger
                ' Using accepts Nothing, so this check is what turns a missing logger into an
                ' error.
                If osiDataLogger Is Nothing Then
                    Throw New Exception("No data logger found.", New ExFileExtentionException())
                End If

                ' History Datei erzeugen
                Try
                    osiDataLogger.OpenStreamWriter(Me, fullFilename)
                Catch ex As Exception
                    ' Only the message of the original error is carried into the
                    ' ArgumentException.
                    Throw New ArgumentException("History saving can not be started. Reason:" & ex.Message)
                End Try

                ' RAM Größe des Systems
                Dim ramData As New OsiRamData(Me, CType(IIf(Me.OnlineData IsNot Nothing, OsiRamPointsRange.OnlineDataRam, OsiRamPointsRange.OfflineCurrentRam), OsiRamPointsRange), True)

                ' Fileheader abspeichern
                Dim refPointF As New OsiPointF
                ' The header carries the total sample count and the date span, so it is written
                ' before any sample.
                osiDataLogger.WriteStreamHeader(Me, Me.OpenData, ramData.RamSampleCount, ramData.RamStartDate, ramData.RamEndDate)

                Me.ProgressData?.SetMaximum(ramData.RamSampleCount)

                ' Both indices are inclusive and sampleCount starts at 1. Indices 40 to 44 write
                ' samples 1 to 5, matching a progress maximum of 5 when RamSampleCount is 5.
                For sampleIndex As Integer = ramData.RamFirstSampleIndex To ramData.RamLastSampleIndex
                    sampleCount += 1

                    Me.ProgressData?.SetValue(sampleCount)

                    For chanIndex As Integer = 0 To OsiChannelCount - 1
                        refPointF = OsiChannel(chanIndex).Points.Item(sampleIndex, False, 0)
                        ' Channel numbers in the file start at 1. X is stored relative to the
                        ' first sample and rounded by CInt: X 1500.4 with a first X of 1200 gives
                        ' 300.
                        osiDataLogger.WriteStreamSample(Me, chanIndex + 1, sampleCount, CInt(refPointF.X - ramData.RamFirstSample.X), refPointF.Y)
                    Next

                Next
            End Using
        Finally
            ' PointArrays wieder freigeben            
            Me.UnBlockPointArrays()
            ' Unblocking comes before restoring the pause state, and both run even when the logger
            ' throws.
            Me.Paused = resultStatePaused
        End Try

        ' Every failure throws, so True is the only result.
        Return True
    End Function


    Protected WithEvents _progressData As ProgressData

    Private Sub ctrProgressData()
        _progressData = New ProgressData
    End Sub
    Private Sub disposeProgressData()
        If _progressData IsNot Nothing Then
            _progressData.Dispose()
        End If
        _progressData = Nothing
    End Sub

    Public ReadOnly Property ProgressData As ProgressData Implements IOsiControl.ProgressData
        Get
            Return _progressData
        End Get
    End Property


#Region "Pause"

    Private Sub ctrPause()
        _pause = New Pause
        ' Pause object events are forwarded as events of this control, with the control as sender.
        AddHandler _pause._PauseBegin, AddressOf OnPauseBegin
        AddHandler DirectCast(_pause, IPause)._Paused, AddressOf OnPaused
        AddHandler _pause._PauseEnd, AddressOf OnPauseEnd
        AddHandler DirectCast(_pause, IPause)._PauseChanged, AddressOf OnPauseChanged
    End Sub

    Private Sub disposePause()
        If _pause IsNot Nothing Then
            ' The same handlers are removed before Dispose, so the pause object keeps no reference
            ' to this control.
            RemoveHandler _pause._PauseBegin, AddressOf OnPauseBegin
            RemoveHandler DirectCast(_pause, IPause)._Paused, AddressOf OnPaused
            RemoveHandler _pause._PauseEnd, AddressOf OnPauseEnd
            RemoveHandler DirectCast(_pause, IPause)._PauseChanged, AddressOf OnPauseChanged
            _pause.Dispose()
        End If
        _pause = Nothing
    End Sub

    Private Sub setStatePauseSample(nChannel As Integer, sampleDate As Date)
        ' Acts only once the channel number reaches OsiChannelCount, that is, after the last
        ' channel of a sample.
        If nChannel >= OsiChannelCount Then
            If _pause Is Nothing Then
                Throw New ExNullParamException("_pause")
            End If

            If PauseRequired Then
                For Each osiChan As IOsiChannel In Me.OsiChannels
                    ' Channels without a Pause flag get no sample. The others get the flag value
                    ' at sampleDate.
                    Dim flagData As OsiFlagData = osiChan.Flags.Flag(OsiSampleFlag.Pause.ToString())
                    If flagData IsNot Nothing Then
                        osiChan.SetSample(sampleDate, flagData.Value)
                    End If
                Next
            End If

            ' The pause state is updated whether or not a pause was required.
            SetStatePause()
        End If
    End Sub

    Public Overridable Sub SetStatePause() Implements IPause.SetStatePause
        If _pause Is Nothing Then
            Throw New ExNullParamException("_pause")
        End If
        _pause.SetStatePause()
    End Sub

    Public Overridable Sub SetPaused(value As Boolean) Implements IPause.SetPaused
        If _pause Is Nothing Then
            Throw New ExNullParamException("_pause")
        End If
        _pause.SetPaused(value)
    End Sub

    '******************************************************************
    ' Event IPause._PauseBegin
    '******************************************************************
    ''' <summary>
    ''' Raise wenn der Pause Modus begonnen hat
    ''' </summary>
    Protected Overridable Sub OnPauseBegin(sender As Object, e As System.ComponentModel.CancelEventArgs)
        RaiseEvent _PauseBegin(Me, e)
    End Sub
    ''' <summary>
    ''' Event wird ausgelöst BEVOR die PAUSE stattfindet
    ''' um z.b. die Graphen Kurs zu unterbrechen
    ''' sender => IPause
    ''' e.Cancel => bisherige Statuszustand
    ''' e.Cancel = true => Ende der laufende Aktion, Pause startet nicht
    ''' e.Cancel = false => die Daten werden Eingefroren und die letzte werden als StepMode ausgegeben
    ''' </summary>
    Public Event _PauseBegin As [IPause]._PauseBeginEventHandler Implements [IPause]._PauseBegin

    '******************************************************************
    ' Event IPause._paused
    '******************************************************************
    ''' <summary>
    ''' Raise wenn der Pause Modus wurde erreicht
    ''' </summary>
    Protected Overridable Sub OnPaused(sender As Object, e As System.EventArgs)
        RaiseEvent _paused(Me, e)
    End Sub
    ''' <summary>
    ''' Event wird ausgelöst NACHDEM die PAUSE feststeht, 
    ''' um z.b. das Kurs bild aktualisieren
    ''' sender => IPause
    ''' </summary>
    Public Event _paused As [IPause]._PausedEventHandler Implements [IPause]._paused

    '******************************************************************
    ' Event IPause._PauseEnd
    '******************************************************************
    ''' <summary>
    ''' Raise wenn der Pause Modus wurde dekativiert
    ''' </summary>
    Protected Overridable Sub OnPauseEnd(sender As Object, e As System.EventArgs)
        RaiseEvent _PauseEnd(Me, e)
    End Sub
    ''' <summary>
    ''' Event wird ausgelöst NACHDEM die PAUSE feststeht,
    ''' um z.b. das Kurs bild aktualisieren
    ''' sender => IPause
    ''' </summary>
    Public Event _PauseEnd As [IPause]._PauseEndEventHandler Implements [IPause]._PauseEnd

    '******************************************************************
    ' Event IPause._PauseChanged
    '******************************************************************
    ''' <summary>
    ''' Raise bei vielen Pause aktion
    ''' </summary>
    Protected Overridable Sub OnPauseChanged(sender As Object, e As System.EventArgs)

        ' The control is redrawn before the event, so handlers see the updated display.
        Refresh()

        RaiseEvent _PauseChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Pause Status wurde geändert 
    ''' sender => IPause
    ''' </summary>
    Public Event _PauseChanged As [IPause]._PauseChangedEventHandler Implements [IPause]._pauseChanged


    Public Overridable ReadOnly Property PauseRequired As Boolean Implements [IPause].PauseRequired
        Get
            ' Without a pause object this reports False instead of throwing.
            If _pause Is Nothing Then
                Return False
            End If
            Return _pause.PauseRequired
        End Get
    End Property


    Public Overridable Property Paused As Boolean Implements [IPause].Paused
        Get
            If _pause Is Nothing Then
                Return False
            End If
            Return _pause.Paused
        End Get
        Set(ByVal value As Boolean)
            ' Without a pause object the assignment is ignored, whereas SetPaused throws
            ' ExNullParamException.
            If _pause IsNot Nothing Then
                SetPaused(value)
            End If
        End Set
    End Property

#End Region ' "Pause"


#Region "SettingsChannel"

    Private _settingsChannel As OsiChannel

    Private Sub ctrSettingChannel()
        _settingsChannel = New OsiChannel
    End Sub

    Private Sub disposeSettingChannel()
        If _settingsChannel IsNot Nothing Then
            CType(_settingsChannel, IDisposable).Dispose()
        End If
        _settingsChannel = Nothing
    End Sub

#End Region ' "SettingsChannel"


    ''' <summary>
    ''' ist der TabPageState wird nur für TabPage aktualisiert, sonst für FormImpL
    ''' </summary>
    Public Overrides Sub SetStateTabpage()

        ' When called from another thread, the call is marshalled to the UI thread and Invoke
        ' waits for it. Errors there go to HandleException, and the caller sees none.
        If MyBase.InvokeRequired Then
            Try
                MyBase.Invoke(New Threading.ThreadStart(AddressOf SetStateTabpage))
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
            Exit Sub
        End If

        ' OpenData is read once, so the check and the use see the same object.
        Dim currentOpenData = Me.OpenData
        If currentOpenData IsNot Nothing Then
            SetStateTabpage(currentOpenData.TabpageSettings)

            currentOpenData = Nothing
        End If


    End Sub

    ''' <summary>
    ''' ist der TabPageState wird nur für TabPage aktualisiert, sonst für FormImpL
    ''' </summary>
    Public Overrides Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, Optional isTempo As Boolean = False)
        ' Without a tab page nothing is changed and the temporary flag is left untouched.
        If TabPage Is Nothing Then
            Exit Sub
        End If

        Try

            ' The flag is true only while this call runs. Finally clears it, even on the early
            ' exit below.
            _set_tabPageSetting_isTempo = isTempo

            If tabpageSettings Is Nothing Then
                ' Null settings reset the tab page: the close button is shown and the text,
                ' tooltip and image are cleared.
                TabPage.CloseBtnVisible = True
                TabPage.Text = String.Empty
                TabPage.ToolTipText = String.Empty
                TabPage.Image = Nothing
                Exit Sub
            End If

            With tabpageSettings
                ' Color.Empty keeps the current end color. All other fields are always
                ' overwritten.
                If .TextEndColor <> System.Drawing.Color.Empty Then
                    TabPage.TextEndColor = .TextEndColor
                End If
                TabPage.CloseBtnVisible = .CloseBtnVisible
                TabPage.Text = .Text
                TabPage.ToolTipText = .ToolTipText
                TabPage.Image = .Image
            End With

        Finally
            _set_tabPageSetting_isTempo = False
        End Try
    End Sub


End Class ' end of Class impacosiControl


End Namespace ' end of DALDATOR.Framework.Core.Classes
