' Shows one device parameter as a text read-out with a user-set hot and cold threshold, and
' colours the value by where the latest reading falls between them. Host and source-object events
' queue a read of the parameter. A PresentingData event stores its arguments in _eP and clamps the
' thresholds to the parameter's range, and ReadParameterCompleted stores the reading in _eR; both
' then call InvokeUpdatePresentationDAQ to repaint on the UI thread. OnPrint_DALDATOR lays out
' seven nested Label objects with ResizeDrawRects and fills them from _eP and _eR, showing "WAIT
' ..." until both are present and the reading's masked state matches the setting. ThresholdColor
' picks the colour with hysteresis and remembers it in _lastusedcolor, and DoubleTrackbar1's two
' selectors are given the resulting hot and cold states.
Namespace DALDATOR.Devices.Forms

<System.ComponentModel.ToolboxItem(True)>
Partial Public Class DeviceParameterDisplayWithThresholds
    Inherits DeviceParameterHost

    Private _a As Integer = 0
    ''' <summary>
    ''' Colour returned by the previous ThresholdColor call, which the hysteresis holds on to. Empty
    ''' means there is no colour to hold, so the next reading takes its plain hot, cold or good
    ''' colour.
    ''' </summary>
    Private _lastusedcolor As Color = Color.Empty
    ''' <summary>
    ''' Set when a present-parameter request is queued and cleared when PresentingData arrives, so
    ''' ReadParameterCompleted does not queue a second request while one is pending.
    ''' </summary>
    Private _padt_busy As Boolean
    ''' <summary>
    ''' Masked setting captured at the moment the present-parameter request was queued.
    ''' </summary>
    Private _masked As Boolean
    ''' <summary>
    ''' Set by the top-level form's Resize and ResizeBegin events and cleared by ResizeEnd.
    ''' </summary>
    Private _form_resizing As Boolean
    ''' <summary>
    ''' Working rectangle for ResizeDrawRects: it holds the padded area during layout and is
    ''' restored to the given rectangle at the end.
    ''' </summary>
    Private _displayrect As Rectangle
    ''' <summary>
    ''' All seven labels in drawing order. It is Nothing until ctrLabels runs, and painting does
    ''' nothing while it is Nothing.
    ''' </summary>
    Private _labels As Label()
    ''' <summary>
    ''' Layout: LT/LB are the left column's top and bottom, RT/RB the right column's, and vl is the
    ''' value spanning both columns below them. L_ has zero width, and R_ lies over PictureBox2.
    ''' </summary>
    Friend _label_LT, _label_LB, _label_RT, _label_RB, _label_L_, _label_R_, _label_vl As Label
    ''' <summary>
    ''' Arguments of the last PresentingData event. It is cleared whenever a new read is queued,
    ''' which makes painting show WAIT and ThresholdMaximum/ThresholdMinimum fall back to their
    ''' defaults until fresh data arrives.
    ''' </summary>
    Friend _eP As PresentingDataEventArgs
    ''' <summary>
    ''' Last read result whose masked flag matched the setting when it arrived; it supplies the
    ''' value text and the numeric reading.
    ''' </summary>
    Private _eR As ReadParameterCompletedEventArgs
    ''' <summary>
    ''' Backing field for ThresholdInitialized; the first PresentingData after it is False seeds the
    ''' thresholds.
    ''' </summary>
    Private _thresholdinitialized As Boolean
    Private _tooltip As ToolTip

#Region "constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(padt As ParameterData)
        MyBase.New(padt)
    End Sub

#End Region


#Region "ctr"
    ''' <summary>
    ''' Builds the control when the base asks for it; labels are created only after
    ''' InitializeComponent, because ctrLabels touches the designer's PictureBox2.
    ''' </summary>
    Protected Overrides Sub ctr()
        MyBase.ctr()
        ' The display reads and draws its parameter itself; it holds no child tool to contain.
        Presentation.IsContainerTool = False
        ' Starts unmasked. Readings are accepted and drawn only when their masked flag equals this
        ' setting.
        Settings.To().ToDeviceParameterSettings.Masked = False

        InitializeComponent()
        ' The tooltip text is filled in by _tool_PresentingData_handler each time data is
        ' presented.
        _tooltip = New ToolTip
        ' Double buffering keeps the frequent repaints driven by every reading from flickering.
        DoubleBuffered = True

        ForeColor = Color.White
        BackColor = Color.Black
        DoubleTrackbar1.BackColor = Color.Black

        TextAlign = TextAlign
        BorderStyle = BorderStyle.FixedSingle

        Font = New Font("Courier new", 14, FontStyle.Bold)


        ctrLabels()

        ' Goes through the Overloads Name property, which writes the base name only when it
        ' differs.
        Me.Name = ""

        ' Gives the trackbar a back-reference to this display.
        DoubleTrackbar1.Display = Me
    End Sub
#End Region
    ''' <summary>
    ''' The presentation is built on threshold settings for the presented parameter's Value
    ''' property, so the hot/cold values and hystereses are persisted with the other settings.
    ''' </summary>
    Protected Overrides Function CreatePresentation(pyObject As Py, presentedparameter As String) As DevicePresentation
        Return New DeviceParameterPresentation(Me, pyObject, New Settings.DeviceParameterThresholdSettings(presentedparameter, DALDATOR.API.Parameter.Parameter.ParameterProperty.Value, False, True, False))
    End Function

    Public Overloads Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            If MyBase.Name <> value Then
                MyBase.Name = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Labels draw with this font, and the auto-sized value label derives its family and style from
    ''' it.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            MyBase.Font = value
        End Set
    End Property

#Region "Event handlers DOUBLE TRACKBAR"
    ''' <summary>
    ''' enabled received when framework open process finished 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeviceParameterDisplayWithThresholds_QueueParameterTaskRequired(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.QueueParameterTaskRequired
        ' Marks the trackbar as changed for every event, including the ones filtered out below.
        DoubleTrackbar1.__somethingchanged = True

        Select Case e.EventName

            ' Stream save and load events only write both function selectors to the stream. They
            ' return without queuing a read.
            Case Enums.EventName.FileStreamSaving, Enums.EventName.LoadFromStreamCompleted

                DoubleTrackbar1.DeviceParameterFunctionSelectorHot.SaveToStream(e.e)
                DoubleTrackbar1.DeviceParameterFunctionSelectorCld.SaveToStream(e.e)
                Return

            ' Trackbar tool moves fall through to re-queue a read.
            Case Enums.EventName.UserTrackbarToolLeft, Enums.EventName.UserTrackbarToolRight

            Case Enums.EventName.UpdatePresentation

                Dim upea As UpdatePresentationEventArgs = e.e


                Select Case upea.Reason


                    Case UpdatePresentationReason.SettingChanged
                        ' Setting changes replayed while loading from file are ignored. Only the
                        ' font-percent and masked settings re-queue a read; all other settings
                        ' return.
                        If Presentation.LoadFromFileRunning Then Return

                        Select Case CType(upea.e, Settings.DevicePresentationSettingChangedEventArgs).SettingName

                            Case Forms.Settings.SettingName.FontHighPercent, Forms.Settings.SettingName.FontLowPercent, Forms.Settings.SettingName.ParamMasked
                            Case Else
                                Return
                        End Select

                    ' A change of presented object or parameter falls through to re-queue a read,
                    ' as does PresentedParameterChanged.
                    Case UpdatePresentationReason.PresentedObjectChanged

                    Case UpdatePresentationReason.PresentedParameterChanged

                    Case Else
                        Return

                End Select

            Case Else
                Return

        End Select

        Display__QueueParameterTaskRequired(e)


    End Sub

    ''' <summary>
    ''' Clears _eP so painting shows WAIT until fresh PresentingData arrives. It then repaints,
    ''' re-initializes the trackbar and queues a read of the presented property through the
    ''' presentation helper.
    ''' </summary>
    Friend Sub Display__QueueParameterTaskRequired(ByVal e As RaiseEventArgs)
        _eP = Nothing

        InvokeUpdatePresentationDAQ()
        DoubleTrackbar1.InvokeUpdatePresentationInitialize()

        Presentation.Helper_QueueReadParameterProperty(Me, e)


    End Sub

    Private Sub DeviceParameterDisplayWithThresholds_PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent

        ' Selector state is written for stream events before the filter below, whether or not the
        ' event concerns this parameter.
        If e.EventName = Enums.EventName.FileStreamSaving OrElse e.EventName = Enums.EventName.LoadFromStreamCompleted Then
            DoubleTrackbar1.DeviceParameterFunctionSelectorHot.SaveToStream(e.e)
            DoubleTrackbar1.DeviceParameterFunctionSelectorCld.SaveToStream(e.e)
        End If

        ' The rest reacts only to events for this display's source object and parameter under the
        ' current masked setting.
        If Presentation.Helper_eValidForMyPresentedSourceObject(e) AndAlso _
            Presentation.Helper_eValidForMyPresentedParameter(e, PresentedParameter, PresentedParameterProperty, Settings.To().ToDeviceParameterSettings.Masked) Then
            Select Case e.EventName
                Case Enums.EventName.FileStreamLoading, Enums.EventName.FileStreamSaving, Enums.EventName.LoadFromStreamCompleted, Enums.EventName.SaveToStreamCompleted, Enums.EventName.FileLoadBegin, Enums.EventName.FileLoadCompleted, Enums.EventName.FileSaveBegin

                Case Enums.EventName.FileSaveCompleted

                    Select Case CType(e.e, FileSaveCompletedEventArgs).Reason
                        Case FileSaveReason.CloseProject
                            ' Closing the project drops the presented object. DisposedOrDisposing
                            ' then returns True and InvokeUpdatePresentationDAQ stops redrawing.
                            PresentedObject = Nothing


                    End Select


                Case Enums.EventName.ReadParameterProperty, Enums.EventName.ReadParameterPropertyMasked, Enums.EventName.UserTrackbarToolLeft, Enums.EventName.UserTrackbarToolRight

                Case Enums.EventName.PresentingData

                    Display__PresentingData(e.e)

            End Select
        End If


    End Sub

    ''' <summary>
    ''' Accepts newly presented data. It keeps the thresholds inside the parameter's range with cold
    ''' at or below hot, then refreshes the display and points both selectors at the device
    ''' collection.
    ''' </summary>
    Friend Sub Display__PresentingData(ByVal e As DALDATOR.Devices.PresentingDataEventArgs)

        ' Clears the pending flag so the next ReadParameterCompleted may request data again if
        ' needed.
        _padt_busy = False

        _eP = e

        ' On first data, thresholds loaded from a file are kept and the loaded flag is cleared.
        ' Otherwise hot starts at the range maximum and cold at the minimum.
        If Not ThresholdInitialized Then
            ThresholdInitialized = True
            If Settings.To().ToDeviceParameterThresholdSettings.LoadedFromFile Then
                Settings.To().ToDeviceParameterThresholdSettings.LoadedFromFile = False
            Else
                ThresholdUserHotValue = ThresholdMaximum
                ThresholdUserCldValue = ThresholdMinimum
            End If

        End If


        ' An out-of-range hot value is reset to the maximum; with the default range -300..5000, a
        ' hot value of 6000 becomes 5000.
        If ThresholdUserHotValue > ThresholdMaximum OrElse ThresholdUserHotValue < ThresholdMinimum Then
            ThresholdUserHotValue = ThresholdMaximum
        End If


        If ThresholdUserCldValue < ThresholdMinimum OrElse ThresholdUserCldValue > ThresholdMaximum Then
            ThresholdUserCldValue = ThresholdMinimum
        End If

        ' Keeps cold at or below hot, e.g. cold 80 and hot 40 become hot 80 and cold 40, which the
        ' Case order in ThresholdColor relies on.
        If ThresholdUserCldValue > ThresholdUserHotValue Then
            Dim x As String = ThresholdUserHotValue : ThresholdUserHotValue = ThresholdUserCldValue : ThresholdUserCldValue = x
        End If


        ' Repaints and re-initializes the trackbar now that the range and thresholds are known.
        InvokeUpdatePresentationDAQ()
        DoubleTrackbar1.InvokeUpdatePresentationInitialize()
        DoubleTrackbar1.DeviceParameterFunctionSelectorHot.PresentedObject = Presentation.DeviceCollection
        DoubleTrackbar1.DeviceParameterFunctionSelectorCld.PresentedObject = Presentation.DeviceCollection

    End Sub

    ''' <summary>
    ''' Handles a finished read. If no presented data exists yet, it first obtains some, then keeps
    ''' the reading if its masked flag matches and repaints.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_ReadParameterCompleted(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.ReadParameterCompleted

        Dim sm As Boolean = Settings.Masked

        If Not _eP Is Nothing Then
            Dim pm As Boolean = _eP.parameterdata.Masked
            Dim mm As Boolean = _masked
        End If

        ' Only one request is made at a time: when no data has been presented and none is pending.
        If (_eP Is Nothing) AndAlso (Not _padt_busy) Then
            If Not (Presentation.PresentedSourceObject Is Nothing) Then
                ' A new present-parameter request is queued when there is no header or the header
                ' says one is required. Otherwise the header's cached PresentingDataEventArgs is
                ' applied at once.
                If (PresentedParameterHeader Is Nothing) OrElse (PresentedParameterHeader.ToParameterData.PresentParameterRequired) Then

                    _padt_busy = True
                    _masked = Settings.Masked
                    Presentation.PresentedSourceObject.QueuePresentParameter(PresentedParameter)
                Else
                    Display__PresentingData(PresentedParameterHeader.ToParameterData.PresentingDataEventArgs)
                End If
            End If

        End If

        ' A reading taken under the other masked state is dropped, so _eR always matched the
        ' setting when it was stored.
        If CType(e.e, ReadParameterCompletedEventArgs).ParameterReadValueMasked <> Settings.Masked Then Return

        _eR = CType(e.e, ReadParameterCompletedEventArgs)

        InvokeUpdatePresentationDAQ()

    End Sub
#End Region

#Region "FORM"
    ''' <summary>
    ''' Top-level form of this control, declared WithEvents so its resize events reach the handlers
    ''' below. It is reassigned on every ParentChanged.
    ''' </summary>
    Public WithEvents _form As System.Windows.Forms.Form

    Private Sub DeviceParameterDisplayWithThresholds_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
        _form = Nothing
    End Sub


    Private Sub DeviceParameterDisplayWithThresholds_ParentChanged(sender As Object, e As System.EventArgs) Handles MyBase.ParentChanged
        ' TopLevelControl is Nothing while the control is not on a form; no resize events are
        ' handled then.
        _form = TopLevelControl
    End Sub


    Private Sub _form_Resize(sender As Object, e As System.EventArgs) Handles _form.Resize
        _form_resizing = True
    End Sub
    Private Sub _form_ResizeBegin(sender As Object, e As System.EventArgs) Handles _form.ResizeBegin
        _form_resizing = True
    End Sub
    Private Sub _form_ResizeEnd(sender As Object, e As System.EventArgs) Handles _form.ResizeEnd
        _form_resizing = False
    End Sub
#End Region

#Region "drawing"
    ''' <summary>
    ''' Repaints and pushes threshold states, marshalled to the UI thread with a synchronous Invoke
    ''' when called from another thread.
    ''' </summary>
    Public Sub InvokeUpdatePresentationDAQ()

        If InvokeRequired Then
            Invoke(New Threading.ThreadStart(AddressOf InvokeUpdatePresentationDAQ))
            Return
        End If

        Try
            ' Does nothing once the presentation or its presented object is missing, disposing or
            ' disposed.
            If DisposedOrDisposing Then Return

            Invalidate()

            DoubleTrackbar1.UpdatePresentationDAQ()

            ' Each state getter evaluates ThresholdColor, which also records its result in
            ' _lastusedcolor, so these calls advance the hysteresis memory just as painting does.
            DoubleTrackbar1.DeviceParameterFunctionSelectorHot.WriteValue(ThresholdUserHotState)
            DoubleTrackbar1.DeviceParameterFunctionSelectorCld.WriteValue(ThresholdUserCldState)


        Catch ex As Exception
            ' Exceptions are handed to the presentation instead of propagating out of the
            ' UI-thread call.
            Presentation.HandleException(ex)
        End Try
    End Sub

    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Custom content is drawn over the base paint, using the whole client area.
        OnPrint_DALDATOR(e.Graphics, ClientRectangle)
    End Sub

    ''' <summary>
    ''' Lays out and draws the labels. It shows greyed WAIT text until valid presented data and a
    ''' matching reading exist, and otherwise shows the name, range, source and coloured value.
    ''' </summary>
    Protected Overridable Sub OnPrint_DALDATOR(g As Graphics, rect As Rectangle)

        Try
            ' The designer shows only the base control.
            If DesignMode Then Return

            If _labels Is Nothing Then Return
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            ResizeDrawRects(g, rect)

            ' Same guard as ThresholdColor: no presented data, no reading, a disposed source, no
            ' header, or a reading under the other masked state all show WAIT.
            If _eP Is Nothing OrElse _eR Is Nothing OrElse _eR.SourceObject.IsDisposed OrElse _
                PresentedParameterHeader Is Nothing OrElse _eR.ParameterReadValueMasked <> Settings.Masked Then
                For Each l As Label In _labels
                    l.ForeColor = Color.DarkGray
                    l.BackColor = Color.Empty
                    l.FrameColor = Color.Gray
                Next

                _label_vl.Text = "WAIT ... "
                _label_RT.Text = ""
                _label_RB.Text = ""
                _label_LT.Text = ""
                _label_LB.Text = ""
            Else

                ' When masked, every label takes the threshold colour, and only the value gets a
                ' background, from ThresholdBackColor. An Empty colour makes a label fall back to
                ' the control's ForeColor.
                If Settings.Masked Then
                    For Each l As Label In _labels
                        l.ForeColor = ThresholdColor
                        l.BackColor = Color.Empty
                        l.FrameColor = Color.Empty
                    Next
                    _label_vl.BackColor = ThresholdBackColor
                    _label_vl.ForeColor = ThresholdColor

                Else
                    For Each l As Label In _labels
                        l.ForeColor = Color.DarkGray
                        l.BackColor = Color.Empty
                        l.FrameColor = Color.Empty
                    Next
                    _label_vl.ForeColor = ThresholdColor
                End If

                ' Right column: the parameter's full name on top and its range text for the
                ' current masked state below.
                _label_RT.Text = PresentedParameterHeader.FullName
                _label_RB.Text = _eP.parameterdata.RangeText(Settings.Masked)
                ' Serial number suffix placed on a new line; a serial of -1 adds no suffix.
                Dim snt As String = vbCr & vbLf & " #SN{0}"
                ' For a sensor, the top-left label shows its device and the bottom-left the sensor
                ' itself. For a device, the top-left shows its name and the bottom-left only its
                ' serial.
                If _eP.ParameterData.SourceObject.IsSensor Then
                    Dim hdr As API.Discover.DiscoverModule.header = _eP.ParameterData.SourceObject.ToSensor.Device.Header
                    _label_LT.Text = hdr.Name
                    If hdr.Serialnumber <> -1 Then _label_LT.Text &= String.Format(snt, hdr.Serialnumber)

                    hdr = _eP.parameterdata.SourceObject.Header
                    _label_LB.Text = hdr.Name
                    If hdr.Serialnumber <> -1 Then _label_LB.Text &= String.Format(snt, hdr.Serialnumber)
                ElseIf _eP.parameterdata.SourceObject.IsDevice Then
                    Dim hdr As API.Discover.DiscoverModule.header = _eP.parameterdata.SourceObject.Header
                    _label_LT.Text = hdr.Name
                    _label_LB.Text = ""
                    If hdr.Serialnumber <> -1 Then _label_LB.Text &= String.Format(snt, hdr.Serialnumber)
                End If

                ' Sets the value text together with a maximum-width text, so the auto-sized value
                ' font is fitted to the widest possible reading and does not change size as the
                ' digits change.
                _label_vl.Text(_eR.ParameterReadValueTextMaximum) = _eR.ParameterReadValueText

            End If

            ' Labels are drawn in both the WAIT and data states.
            For Each l As Label In _labels
                l.Draw(g, Font)
            Next


        Catch ex As Exception

            Presentation.HandleException(ex)
            
        End Try

    End Sub

    ''' <summary>
    ''' Creates the seven labels. Only the value label sizes its font to its rectangle; the others
    ''' draw with the control's font.
    ''' </summary>
    Friend Sub ctrLabels()
        ' PictureBox2 gets zero width, so the R_ label built from its bounds also has zero width.
        Me.PictureBox2.Width = 0

        _label_LT = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_LB = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_RT = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_RB = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_L_ = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_R_ = New Label(Me, ContentAlignment.MiddleCenter, False)
        _label_vl = New Label(Me, ContentAlignment.MiddleRight, True)

        _labels = New Label() {_label_LT, _label_LB, _label_RT, _label_RB, _label_vl, _label_L_, _label_R_}

    End Sub

    ''' <summary>
    ''' Computes every label rectangle from the paint rectangle: two rows of two half-width labels
    ''' sized to two text lines, with the value label filling the height left below them.
    ''' </summary>
    Friend Sub ResizeDrawRects(g As Graphics, displayrect As Drawing.Rectangle)
        ' No layout is done when the rectangle equals the trackbar's bounds.
        If displayrect = DoubleTrackbar1.Bounds Then Return

        DoubleTrackbar1.__somethingchanged = True

        _displayrect = displayrect

        Dim lhsw As Integer = 0
        Dim sbOffset As Integer = -1


        If DoubleTrackbar1.Visible Then

            ' With lhsw 0 and sbOffset -1, both branches grow the area by one pixel at top and
            ' bottom. The half-pixel offset rounds to 0, so a 0,0,200,100 rectangle becomes
            ' 0,-1,200,102.
            _displayrect.Inflate(0 - lhsw, 0 - sbOffset)
            _displayrect.Offset((0 - lhsw) / 2, (0 - sbOffset) / 2)
        Else
            _displayrect.Inflate(0.0 - lhsw, 0 - sbOffset)
            _displayrect.Offset(0 - lhsw / 2, (0 - sbOffset) / 2)
        End If

        ' Measure each line to determine maximum font-size sub-rectangle height.
        Dim h As Single = g.MeasureString(" " & vbCrLf & " ", Font).Height
        ' Continuing that example with a measured two-line height of 44: LT is 0,-1,100,44, LB
        ' 0,43,100,44, RT 100,-1,100,44 and RB 100,43,100,44.
        _label_L_.Rect = New Rectangle(_displayrect.Left, _displayrect.Top, 0, _displayrect.Height)
        _label_R_.Rect = New Rectangle(PictureBox2.Left, _displayrect.Top, PictureBox2.Width, _displayrect.Height)

        _label_LT.Rect = New Rectangle(_label_L_.Rect.Right, _displayrect.Top, _displayrect.Width / 2, h)
        _label_LB.Rect = New Rectangle(_label_LT.Rect.Left, _label_LT.Rect.Bottom, _label_LT.Rect.Width, h)
        _label_RT.Rect = New Rectangle(_label_LT.Rect.Right, _label_LT.Rect.top, _label_LT.Rect.width, h)
        _label_RB.Rect = New Rectangle(_label_RT.Rect.Left, _label_RT.rect.bottom, _label_RT.Rect.width, h)

        ' The value label spans both columns below RB with the remaining height less one; in the
        ' example it is 0,87,200,13.
        _label_vl.Rect = New Rectangle(_label_LT.Rect.Left, _label_RB.Rect.Bottom, _label_LT.Rect.Width + _label_RT.Rect.Width, _displayrect.Height - _label_RT.Rect.Height - _label_RB.Rect.Height - 1)

        _displayrect = displayrect
    End Sub

#End Region

#Region "Rectangles and Property"

    ''' <summary>
    ''' Reads and writes the value label's alignment, returning TopLeft before the labels exist.
    ''' </summary>
    Public Overridable Property TextAlign As ContentAlignment
        Get
            If _label_vl Is Nothing Then
                Return ContentAlignment.TopLeft
            Else
                Return _label_vl.TextAlign
            End If
        End Get
        Set(value As ContentAlignment)
            If _label_vl IsNot Nothing Then
                _label_vl.TextAlign = value
            End If
        End Set
    End Property

    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
        End Set
    End Property

    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The settings hold whole numbers, so CInt rounds a hot value of 42.5 to 42 using banker's
    ''' rounding.
    ''' </summary>
    Public Overridable Property ThresholdUserHotValue As Single
        Get
            Return Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserHotValue
        End Get
        Set(value As Single)
            Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserHotValue = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as a whole number like the hot value.
    ''' </summary>
    Public Overridable Property ThresholdUserCldValue As Single
        Get
            Return Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserCldValue
        End Get
        Set(value As Single)
            Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserCldValue = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' The cold hysteresis band is cold ± hysteresis; with cold 20 and hysteresis 5 it runs 15..25.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserCldValMax As Single
        Get
            Return ThresholdUserCldValue + ThresholdUserCldHyst
        End Get
    End Property

    ''' <summary>
    ''' A 0..1 range counts as digital; ThresholdColor then ignores hysteresis and never holds the
    ''' previous colour.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdDigitalLowHigh As Boolean
        Get
            Return ThresholdMaximum = 1 AndAlso ThresholdMinimum = 0
        End Get
    End Property

    Public Overridable ReadOnly Property ThresholdUserCldValMin As Single
        Get
            Return ThresholdUserCldValue - ThresholdUserCldHyst
        End Get
    End Property

    ''' <summary>
    ''' The hot hysteresis band is hot ± hysteresis; with hot 80 and hysteresis 5 it runs 75..85.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserHotValMax As Single
        Get
            Return ThresholdUserHotValue + ThresholdUserHotHyst
        End Get
    End Property

    Public Overridable ReadOnly Property ThresholdUserHotColor As Color
        Get
            Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot
        End Get
    End Property

    Public Overridable ReadOnly Property ThresholdUserCldColor As Color
        Get
            Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld
        End Get
    End Property

    Public Overridable ReadOnly Property ThresholdUserHotValMin As Single
        Get
            Return ThresholdUserHotValue - ThresholdUserHotHyst
        End Get
    End Property

    ''' <summary>
    ''' Hysteresis values are also stored as whole numbers; zero switches off holding at that
    ''' threshold.
    ''' </summary>
    Public Overridable Property ThresholdUserHotHyst As Single
        Get
            Return Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserHotHyst
        End Get
        Set(value As Single)
            Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserHotHyst = CInt(value)
        End Set
    End Property

    Public Overridable Property ThresholdUserCldHyst As Single
        Get
            Return Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserCldHyst
        End Get
        Set(value As Single)
            Settings.To().ToDeviceParameterThresholdSettings.ThresholdUserCldHyst = CInt(value)
        End Set
    End Property

    Public Overridable Property ThresholdInitialized As Boolean
        Get
            Return _thresholdinitialized
        End Get
        Set(value As Boolean)
            _thresholdinitialized = value
        End Set
    End Property

    ''' <summary>
    ''' The parsed unmasked maximum of the presented parameter, or 5000 when there is no data or the
    ''' text does not parse.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdMaximum As Single
        Get
            Dim max As Single
            If _eP Is Nothing OrElse Not Single.TryParse(_eP.ParameterData.UnmaskedMaximum, max) Then
                max = 5000
            End If
            Return max
        End Get
    End Property

    ''' <summary>
    ''' The parsed unmasked minimum, or -300 when there is no data or the text does not parse.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdMinimum As Single
        Get
            Dim min As Single
            If _eP Is Nothing OrElse Not Single.TryParse(_eP.ParameterData.UnmaskedMinimum, min) Then
                min = -300
            End If
            Return min
        End Get
    End Property

    ''' <summary>
    ''' The last reading as a number, or 0 when there is none or it does not parse.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdReadValue As Single
        Get
            Dim readvalue As Single
            If _eR Is Nothing OrElse Not Single.TryParse(_eR.ParameterReadValue, readvalue) Then
                readvalue = 0
            End If
            Return readvalue
        End Get
    End Property

    ''' <summary>
    ''' Gives a background only to a masked reading whose header is the one currently selected in
    ''' the device collection.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdBackColor As Color
        Get
            If _eR IsNot Nothing AndAlso _eR.ParameterReadValueMasked AndAlso PresentedParameterHeader IsNot Nothing AndAlso Presentation.DeviceCollection IsNot Nothing AndAlso PresentedParameterHeader Is Presentation.DeviceCollection.SelectedParameterHeader Then
                Return PresentedParameterHeader.ForeLigthColor
            Else
                Return Color.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' True when the current threshold colour is the palette's cold colour. Evaluating it runs
    ''' ThresholdColor and so updates _lastusedcolor.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserCldState As Boolean
        Get
            Return ThresholdColor = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld
        End Get
    End Property

    Public Overridable ReadOnly Property ThresholdUserHotState As Boolean
        Get
            Return ThresholdColor = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot
        End Get
    End Property

    ''' <summary>
    ''' Chooses the value colour. It returns Empty without usable data, the header's fore colour for
    ''' masked readings, and the good colour for non-Value properties; otherwise it returns hot,
    ''' cold or good by threshold, with hysteresis. The Finally block records every result, Empty
    ''' included, in _lastusedcolor.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdColor As Color
        Get
            Dim clr As Color = Nothing
            Try
                ' Same guard as OnPrint_DALDATOR. No data, a disposed source, no header, or a
                ' reading whose masked state differs from the setting all give Empty.
                If _eP Is Nothing OrElse _eR Is Nothing OrElse _eR.SourceObject.IsDisposed OrElse PresentedParameterHeader Is Nothing OrElse _eR.ParameterReadValueMasked <> Settings.Masked Then
                    clr = Color.Empty
                    Exit Try
                End If

                ' A parameter that is not measurable gets no colour.
                If Not _eR.ParameterData.Measurable Then
                    clr = Color.Empty
                    Exit Try
                End If

                If _eR.ParameterReadValueMasked Then
                    If PresentedParameterHeader Is Nothing Then
                        clr = Color.Empty
                    Else
                        clr = PresentedParameterHeader.ForeColor
                    End If
                    Exit Try
                End If

                If PresentedParameterProperty <> DALDATOR.API.Parameter.Parameter.ParameterProperty.Value Then
                    clr = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorGood
                    Exit Try
                End If

                Dim readvalue As Single
                If Single.TryParse(_eR.ParameterReadValue, readvalue) Then
                    Dim hot As Single = ThresholdUserHotValue
                    Dim cld As Single = ThresholdUserCldValue
                    Dim digital As Boolean = ThresholdDigitalLowHigh

                    ' Hot is tested first. Example with hot 80, cold 20, both hystereses 5 and a
                    ' previous good colour: 82 lies inside 75..85 and stays good, 86 turns hot,
                    ' then 78 keeps hot, and 70 turns good.
                    Select Case readvalue
                        Case Is >= hot
                            ' The previous colour is held only when it is not Empty, the range is
                            ' not 0..1, the hot hysteresis is non-zero and the reading is below
                            ' ThresholdMaximum. A reading at the maximum always shows hot.
                            If Not digital AndAlso _lastusedcolor <> Color.Empty AndAlso ThresholdUserHotValMax <> ThresholdUserHotValMin AndAlso readvalue <= ThresholdUserHotValMax AndAlso readvalue >= ThresholdUserHotValMin AndAlso readvalue < ThresholdMaximum Then
                                clr = _lastusedcolor
                            Else
                                clr = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot
                            End If

                        ' Mirrors the hot case. A reading at or below the minimum always shows
                        ' cold.
                        Case Is <= cld
                            If Not digital AndAlso _lastusedcolor <> Color.Empty AndAlso ThresholdUserCldValMax <> ThresholdUserCldValMin AndAlso readvalue <= ThresholdUserCldValMax AndAlso readvalue >= ThresholdUserCldValMin AndAlso readvalue > ThresholdMinimum Then
                                clr = _lastusedcolor
                            Else
                                clr = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld
                            End If

                        Case Else
                            ' Between the thresholds, the previous colour is held while the
                            ' reading is inside the cold band's upper half or the hot band's lower
                            ' half.
                            If Not digital AndAlso _lastusedcolor <> Color.Empty AndAlso (readvalue <= ThresholdUserCldValMax OrElse readvalue >= ThresholdUserHotValMin) Then
                                clr = _lastusedcolor
                            Else
                                clr = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorGood
                            End If
                    End Select
                    Exit Try
                End If

                ' A reading that does not parse gets no colour, which also clears the held colour
                ' for the next call.
                clr = Color.Empty
            Finally
                _lastusedcolor = clr
            End Try
            Return clr
        End Get
    End Property

    ''' <summary>
    ''' Builds the tooltip on the UI thread with a synchronous Invoke.
    ''' </summary>
    Private Sub _tool_PresentingData(sender As Object, e As RaiseEventArgs) Handles Me.PresentingData
        Invoke(New Threading.ThreadStart(AddressOf _tool_PresentingData_handler))
    End Sub

    ''' <summary>
    ''' Tooltip lines: a channel line when SelectedNumber is above 0, the name, a description line
    ''' only when it differs from the name, a blank line, the device (and sensor for a sensor), and
    ''' the range after another blank line when it is not empty.
    ''' </summary>
    Private Sub _tool_PresentingData_handler()
        If PresentedParameterHeader Is Nothing Then
            _tooltip.SetToolTip(Me, "WAIT ...")
            Return
        End If

        Dim tip As String = ""
        If PresentedParameterHeader.SelectedNumber > 0 Then
            tip &= String.Format("Channel: #{0}", PresentedParameterHeader.SelectedNumber) & vbCrLf
        End If
        tip &= String.Format("Name: {0}", PresentedParameterHeader.FullName)
        If PresentedParameterHeader.FullName <> PresentedParameterHeader.Description Then
            tip &= vbCrLf & String.Format("Info: {0}", PresentedParameterHeader.Description)
        End If
        tip &= vbCrLf
        If PresentedParameterHeader.SourceObject.IsSensor Then
            tip &= vbCrLf & String.Format("Device: {0}", PresentedParameterHeader.SourceObject.ToSensor.Device.ToString())
            tip &= vbCrLf & String.Format("Sensor: {0}", PresentedParameterHeader.SourceObject.ToSensor.ToString())
        Else
            tip &= vbCrLf & String.Format("Device: {0}", PresentedParameterHeader.SourceObject.ToString())
        End If
        If PresentedParameterHeader.ToParameterData.RangeText <> "" Then
            tip &= vbCrLf & vbCrLf & String.Format("Range: {0}", vbCrLf & PresentedParameterHeader.ToParameterData.RangeText)
        End If
        _tooltip.SetToolTip(Me, tip)
    End Sub

    ''' <summary>
    ''' True when there is no presentation or no presented object, or when the presented object
    ''' reports itself disposing or disposed through the DALDATOR disposable interface.
    ''' </summary>
    Public Overridable ReadOnly Property DisposedOrDisposing As Boolean
        Get
            If Presentation Is Nothing Then Return True
            If Presentation.PresentedObject Is Nothing Then Return True
            If CType(Presentation.PresentedObject, DALDATOR.Devices.Interfaces.IDisposable).IsDisposing Then Return True
            If CType(Presentation.PresentedObject, DALDATOR.Devices.Interfaces.IDisposable).IsDisposed Then Return True
            Return False
        End Get
    End Property

#Region "Label"

    <System.Reflection.DefaultMember("Text")>
    Partial Friend Class Label
        Implements System.IDisposable

        ''' <summary>
        ''' Owning display. WithEvents lets the label dispose itself when the display is disposed.
        ''' </summary>
        Friend WithEvents _tool As DeviceParameterDisplayWithThresholds

        Private _forecolor As Color = Color.Empty
        Private _backcolor As Color = Color.Empty
        Private _framecolor As Color = Color.Empty
        ''' <summary>
        ''' Alignment format rebuilt from TextAlign and used for every DrawString.
        ''' </summary>
        Private _stringformat As System.Drawing.StringFormat = New System.Drawing.StringFormat
        ''' <summary>
        ''' When True, the label creates and owns its own fitted font; when False it borrows the
        ''' display font and never disposes it.
        ''' </summary>
        Private AutoTextSize As Boolean
        ''' <summary>
        ''' Prefix drawn before the text; it stays Nothing unless the constructor got a positive
        ''' number.
        ''' </summary>
        Private SelectedNumber As String
        Private _rect As Rectangle
        ''' <summary>
        ''' _text is drawn and _textmaximum is used for fitting. _txtmax and _font_name record what
        ''' the cached font was fitted for.
        ''' </summary>
        Private _text, _textmaximum, _txtmax, _font_name As String
        Private _font As Font
        ''' <summary>
        ''' Rectangle size the cached font was fitted for; Reset clears it so the next draw refits.
        ''' </summary>
        Private _rect_size As Size
        Private _textalign As ContentAlignment

        Private Sub _tool_Disposed(sender As Object, e As System.EventArgs) Handles _tool.Disposed
            Dispose()
        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Releases the auto-sized font and the string format and clears the back-reference. A
        ''' second call, first from the control's Disposed event and then from the control's
        ''' Dispose, releases nothing more.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If disposing Then
                Reset()
                _stringformat.Dispose()
            End If
            _tool = Nothing
        End Sub

        ''' <summary>
        ''' Sets the prefix only for a non-auto-sized label, with a header present, a positive
        ''' selectednumb and a measurable parameter.
        ''' </summary>
        Public Sub New(tool As DeviceParameterDisplayWithThresholds, align As ContentAlignment, autotextsize As Boolean, Optional selectednumb As Integer = 0)
            _tool = tool
            TextAlign = align
            Me.AutoTextSize = autotextsize
            If Not autotextsize AndAlso _tool.PresentedParameterHeader IsNot Nothing Then
                If selectednumb > 0 AndAlso _tool.PresentedParameterHeader.ToParameterData.Measurable Then
                    SelectedNumber = String.Format("#{0} ", selectednumb)
                Else
                    SelectedNumber = Nothing
                End If
            End If
        End Sub

        ''' <summary>
        ''' Changing the rectangle drops the cached font so the next draw refits it.
        ''' </summary>
        Public Property Rect As Rectangle
            Get
                Return _rect
            End Get
            Set(value As Rectangle)
                If _rect <> value Then
                    _rect = value
                    Reset()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Default member, so label.Text(max) = value works. Without a max, fitting uses the text
        ''' itself; with one, e.g. Text("-0000.00") = "12.5", the font fits "-0000.00" and "12.5" is
        ''' drawn.
        ''' </summary>
        Public Property Text(Optional txtmax As String = "") As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If txtmax <> "" Then
                    _textmaximum = txtmax
                Else
                    _textmaximum = value
                End If
            End Set
        End Property

        Public ReadOnly Property TextMaximum As String
            Get
                Return _textmaximum
            End Get
        End Property

        ''' <summary>
        ''' Refits only when the rectangle size, font family or fitting text changed. A
        ''' non-auto-sized label just takes the display font, and because nothing is recorded for it
        ''' the check repeats on every draw.
        ''' </summary>
        Public Sub NewFont(g As Graphics, displayfont As Font)
            If TextMaximum <> "" Then
                If _rect_size <> Rect.Size OrElse displayfont.FontFamily.Name <> _font_name OrElse _txtmax <> TextMaximum Then
                    If Not AutoTextSize Then
                        _font = displayfont
                        Return
                    End If
                    _rect_size = Rect.Size
                    _font_name = displayfont.FontFamily.Name
                    _txtmax = TextMaximum
                    If _font IsNot Nothing Then _font.Dispose()
                    _font = NewFont(TextMaximum, displayfont, Rect.Size)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shrinks the target area by 10 pixels each way, clamped at zero, then tries sizes 1, 2, 3
        ''' and so on. It returns the first size whose measured text no longer fits, or size 5000
        ''' after the last try. With a zero area, size 1 is returned at once.
        ''' </summary>
        Public Function NewFont(txt As String, diaplayfont As Font, newsize As Size) As Font
            Dim fontsize As Integer = 1
            Dim fnt As Font = Nothing
            newsize -= New Size(10, 10)
            If newsize.Width < 0 Then newsize.Width = 0
            If newsize.Height < 0 Then newsize.Height = 0
            Do
                ' Every rejected trial font is disposed before the next one is created.
                If fnt IsNot Nothing Then fnt.Dispose()
                fnt = New Font(diaplayfont.FontFamily.Name, fontsize, diaplayfont.Style)
                Dim measured As Size = TextRenderer.MeasureText(txt, fnt)
                If measured.Width > newsize.Width OrElse measured.Height > newsize.Height Then
                    Return fnt
                End If
                fontsize += 1
            Loop While fontsize <= 5000
            Return fnt
        End Function

        Public Sub Reset()
            ' Only an auto-sized font belongs to the label; a borrowed display font is released
            ' without being disposed.
            If _font IsNot Nothing AndAlso AutoTextSize Then
                _font.Dispose()
            End If
            _font = Nothing
            _rect_size = Nothing
        End Sub

        ''' <summary>
        ''' Empty falls back to the display's ForeColor, so an Empty threshold colour draws in the
        ''' control's colour.
        ''' </summary>
        Public Overridable Property ForeColor As Color
            Get
                If _forecolor = Color.Empty Then
                    Return _tool.ForeColor
                Else
                    Return _forecolor
                End If
            End Get
            Set(value As Color)
                If _forecolor <> value Then
                    _forecolor = value
                End If
            End Set
        End Property

        Public Overridable Property BackColor As Color
            Get
                Return _backcolor
            End Get
            Set(value As Color)
                If _backcolor <> value Then
                    _backcolor = value
                End If
            End Set
        End Property

        Public Overridable Property FrameColor As Color
            Get
                Return _framecolor
            End Get
            Set(value As Color)
                If _framecolor <> value Then
                    _framecolor = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps the alignment onto the string format's vertical and horizontal alignment; an
        ''' unlisted value leaves the format unchanged.
        ''' </summary>
        Public Overridable Property TextAlign As ContentAlignment
            Get
                Return _textalign
            End Get
            Set(value As ContentAlignment)
                If _textalign <> value Then
                    _textalign = value
                    Select Case TextAlign
                        Case ContentAlignment.TopLeft
                            _stringformat.LineAlignment = StringAlignment.Near
                            _stringformat.Alignment = StringAlignment.Near
                        Case ContentAlignment.TopCenter
                            _stringformat.LineAlignment = StringAlignment.Near
                            _stringformat.Alignment = StringAlignment.Center
                        Case ContentAlignment.TopRight
                            _stringformat.LineAlignment = StringAlignment.Near
                            _stringformat.Alignment = StringAlignment.Far
                        Case ContentAlignment.MiddleLeft
                            _stringformat.LineAlignment = StringAlignment.Center
                            _stringformat.Alignment = StringAlignment.Near
                        Case ContentAlignment.MiddleCenter
                            _stringformat.LineAlignment = StringAlignment.Center
                            _stringformat.Alignment = StringAlignment.Center
                        Case ContentAlignment.MiddleRight
                            _stringformat.LineAlignment = StringAlignment.Center
                            _stringformat.Alignment = StringAlignment.Far
                        Case ContentAlignment.BottomLeft
                            _stringformat.LineAlignment = StringAlignment.Far
                            _stringformat.Alignment = StringAlignment.Near
                        Case ContentAlignment.BottomCenter
                            _stringformat.LineAlignment = StringAlignment.Far
                            _stringformat.Alignment = StringAlignment.Center
                        Case ContentAlignment.BottomRight
                            _stringformat.LineAlignment = StringAlignment.Far
                            _stringformat.Alignment = StringAlignment.Far
                    End Select
                End If
            End Set
        End Property

        Public Overridable ReadOnly Property StringFormat As System.Drawing.StringFormat
            Get
                Return _stringformat
            End Get
        End Property

        ''' <summary>
        ''' The value is drawn before the frame, so the frame lies over any background fill.
        ''' </summary>
        Public Sub Draw(g As Graphics, displayfont As Font)
            Draw_Value(g, displayfont)
            Draw_Frame(g, displayfont)
        End Sub

        ''' <summary>
        ''' Draws nothing for empty text or when no font could be obtained. The background is filled
        ''' only for a non-Empty BackColor, and the text is drawn with the prefix.
        ''' </summary>
        Public Sub Draw_Value(g As Graphics, displayfont As Font)
            If Me.Text <> "" Then
                NewFont(g, displayfont)
                If _font IsNot Nothing Then
                    If BackColor <> Color.Empty Then
                        Using backbrush As New SolidBrush(BackColor)
                            g.FillRectangle(backbrush, Rect)
                        End Using
                    End If
                    If ForeColor <> Color.Empty Then
                        Using forebrush As New SolidBrush(ForeColor)
                            g.DrawString(String.Format("{0}{1}", SelectedNumber, Me.Text), _font, forebrush, Rect, StringFormat)
                        End Using
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Always draws a dark grey outer border, plus an inner one pixel inside in the frame
        ''' colour, or in grey when the frame colour is Empty.
        ''' </summary>
        Public Sub Draw_Frame(g As Graphics, displayfont As Font)
            If FrameColor <> Color.Empty Then
                Using framepen As New Pen(FrameColor)
                    g.DrawRectangle(Pens.DarkGray, Rect)
                    Dim inner As Rectangle = Rect
                    inner.Inflate(-1, -1)
                    g.DrawRectangle(framepen, inner)
                End Using
            Else
                g.DrawRectangle(Pens.DarkGray, Rect)
                Dim inner As Rectangle = Rect
                inner.Inflate(-1, -1)
                g.DrawRectangle(Pens.Gray, inner)
            End If
        End Sub
    End Class

#End Region

#End Region


End Class
End Namespace
