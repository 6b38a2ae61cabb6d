' A Windows form for manual operating of a controller object over a serial connection. The user
' picks address, baud rate and port, enters Kp, Ti and Ymax, connects, starts and stops operating,
' and sets the wanted temperature with buttons, while the actual temperature and the output Ycur
' are shown as a label and a bar. UI handlers only set request flags. A BackgroundWorker loop
' started on Load handles at most one request per 50 ms pass, in a fixed priority order, and
' marshals every UI change back with Invoke. Settings move in and out through LoadMySettings and
' SaveMySettings, which the host calls when the _LoadMySettingsRequired and
' _SaveMySettingsRequired events are raised.
Imports System.ComponentModel
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class pi6000ManualOperating

    Public Event _ManualOperatingStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _ManualOperatingStopped(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _Connected(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _Disconnected(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _LoadMySettingsRequired(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _SaveMySettingsRequired(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _Closed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _SetState(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _ActualTempAvailable(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Runs the polling loop for the form's whole life. The loop ends only through the close path
    ''' of the disconnect branch, after which RunWorkerCompleted raises _Closed.
    ''' </summary>
    Private WithEvents _bgw As New BackgroundWorker With {.WorkerSupportsCancellation = True}
    ''' <summary>
    ''' The bar chart for Ycur. The constructor places it inside _pictureBox_Ycur with an X range of
    ''' 0..1 and a Y range of 0..100.
    ''' </summary>
    Friend WithEvents _carSystem As New DaldatorCarSystemControl
    Private _pi6000 As New pi6000
    ''' <summary>
    ''' The raw texts of the connection combos and the PI text boxes, kept up to date by their
    ''' change handlers. They are parsed only on the worker. The address and baud strings still
    ''' carry their "Add=" and "Bd=" prefixes, so the prefixes are stripped before use.
    ''' </summary>
    Private _sAddress As String = ""
    Private _sBaudrate As String = "0"
    Private _sComPort As String = ""
    Private _sTi As String = "0"
    Private _sKp As String = "0"
    Private _sYmax As String = "0"
    Private _image_laserOn_16 As Bitmap = Global.DALDATOR.Core.My.Resources.laserOn_16
    Private _image_laserOff_16 As Bitmap = Global.DALDATOR.Core.My.Resources.laserOff_16
    Friend WithEvents _toolTip As ToolTip
    ''' <summary>
    ''' Request flags shared between the threads. UI handlers set them, and the worker clears each
    ''' one as it takes the matching branch. _bConnect also keeps the buttons disabled in
    ''' setstate__connected_disconnected_start_stop.
    ''' </summary>
    Private _bAimingLight, _bInitUiConnection, _bStart, _bConnect, _bDisconnect, _bStop As Boolean
    Private _bAcceptSettings As Boolean
    Private _bClose As Boolean
    ''' <summary>
    ''' The next due times for the state read and for the clock. Both start at DateTime.MinValue, so
    ''' the first pass does both at once.
    ''' </summary>
    Private _dSetStateTemp, _dNow As DateTime
    Private _pyrometerRange As Range
    Private _image_start As Bitmap = Global.DALDATOR.Core.My.Resources.play_x32
    Private _image_stop As Bitmap = Global.DALDATOR.Core.My.Resources.stop_x32
    ''' <summary>
    ''' Smooths the actual temperature before it is shown in setState__wanted_actual_ycur.
    ''' </summary>
    Private _avgBuilder As New AvgBuilder(AvgMode.FIFO, 500)

    ''' <summary>
    ''' The label texts are format templates that get their unit here. The constructor calls
    ''' initUiConnection before any settings are loaded, so the combos are filled but may have no
    ''' matching selection. Load repeats that call once the stored settings have arrived.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.Text = String.Format("{0}   {1}", Global.DALDATOR.Core.My.Application.Info.ProductName, Global.DALDATOR.Core.My.Application.Info.Version.ToString)
        Me._label_Kp.Text = String.Format(Me._label_Kp.Text, Me._pi6000.KpUnit)
        Me._label_Ti.Text = String.Format(Me._label_Ti.Text, Me._pi6000.TiUnit)
        Me._label_Ymax.Text = String.Format(Me._label_Ymax.Text, Me._pi6000.YmaxUnit)
        Me._button_refresh.Image = Global.DALDATOR.Core.My.Resources.refresh12x12
        Me._carSystem.SetRangeX(New Range(0, 1))
        Me._carSystem.SetRangeY(New Range(0, 100))
        Me._carSystem.Parent = Me._pictureBox_Ycur
        Me._carSystem.Dock = DockStyle.Fill
        Me.initUiConnection()
        Me.setstate__connected_disconnected_start_stop()
    End Sub
    ''' <summary>
    ''' The order matters. The settings event comes first, so a host that answers with
    ''' LoadMySettings fills the MySettings_* values before initUiConnection selects the matching
    ''' combo items. The worker starts last.
    ''' </summary>
    Private Sub pi6000ManualControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RaiseEvent _LoadMySettingsRequired(Me, System.EventArgs.Empty)
        Me.initUiConnection()
        Me._bgw.RunWorkerAsync()
    End Sub
    Private Sub _carSystem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _carSystem.Paint
        ' Fills from 0 up to the current Ycur across the whole X range, on the 0..100 Y scale.
        ' Ycur 40 fills up to the 40 mark.
        Me._carSystem.FillRectangle(Me._carSystem.RangeX, New RangeF(0, Me._pi6000.Ycur), Brushes.Green)
        e.Graphics.DrawRectangle(Pens.DarkGreen, New Rectangle(0, 0, Me._carSystem.Width - 1, Me._carSystem.Height - 1))
        Me._carSystem.DrawScalingY(Color.DarkGreen, Color.Transparent, Nothing, ScalingTickOption.MEDIUM, ContentAlignment.MiddleCenter)
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button30.Click, Button29.Click, Button28.Click, Button27.Click, Button26.Click, Button25.Click, Button24.Click, Button23.Click, Button22.Click, Button21.Click, Button20.Click, Button19.Click, Button18.Click, Button17.Click, Button16.Click, Button15.Click, Button14.Click, Button13.Click, Button12.Click, Button11.Click, Button10.Click, Button9.Click, Button8.Click, Button7.Click, Button6.Click, Button5.Click, Button4.Click, Button3.Click, Button2.Click, Button1.Click, Button31.Click, Button46.Click, Button45.Click, Button44.Click
        ' Absolute buttons: the caption is the target itself. A button reading 800 sets 800. The
        ' caption is parsed with the current culture.
        Me.handleUserWantedTemperature(Double.Parse(CType(sender, Control).Text))
    End Sub
    Private Sub Button32_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button34.Click, Button35.Click, Button36.Click, Button37.Click, Button38.Click, Button39.Click, Button40.Click, Button41.Click, Button43.Click, Button42.Click, Button32.Click, Button33.Click
        ' Relative buttons: both ',' and '.' are mapped to the culture's decimal separator, so
        ' "-0.5" parses on a comma culture too. The step is added to the current wanted value.
        ' With 800 wanted, "-10" gives 790, while "+0.5" gives 800.5, which CInt rounds to even,
        ' back to 800.
        Dim sep As String = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim text As String = CType(sender, Control).Text.Replace(",", sep).Replace(".", sep)
        Dim value As Double = Double.Parse(text)
        Me.handleUserWantedTemperature(Me._pi6000.TemperatureWanted + value)
    End Sub
    ''' <summary>
    ''' While running, the new value goes straight into the object, and the worker sends it together
    ''' with Kp, Ti and Ymax through WriteSettings. When not running, the value is only stored and
    ''' the labels are redrawn.
    ''' </summary>
    Private Sub handleUserWantedTemperature(ByVal value As Double)
        If Me._pi6000.Running Then
            Me._pi6000.TemperatureWanted = CInt(value)
            Me._bAcceptSettings = True
        Else
            Me.setWantedTemperature(value)
        End If
    End Sub
    Private Sub setWantedTemperature(ByVal value As Double)
        Me._pi6000.TemperatureWanted = CInt(value)
        Me.setState__wanted_actual_ycur()
    End Sub
    Private Sub _comboBox_add_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comboBox_add.SelectedIndexChanged
        ' Keeps the item text with its "Add=" prefix. The worker and SaveMySettings strip the
        ' prefix.
        Me._sAddress = CType(sender, ComboBox).SelectedItem.ToString
    End Sub
    Private Sub _comboBox_bd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comboBox_bd.SelectedIndexChanged
        Me._sBaudrate = CType(sender, ComboBox).SelectedItem.ToString
    End Sub
    Private Sub _comboBox_comport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comboBox_comport.SelectedIndexChanged
        Me._sComPort = CType(sender, ComboBox).SelectedItem.ToString
    End Sub
    Private Sub TextBox_kp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _textBox_Kp.TextChanged
        ' The PI texts are not checked here. A bad value shows up as a parse exception on the
        ' worker at start or accept, and ends as a message box.
        Me._sKp = CType(sender, Control).Text
    End Sub
    Private Sub TextBox_Tn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _textBox_Ti.TextChanged
        Me._sTi = CType(sender, Control).Text
    End Sub
    Private Sub TextBox_outMax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _textBox_Ymax.TextChanged
        Me._sYmax = CType(sender, Control).Text
    End Sub
    Private Sub _button_connection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_connection.Click
        ' Both controls stay disabled until the worker's pass ends in
        ' setstate__connected_disconnected_start_stop. The current connection state decides
        ' whether this click means connect or disconnect.
        Me._button_connection.Enabled = False
        Me._panel_connection.Enabled = False
        If Me._pi6000.Connected Then
            Me._bDisconnect = True
        Else
            Me._bConnect = True
        End If
    End Sub
    Private Sub Button_startStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_startStop.Click
        ' Re-enabled by the state refresh that runs in the worker's Finally.
        Me._button_startStop.Enabled = False
        If Me._pi6000.Running Then
            Me._bStop = True
        Else
            Me._bStart = True
        End If
    End Sub
    Private Sub _button_pilotLicht_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_pilotLicht.Click
        Me._button_pilotLicht.Enabled = False
        ' Toggled at once on the UI thread. The worker then writes the new value, and the state
        ' refresh re-enables the button and swaps its icon.
        Me._pi6000.PyroAimingLight = Not Me._pi6000.PyroAimingLight
        Me._bAimingLight = True
    End Sub
    Private Sub _button_refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_refresh.Click
        ' Goes through the disconnect branch, which calls Disconnect even when nothing is
        ' connected. It then rebuilds the combo lists on the UI thread, which also re-reads the
        ' serial port names.
        Me._bInitUiConnection = True
        Me._bDisconnect = True
    End Sub
    Private Sub _bgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _bgw.DoWork
        While (True)
            ' bSetRunning asks the Finally to refresh the connection, start and stop state.
            ' bSetState marks that the failing step was the periodic read, which forces a
            ' disconnect in the Catch.
            Dim bSetRunning As Boolean = False
            Dim bSetState As Boolean = False
            Try
                If Me._bStart Then
                    Me._bStart = False
                    bSetRunning = True
                    ' All three values are parsed before StartManualOperating. If any parse fails,
                    ' start is not called and neither event is raised, because the exception jumps
                    ' to the Catch.
                    Me._pi6000.Kp = CDbl(Me._sKp)
                    Me._pi6000.Ti = CInt(Me._sTi)
                    Me._pi6000.Ymax = CDbl(Me._sYmax)
                    Me._pi6000.StartManualOperating()
                    RaiseEvent _ManualOperatingStarted(Me, System.EventArgs.Empty)
                    RaiseEvent _SaveMySettingsRequired(Me, System.EventArgs.Empty)
                ElseIf Me._bStop Then
                    Me._bStop = False
                    bSetRunning = True
                    Me._pi6000.StopManualOperating()
                    RaiseEvent _ManualOperatingStopped(Me, System.EventArgs.Empty)
                    RaiseEvent _SaveMySettingsRequired(Me, System.EventArgs.Empty)
                ElseIf Me._bAcceptSettings Then
                    Me._bAcceptSettings = False
                    bSetRunning = True
                    Me._pi6000.Kp = CDbl(Me._sKp)
                    Me._pi6000.Ti = CInt(Me._sTi)
                    Me._pi6000.Ymax = CDbl(Me._sYmax)
                    Me._pi6000.WriteSettings()
                ElseIf Me._bConnect Then
                    Me._bConnect = False
                    bSetRunning = True
                    ' "Bd=9600" becomes the integer 9600, and "Add=0A" becomes the string "0A".
                    Me._pi6000.Connect(Me._sComPort, Integer.Parse(Me._sBaudrate.Replace("Bd=", "")), Me._sAddress.Replace("Add=", ""))
                    ' The object's Running state right after connecting chooses the event: the
                    ' current values are saved if it is running, and the stored settings are
                    ' requested if not.
                    If Me._pi6000.Running Then
                        RaiseEvent _SaveMySettingsRequired(Me, System.EventArgs.Empty)
                    Else
                        RaiseEvent _LoadMySettingsRequired(Me, System.EventArgs.Empty)
                    End If
                ElseIf Me._bAimingLight Then
                    Me._bAimingLight = False
                    bSetRunning = True
                    Me._pi6000.WritePyroParam_AimingLight()
                ElseIf Me._bDisconnect Then
                    Me._bDisconnect = False
                    bSetRunning = True
                    ' Saving comes before Disconnect, while the object still holds the running
                    ' values that SaveMySettings reads.
                    If Me._pi6000.Running Then
                        RaiseEvent _SaveMySettingsRequired(Me, System.EventArgs.Empty)
                    End If
                    Me._pi6000.Disconnect()
                    ' The close path. Clearing bSetRunning keeps the Finally from invoking onto
                    ' the form that is closing, and Exit While ends DoWork so that _Closed
                    ' follows.
                    If Me._bClose Then
                        Me._bClose = False
                        bSetRunning = False
                        Exit While
                    End If
                    If Me._bInitUiConnection Then
                        Me._bInitUiConnection = False
                        Me.Invoke(Sub() Me.initUiConnection())
                    End If
                ElseIf Me._pi6000.Running Then
                    ' Throttles reading to once per 100 ms. The pyrometer check runs first, so a
                    ' missing pyrometer throws before the state read and leads to a disconnect in
                    ' the Catch.
                    If DateTime.Now > Me._dSetStateTemp Then
                        Me._dSetStateTemp = DateTime.Now.AddMilliseconds(100)
                        bSetState = True
                        Me._pi6000.TryThrowPi6000NoPyroFoundException()
                        Me._pi6000.ReadCurStates()
                        Me.Invoke(Sub() Me.setState__wanted_actual_ycur())
                    End If
                End If
                ' The clock ticks every 500 ms whether or not a connection is open.
                If DateTime.Now > Me._dNow Then
                    Me._dNow = DateTime.Now.AddMilliseconds(500)
                    Me.Invoke(Sub() Me.setState__clock())
                End If
            Catch ex As Exception
                ' A wait exception only shows "WAIT..". Nothing is disconnected and no message is
                ' shown.
                If TypeOf ex Is pi6000WaitException Then
                    Me.Invoke(Sub() Me.setState__WAIT())
                Else
                    bSetRunning = True
                    ' A timeout is tested for a lost connection. If TryThrowPi6000LostException
                    ' throws, that exception replaces ex. Otherwise the timeout is reported as a
                    ' general error.
                    If TypeOf ex Is TimeoutException Then
                        Try
                            Me._pi6000.TryThrowPi6000LostException()
                        Catch exLost As Exception
                            ex = exLost
                        End Try
                    End If
                    ' Disconnects when the failure came from the periodic read or no pyrometer was
                    ' found. A timeout during ReadCurStates therefore ends the connection, and the
                    ' message follows.
                    If bSetState OrElse TypeOf ex Is pi6000NoPyroFoundException Then
                        Me._pi6000.Disconnect()
                        Me.Invoke(Sub() Me.setstate__connected_disconnected_start_stop())
                    End If
                    If TypeOf ex Is pi6000LostException Then
                        Me.Invoke(Sub() MsgBox(ex.Message, MsgBoxStyle.Exclamation))
                    ElseIf TypeOf ex Is pi6000NoPyroFoundException Then
                        Me.Invoke(Sub() MsgBox(ex.Message, MsgBoxStyle.Exclamation))
                    ElseIf TypeOf ex Is pi6000AnswerNoException Then
                        Dim message As String = Nothing
                        Dim unit As String = "  value must be between {0}{2} and max={1}{2}"
                        If Not Me._pi6000.YmaxRange.Contains(Me._pi6000.Ymax) Then
                            message &= String.Format("{0}- Ymax = {1}%", vbTab, Me._pi6000.Ymax) & vbCrLf
                            message &= String.Format("{0}{1}", vbTab, String.Format(unit, Me._pi6000.YmaxRange.Min, Me._pi6000.YmaxRange.Max, Me._pi6000.YmaxUnit)) & vbCrLf
                            message &= String.Format("{0}", vbTab) & vbCrLf
                        End If
                        If Not Me._pi6000.KpRange.Contains(Me._pi6000.Kp) Then
                            message &= String.Format("{0}- Kp = {1}%", vbTab, Me._pi6000.Kp) & vbCrLf
                            message &= String.Format("{0}{1}", vbTab, String.Format(unit, Me._pi6000.KpRange.Min, Me._pi6000.KpRange.Max, Me._pi6000.KpUnit)) & vbCrLf
                            message &= String.Format("{0}", vbTab) & vbCrLf
                        End If
                        If Not Me._pi6000.TiRange.Contains(Me._pi6000.Ti) Then
                            message &= String.Format("{0}- Ti = {1}ms", vbTab, Me._pi6000.Ti) & vbCrLf
                            message &= String.Format("{0}{1}", vbTab, String.Format(unit, Me._pi6000.TiRange.Min, Me._pi6000.TiRange.Max, Me._pi6000.TiUnit)) & vbCrLf
                            message &= String.Format("{0}", vbTab) & vbCrLf
                        End If
                        If Not Me._pi6000.PyroSubRange.Contains(Me._pi6000.TemperatureWanted) Then
                            message &= String.Format("{0}- Temp (wanted) = {1}°C", vbTab, Me._pi6000.TemperatureWanted, Me._pi6000.TemperatureUnit) & vbCrLf
                            message &= String.Format("{0}{1}", vbTab, String.Format(unit, Me._pi6000.PyroSubRange.Min, Me._pi6000.PyroSubRange.Max, Me._pi6000.TemperatureUnit)) & vbCrLf
                        End If
                        ' If every value is within range, message is still Nothing, and only the
                        ' exception text with a colon appears.
                        message = String.Format("{0}{1}", ex.Message & ":" & vbCrLf & vbCrLf, message)

                        Me.Invoke(Sub() Me.setstate__connected_disconnected_start_stop())
                        Me.Invoke(Sub() MsgBox(message, MsgBoxStyle.Information))
                        ' Invoke is synchronous, so the settings are read back only after the user
                        ' has closed the message box. A failed read-back is shown like a failed
                        ' command, and the loop goes on.
                        Try
                            Me._pi6000.ReadSettings()
                        Catch exRead As Exception
                            Me.Invoke(Sub() MsgBox(exRead.Message, MsgBoxStyle.Critical))
                        End Try
                    Else
                        Me.Invoke(Sub() MsgBox(ex.Message, MsgBoxStyle.Critical))
                    End If
                End If
            Finally
                ' Runs after any request branch and after any error other than a wait, so buttons
                ' disabled by a click are always re-enabled.
                If bSetRunning Then
                    Me.Invoke(Sub() Me.setstate__connected_disconnected_start_stop())
                End If
            End Try
            Threading.Thread.Sleep(50) '20Hz
        End While
    End Sub
    ''' <summary>
    ''' Raised once DoWork has left the loop through the close path.
    ''' </summary>
    Private Sub _bgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _bgw.RunWorkerCompleted
        RaiseEvent _Closed(Me, System.EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Copies the stored values into the MySettings_* properties and pushes the PI values onto the
    ''' object. The connection combos are not reselected here. initUiConnection picks the values up,
    ''' and the empty PI boxes are filled from them in setstate__connected_disconnected_start_stop.
    ''' </summary>
    Public Sub LoadMySettings(ByVal mySettings As Object, ByVal piAd As String, ByVal piBd As Integer, ByVal piPortName As String, ByVal Kp As Double, ByVal Ti As Integer, ByVal Ymax As Double)
        Me.MySettings_Kp = Kp
        Me.MySettings_Ti = Ti
        Me.MySettings_Ymax = Ymax
        Me.MySettings_piAd = piAd
        Me.MySettings_piBd = piBd
        Me.MySettings_piPortName = piPortName
        Me._pi6000.Kp = Me.MySettings_Kp
        Me._pi6000.Ti = Me.MySettings_Ti
        Me._pi6000.Ymax = Me.MySettings_Ymax
    End Sub
    ''' <summary>
    ''' With no settings object, it returns at once and leaves the ByRef arguments unchanged. The
    ''' connection values come from the combo texts with their prefixes stripped, and the PI values
    ''' come from the object, not from the text boxes. The initial baud text "0" gives 0. Save is
    ''' late bound on the Object.
    ''' </summary>
    Public Sub SaveMySettings(ByVal mySettings As Object, ByRef piAd As String, ByRef piBd As Integer, ByRef piPortName As String, ByRef Kp As Double, ByRef Ti As Integer, ByRef Ymax As Double)
        If mySettings Is Nothing Then
            Return
        End If
        Me.MySettings_piAd = Me._sAddress.Replace("Add=", "")
        Me.MySettings_piBd = Integer.Parse(Me._sBaudrate.Replace("Bd=", ""))
        Me.MySettings_piPortName = Me._sComPort
        Me.MySettings_Kp = Me._pi6000.Kp
        Me.MySettings_Ti = Me._pi6000.Ti
        Me.MySettings_Ymax = Me._pi6000.Ymax
        piAd = Me.MySettings_piAd
        piBd = Me.MySettings_piBd
        piPortName = Me.MySettings_piPortName
        Kp = Me.MySettings_Kp
        Ti = Me.MySettings_Ti
        Ymax = Me.MySettings_Ymax
        mySettings.Save()
    End Sub
    ''' <summary>
    ''' While connected, the close is only requested. It returns False so the caller can cancel
    ''' closing and wait for _Closed after the worker has disconnected. When not connected, the
    ''' settings are saved and True is returned.
    ''' </summary>
    Public Function ClosePi6000Operating() As Boolean
        If Me._pi6000.Connected Then
            Me._bClose = True
            Me._bDisconnect = True
            Return False
        Else
            RaiseEvent _SaveMySettingsRequired(Me, System.EventArgs.Empty)
            Return True
        End If
    End Function


    Private Sub initUiConnection()
        Me._comboBox_add.Items.Clear()
        Me._comboBox_add.DropDownStyle = ComboBoxStyle.DropDownList
        Dim i As Integer = 0
        ' Decimal addresses "Add=00" to "Add=99", followed by hex addresses "Add=C0" to "Add=FF":
        ' 164 items in all.
        While i < 100
            Me._comboBox_add.Items.Add(String.Format("Add={0}", i.ToString("00")))
            i += 1
        End While
        Dim hexValue As String
        Dim j As Integer = 192
        While j < 256
            hexValue = Hex(j)
            While hexValue.Length < 2
                hexValue = "0" & hexValue
            End While
            Me._comboBox_add.Items.Add(String.Format("Add={0}", hexValue))
            j += 1
        End While
        ' Selects the stored address. With no matching item, nothing is selected.
        Me._comboBox_add.SelectedItem = "Add=" & Me.MySettings_piAd

        Me._comboBox_bd.Items.Clear()
        Me._comboBox_bd.DropDownStyle = ComboBoxStyle.DropDownList
        ' The integer literals are converted to strings to build the list of 15 "Bd=" items.
        Dim strBd() As String = {1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200, 230400, 460800, 921600, 1000000, 1500000, 2250000, 4500000}
        For Each bd As String In strBd
            Me._comboBox_bd.Items.Add(String.Format("Bd={0}", bd))
        Next
        Me._comboBox_bd.SelectedItem = "Bd=" & Me.MySettings_piBd

        Me._comboBox_comport.Items.Clear()
        Me._comboBox_comport.DropDownStyle = ComboBoxStyle.DropDownList
        For Each comportName As String In Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames
            Me._comboBox_comport.Items.Add(String.Format("{0}", comportName))
        Next
        ' Selects the stored port. If it is missing and exactly one port exists, that port is
        ' chosen.
        Me._comboBox_comport.SelectedIndex = Me._comboBox_comport.Items.IndexOf(Me.MySettings_piPortName)
        If Me._comboBox_comport.SelectedIndex = -1 AndAlso Me._comboBox_comport.Items.Count = 1 Then
            Me._comboBox_comport.SelectedIndex = 0
        End If
    End Sub
    Private Sub setstate__connected_disconnected_start_stop()
        ' The connected branch shows the PI panel, locks the connection panel and locks the
        ' settings while running. Tooltips show each allowed range as "min..max [unit]", for
        ' example "0..100 [%]".
        If Me._pi6000.Connected Then
            Me._button_connection.Text = "Close"
            If Me._pi6000.Running Then
                Me._button_startStop.Text = ""
                Me._button_startStop.Image = Me._image_stop
            Else
                Me._button_startStop.Text = ""
                Me._button_startStop.Image = Me._image_start
            End If
            Me._panel_ui.Visible = True
            Me._panel_connection.Enabled = False
            Me._panel_settings.Enabled = Not Me._pi6000.Running
            ' Setting these texts fires the TextChanged handlers, so _sKp, _sTi and _sYmax follow.
            ' Only an empty box, as after connecting, takes the stored setting, so values typed
            ' while stopped survive a refresh. Clearing the boxes on disconnect leaves those
            ' strings empty.
            If Me._textBox_Kp.Text = "" Then Me._textBox_Kp.Text = Me.MySettings_Kp
            If Me._textBox_Ti.Text = "" Then Me._textBox_Ti.Text = Me.MySettings_Ti
            If Me._textBox_Ymax.Text = "" Then Me._textBox_Ymax.Text = Me.MySettings_Ymax
            Me._label_pi6000_vs.Text = "vs " & Me._pi6000.piVersion
            Me._label_pyroName.Text = Me._pi6000.PyroName
            Me._label_pi6000_vs.Visible = True
            Me._label_pyroName.Visible = True
            Dim tip As String = "{0}..{1} [{2}]"
            Basics.InitToolTip(Me._toolTip)
            Dim fix As String = String.Format(tip, Me._pi6000.KpRange.Min, Me._pi6000.KpRange.Max, Me._pi6000.KpUnit)
            Me._toolTip.SetToolTip(Me._textBox_Kp, fix)
            Me._toolTip.SetToolTip(Me._label_Kp, fix)
            fix = String.Format(tip, Me._pi6000.TiRange.Min, Me._pi6000.TiRange.Max, Me._pi6000.TiUnit)
            Me._toolTip.SetToolTip(Me._textBox_Ti, fix)
            Me._toolTip.SetToolTip(Me._label_Ti, fix)
            fix = String.Format(tip, Me._pi6000.YmaxRange.Min, Me._pi6000.YmaxRange.Max, Me._pi6000.YmaxUnit)
            Me._toolTip.SetToolTip(Me._textBox_Ymax, fix)
            Me._toolTip.SetToolTip(Me._label_Ymax, fix)
            fix = String.Format(tip, Me._pi6000.PyroSubRange.Min, Me._pi6000.PyroSubRange.Max, Me._pi6000.TemperatureUnit)
            Me._toolTip.SetToolTip(Me._label_actual, fix)
            Me._toolTip.SetToolTip(Me._label_wanted, fix)
            fix = String.Format(tip, Me._pi6000.PyroSubRange.Min, Me._pi6000.PyroSubRange.Max, Me._pi6000.TemperatureUnit)
            ' Each Panel1 control whose text parses as a number, such as the temperature buttons,
            ' gets the temperature range as its tooltip.
            For Each ctrl As Control In Me.Panel1.Controls
                If Double.TryParse(ctrl.Text, Nothing) Then
                    Me._toolTip.SetToolTip(ctrl, fix)
                End If
            Next
        Else
            Me._button_connection.Text = "Open"
            Me._button_startStop.Text = ""
            Me._panel_ui.Visible = False
            ' The connection panel stays locked while a connect request is pending.
            Me._panel_connection.Enabled = Not Me._bConnect
            Me._panel_settings.Enabled = False
            Me._textBox_Kp.Text = ""
            Me._textBox_Ymax.Text = ""
            Me._textBox_Ti.Text = ""
            Me._label_pi6000_vs.Text = "--"
            Me._label_pyroName.Text = "--"
            Me._label_pi6000_vs.Visible = False
            Me._label_pyroName.Visible = False
        End If
        Me._textBox_Kp.BackColor = Color.White
        Me._textBox_Ti.BackColor = Color.White
        Me._textBox_Ymax.BackColor = Color.White
        Me.setState__wanted_actual_ycur()
        ' Setting Enabled fires the EnabledChanged handler, which sets a cursor. The Hand cursor
        ' assigned just after it is the one that remains.
        Me._button_connection.Enabled = Not Me._bConnect
        Me._button_connection.Cursor = Cursors.Hand
        Me._button_startStop.Enabled = Not Me._bConnect
        Me._button_startStop.Cursor = Cursors.Hand

        Me._button_pilotLicht.Enabled = Not Me._bConnect
        If Me._pi6000.PyroAimingLight Then
            Me._button_pilotLicht.Image = Me._image_laserOn_16
        Else
            Me._button_pilotLicht.Image = Me._image_laserOff_16
        End If
    End Sub
    Private Sub setState__wanted_actual_ycur()
        If Me._pi6000.Connected Then
            ' The wanted value is shown to one decimal place. The actual value is averaged, then
            ' rounded to a whole number with banker's rounding, so 800.5 shows 800. It shows "--"
            ' unless the object is running and reports a positive temperature.
            Me._label_wanted.Text = Math.Round(CDec(Me._pi6000.TemperatureWanted), 1, MidpointRounding.ToEven) & Me._pi6000.TemperatureUnit
            If Me._pi6000.Running AndAlso Me._pi6000.TemperatureActual > 0 Then
                Me._label_actual.Text = Math.Round(Me._avgBuilder.GetAvg(Me._pi6000.TemperatureActual), 0, MidpointRounding.ToEven) & Me._pi6000.TemperatureUnit
            Else
                Me._label_actual.Text = "--"
            End If
        Else
            Me._label_wanted.Text = ""
            Me._label_actual.Text = ""
        End If
        ' Refresh repaints the chart at once, so the Paint handler draws the current Ycur.
        Me._carSystem.Refresh()
    End Sub
    Private Sub setState__clock()
        Me._label_date_now.Text = DateTime.Now.ToString
    End Sub
    Private Sub setState__WAIT()
        Me._label_actual.Text = "WAIT.."
    End Sub
    Private Sub _button_connection_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_connection.EnabledChanged, _button_startStop.EnabledChanged
        ' The whole form shows the wait cursor while a disabled connection or start/stop button
        ' waits for the worker. Re-enabling the button clears it.
        If CType(sender, Control).Enabled Then
            Me.UseWaitCursor = False
            CType(sender, Control).Cursor = Me._comboBox_add.Cursor
        Else
            CType(sender, Control).Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If
    End Sub

    ''' <summary>
    ''' The MySettings_* properties are plain stores for the values last loaded or saved. They
    ''' supply the default combo selections and the values for empty PI text boxes.
    ''' </summary>
    Public Property MySettings_Kp() As Double
        Get
            Return Me._mySettings_Kp
        End Get
        Set(ByVal value As Double)
            Me._mySettings_Kp = value
        End Set
    End Property
    Private _mySettings_Kp As Double
    Public Property MySettings_Ti() As Integer
        Get
            Return Me._mySettings_Ti
        End Get
        Set(ByVal value As Integer)
            Me._mySettings_Ti = value
        End Set
    End Property
    Private _mySettings_Ti As Integer
    Public Property MySettings_Ymax() As Double
        Get
            Return Me._mySettings_Ymax
        End Get
        Set(ByVal value As Double)
            Me._mySettings_Ymax = value
        End Set
    End Property
    Private _mySettings_Ymax As Double
    Public Property MySettings_piAd() As String
        Get
            Return Me._mySettings_piAd
        End Get
        Set(ByVal value As String)
            Me._mySettings_piAd = value
        End Set
    End Property
    Private _mySettings_piAd As String = ""
    Public Property MySettings_piBd() As Integer
        Get
            Return Me._mySettings_piBd
        End Get
        Set(ByVal value As Integer)
            Me._mySettings_piBd = value
        End Set
    End Property
    Private _mySettings_piBd As Integer
    Public Property MySettings_piPortName() As String
        Get
            Return Me._mySettings_piPortName
        End Get
        Set(ByVal value As String)
            Me._mySettings_piPortName = value
        End Set
    End Property
    Private _mySettings_piPortName As String = ""
    ''' <summary>
    ''' Exposes the same instance that the worker drives.
    ''' </summary>
    Public ReadOnly Property pi6000() As pi6000
        <DebuggerNonUserCode()> _
        Get
            Return Me._pi6000
        End Get
    End Property
    Private Sub _pictureBox_Ycur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pictureBox_Ycur.Click
    End Sub
End Class
End Namespace
