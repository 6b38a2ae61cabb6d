' Shows one device parameter's latest read value as drawn text inside a black panel, with source
' and header labels around it, and colours the value by user hot and cold thresholds with
' hysteresis. Presentation and source events clear or fill the cached presenting data (_eP) and
' read result (_eR) that painting and every threshold property read. ReadParameterCompleted
' requests presenting data when none is cached, and Display__PresentingData clamps the thresholds
' to the parameter's range. InvokeUpdatePresentationDAQ then repaints on the UI thread and pushes
' the hot and cold states into DoubleTrackbar1's two function selectors. OnPaint lays out seven
' nested Label objects and draws them.
Option Explicit On

Imports DALDATOR.Devices.Interfaces


Imports DALDATOR.API.Discover.DiscoverModule

Imports DALDATOR.API.Parameter.Parameter
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Enums
Imports DALDATOR.Devices.Forms.Interfaces
Imports System.Threading
Namespace DALDATOR.Devices.Forms
''' <summary>
''' A toolbox control built on DeviceParameterHost; the embedded DoubleTrackbar1 gets this control
''' as its Display in ctr, and its palette supplies every threshold colour below.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> Public Class DeviceParameterDisplayWithThresholds
    Inherits DeviceParameterHost

    Dim _a As Int32 = 0

    ''' <summary>
    ''' The parameterless constructor adds no code of its own and relies on whatever the base
    ''' constructor does.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Hands the ParameterData to the base constructor; all of this control's own setup happens in
    ''' the ctr override.
    ''' </summary>
    Public Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)
    End Sub
    ''' <summary>
    ''' Runs the base setup first, then clears the Masked setting, builds the designer components,
    ''' fixes the colours and font and creates the labels; the order matters because ctrLabels sizes
    ''' PictureBox2, which InitializeComponent creates.
    ''' </summary>
    Protected Overrides Sub ctr()
        ' Masked starts as False, so the first read results are accepted only when they are
        ' unmasked (see the masked checks in ReadParameterCompleted and OnPrint_DALDATOR).
        MyBase.ctr() : With Settings.To.ToDeviceParameterSettings
            .Masked = False
        End With

        InitializeComponent()
        ' The tooltip is rebuilt whenever presenting data arrives, by the handler at the end of
        ' the class.
        _tooltip = New ToolTip

        ' Double buffering keeps the label drawing in OnPrint_DALDATOR from flickering, because
        ' each paint redraws all seven labels.
        Me.DoubleBuffered = True
        ForeColor = Color.White
        BackColor = Color.Black


        DoubleTrackbar1.BackColor = Color.Black

        TextAlign = TextAlign
        BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Font = New Font("Courier new", 14, FontStyle.Bold)
        ' Must run after the Font is set, because the labels take that font when they draw; until
        ' it has run, OnPrint_DALDATOR draws nothing because _labels is Nothing.
        ctrLabels()

        Name = ""

        ' Links the trackbar back to this control so it can reach the threshold properties below.
        DoubleTrackbar1.Display = Me

    End Sub
    ''' <summary>
    ''' Every presentation this control creates uses threshold settings for the Actual property of
    ''' the named parameter, so Settings.To.ToDeviceParameterThresholdSettings is available to the
    ''' threshold properties.
    ''' </summary>
    Protected Overrides Function CreatePresentation(ByVal sourcepy As Py, ByVal parametername As String) As DevicePresentation
        Return New DeviceParameterPresentation(Me, sourcepy, New Devices.Forms.Settings.DeviceParameterThresholdSettings(parametername, ParameterProperty.Actual, False, True, False))
    End Function


#Region "present form"
    ''' <summary>
    ''' A missing presentation or presented object counts as disposed. The presented object must
    ''' implement DALDATOR.Devices.Interfaces.IDisposable, otherwise the casts below throw
    ''' InvalidCastException.
    ''' </summary>
    Public Overridable ReadOnly Property DisposedOrDisposing() As Boolean
        Get
            If Presentation Is Nothing Then
                Return True
            End If
            If Presentation.PresentedObject Is Nothing Then
                Return True
            End If
            If CType(Presentation.PresentedObject, DALDATOR.Devices.Interfaces.IDisposable).IsDisposing Then
                Return True
            End If
            If CType(Presentation.PresentedObject, DALDATOR.Devices.Interfaces.IDisposable).IsDisposed Then
                Return True
            End If
            Return False

        End Get
    End Property

#End Region

#Region "set available properties"
    ''' <summary>
    ''' Shadows Name only so that assigning the same value again does not reach the base setter.
    ''' </summary>
    Public Shadows Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            If MyBase.Name = value Then Exit Property
            MyBase.Name = value
        End Set
    End Property
   
    ''' <summary>
    ''' Passes straight through to the base font; the labels read it at draw time and auto-sized
    ''' labels recompute their font only when its family changes.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
        End Set
    End Property
    

#End Region

#Region "Events"

    ''' <summary>
    ''' Handles requests from the host to refresh or persist; every request first marks the trackbar
    ''' as changed so its next update redraws.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_QueueParameterTaskRequired(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Interfaces.RaiseEventArgs) Handles Me.QueueParameterTaskRequired
        DoubleTrackbar1.__somethingchanged = True

        Select Case e.EventName

            ' Both stream events hand the same FileStreamSaveEventArgs to the SaveToStream method
            ' of the hot and the cold function selector.
            Case DALDATOR.Devices.Forms.Enums.EventName.QueueSaveToStream, DALDATOR.Devices.Forms.Enums.EventName.QueueLoadFromStream
                DoubleTrackbar1.DeviceParameterFunctionSelectorHot.SaveToStream(CType(e.e, FileStreamSaveEventArgs))
                DoubleTrackbar1.DeviceParameterFunctionSelectorCld.SaveToStream(CType(e.e, FileStreamSaveEventArgs))


            Case DALDATOR.Devices.Forms.Enums.EventName.ReadParameter, DALDATOR.Devices.Forms.Enums.EventName.PresentParameter
                Display__QueueParameterTaskRequired(e)
            Case DALDATOR.Devices.Forms.Enums.EventName.PresentationChanged
                Dim e2 As UpdatePresentationEventArgs = CType(e.e, UpdatePresentationEventArgs)

                ' In Visual Basic an empty Case does not fall through, so ParentChanged,
                ' ParentHandleCreated, PresentationChanged, PresentedParameterPropertyChanged,
                ' SettingsChanged and SourceObjectChanged all do nothing here.
                Select Case e2.Reason

                    Case UpdatePresentationReason.ParentChanged
                    Case UpdatePresentationReason.ParentHandleCreated
                    Case UpdatePresentationReason.PresentationChanged
                    Case UpdatePresentationReason.PresentedParameterPropertyChanged
                    Case UpdatePresentationReason.SettingChanged
                        ' Setting changes made while a file load is running are ignored, so the
                        ' load does not start a read for every restored setting.
                        If Me.Presentation.LoadFromFileRunning Then Exit Sub
                        Dim e3 As DevicePresentationSettingChangedEventArgs = CType(e2.e, DevicePresentationSettingChangedEventArgs)
                        Select Case e3.SettingName

                            ' Only a change of presented parameter, presented property or the
                            ' masked flag changes what is read, so only these three settings
                            ' restart the read cycle.
                            Case DALDATOR.Devices.Forms.Settings.SettingName.ParamPresentedParameter, DALDATOR.Devices.Forms.Settings.SettingName.ParamPresentedParameterProperty, DALDATOR.Devices.Forms.Settings.SettingName.ParamMasked
                                Display__QueueParameterTaskRequired(e)
                            Case Else

                        End Select
                    Case UpdatePresentationReason.SettingsChanged

                    Case UpdatePresentationReason.SourceObjectChanged

                    Case UpdatePresentationReason.PresentedObjectChanged
                        Display__QueueParameterTaskRequired(e)

                    Case UpdatePresentationReason.PresentedParameterChanged
                        Display__QueueParameterTaskRequired(e)


                    Case Else

                End Select
            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Restarts the read cycle: it drops the cached presenting data, repaints (which now shows WAIT
    ''' ... and uses the default threshold range), reinitialises the trackbar and then passes the
    ''' event to the presentation's read-queue helper.
    ''' </summary>
    Friend Sub Display__QueueParameterTaskRequired(ByVal e As DALDATOR.Devices.Forms.Interfaces.RaiseEventArgs)
        ' With _eP cleared, the next ReadParameterCompleted asks the source for fresh presenting
        ' data before showing a value.
        _eP = Nothing
        InvokeUpdatePresentationDAQ()

        DoubleTrackbar1.InvokeUpdatePresentationInitialize()

        Presentation.Helper_QueueReadParameterProperty(Me, e)
    End Sub
    ''' <summary>
    ''' Receives events raised by the presented source object; stream events are forwarded before
    ''' any filtering, all other events only when they belong to this control's source and
    ''' parameter.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Interfaces.RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent

        Select Case e.EventName
            Case DALDATOR.Devices.Forms.Enums.EventName.QueueLoadFromStream, DALDATOR.Devices.Forms.Enums.EventName.QueueSaveToStream
                DoubleTrackbar1.DeviceParameterFunctionSelectorHot.SaveToStream(CType(e.e, FileStreamSaveEventArgs))
                DoubleTrackbar1.DeviceParameterFunctionSelectorCld.SaveToStream(CType(e.e, FileStreamSaveEventArgs))
        End Select
        ' The two helpers filter out events for another source object, another parameter or
        ' property, or another masked state.
        If Presentation.Helper_eValidForMyPresentedSourceObject(e) = False Then Exit Sub
        If Presentation.Helper_eValidForMyPresentedParameter(e, PresentedParameter, PresentedParameterProperty, Settings.To.ToDeviceParameterSettings.Masked) = False Then Exit Sub

        Select Case e.EventName
            Case DALDATOR.Devices.Forms.Enums.EventName.AddParameter

            Case DALDATOR.Devices.Forms.Enums.EventName.FileSaveCompleted
                Dim e2 As FileSaveCompletedEventArgs = CType(e.e, FileSaveCompletedEventArgs)
                Select Case e2.Reason
                    Case FileSaveReason.Others

                    ' A completed save of the presentation itself releases the presented object;
                    ' the other save reasons change nothing.
                    Case FileSaveReason.Presentation
                        PresentedObject = Nothing
                    Case FileSaveReason.Source


                End Select

            Case DALDATOR.Devices.Forms.Enums.EventName.QueueLoadFromStream

            Case DALDATOR.Devices.Forms.Enums.EventName.RemoveParameter, DALDATOR.Devices.Forms.Enums.EventName.RemoveSpetialParameter

            Case DALDATOR.Devices.Forms.Enums.EventName.ReadParameter, DALDATOR.Devices.Forms.Enums.EventName.PresentParameter

            ' New presenting data for this parameter goes straight to Display__PresentingData.
            Case DALDATOR.Devices.Forms.Enums.EventName.PresentingData
                Display__PresentingData(CType(e.e, PresentingDataEventArgs))

        End Select
    End Sub

#End Region

#Region "Me"
#Region "Display Data"
   
    ''' <summary>
    ''' True while a QueuePresentParameter request is outstanding; ReadParameterCompleted sets it
    ''' and Display__PresentingData clears it, so only one request is queued at a time.
    ''' </summary>
    Dim _padt_busy As Boolean
    ''' <summary>
    ''' The Masked setting captured when presenting data was last requested.
    ''' </summary>
    Dim _masked As Boolean
    ''' <summary>
    ''' Stores the presenting data that gives the parameter's range, then makes the user thresholds
    ''' consistent with that range before repainting and refreshing the trackbar and selectors.
    ''' </summary>
    Friend Sub Display__PresentingData(ByVal e As PresentingDataEventArgs)
        _padt_busy = False
        _eP = e

        ' On the first presenting data, thresholds restored from a file are kept and the
        ' LoadedFromFile flag is cleared; otherwise hot starts at the range maximum and cold at
        ' the minimum.
        If ThresholdInitialized = False Then
            ThresholdInitialized = True
            If Me.Settings.To.ToDeviceParameterThresholdSettings.LoadedFromFile Then
                Me.Settings.To.ToDeviceParameterThresholdSettings.LoadedFromFile = False
            Else

                ThresholdUserHotValue = ThresholdMaximum
                ThresholdUserCldValue = ThresholdMinimum
            End If
        End If


        ' A hot value outside the range snaps to the maximum; with range 0..100, a hot value of
        ' 150 becomes 100.
        If ThresholdUserHotValue > ThresholdMaximum OrElse ThresholdUserHotValue < ThresholdMinimum Then
            ThresholdUserHotValue = ThresholdMaximum
        End If

        ' A cold value outside the range snaps to the minimum; with range 0..100, a cold value of
        ' -20 becomes 0.
        If ThresholdUserCldValue < ThresholdMinimum OrElse ThresholdUserCldValue > ThresholdMaximum Then
            ThresholdUserCldValue = ThresholdMinimum
        End If

        ' Keeps cold at or below hot by swapping them; cold 80 and hot 30 become cold 30 and hot
        ' 80, the old hot value passing through a string on the way.
        If ThresholdUserCldValue > ThresholdUserHotValue Then
            Dim tmp As String = CStr(ThresholdUserHotValue)
            ThresholdUserHotValue = ThresholdUserCldValue
            ThresholdUserCldValue = CSng(tmp)
        End If

        ' Repaint and trackbar refresh happen only after the thresholds are valid, so the trackbar
        ' never sees cold above hot.
        InvokeUpdatePresentationDAQ()

        DoubleTrackbar1.InvokeUpdatePresentationInitialize()

        ' Both selectors are pointed at the presentation's device collection each time new
        ' presenting data arrives.
        DoubleTrackbar1.DeviceParameterFunctionSelectorHot.PresentedObject = Presentation.DeviceCollection
        DoubleTrackbar1.DeviceParameterFunctionSelectorCld.PresentedObject = Presentation.DeviceCollection
    End Sub

#End Region
  
#Region "Summation'"
    ''' <summary>
    ''' Runs after each parameter read: it first makes sure presenting data exists, then keeps the
    ''' read result when its masked state matches the current setting, and repaints.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_ReadParameterCompleted(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Interfaces.RaiseEventArgs) Handles Me.ReadParameterCompleted


        Dim masked As Boolean = Settings.Masked
        If _eP IsNot Nothing Then
            masked = _eP.ParameterData.Masked
            masked = _masked
        End If
        ' Without presenting data the range is unknown, so it is either requested from the source
        ' or taken from the header's stored presenting data; while a request is pending, the read
        ' is only stored.
        If _eP Is Nothing Then
            If _padt_busy = True Then GoTo go0
            If Presentation.PresentedSourceObject IsNot Nothing Then
                ' A missing header, or one that still needs presenting, means the source is asked
                ' to present the parameter, and the answer arrives later as a PresentingData
                ' event.
                If PresentedParameterHeader Is Nothing OrElse _
      PresentedParameterHeader.ToParameterData.PresentParameterRequired Then

                    _padt_busy = True
                    _masked = Settings.Masked
                    Presentation.PresentedSourceObject.QueuePresentParameter(PresentedParameter)
                Else
                    ' Otherwise the header's stored presenting data is applied at once through the
                    ' same path as a PresentingData event.
                    Display__PresentingData(PresentedParameterHeader.ToParameterData.PresentingDataEventArgs)
                End If
            End If
        End If
go0:
        Dim e2 As ReadParameterCompletedEventArgs = CType(e.e, ReadParameterCompletedEventArgs)
        ' A read taken under the other masked state is dropped, so a value read before the mask
        ' was toggled is never shown.
        If e2.ParameterReadValueMasked <> Settings.Masked Then Exit Sub
        _eR = CType(e.e, ReadParameterCompletedEventArgs)
        InvokeUpdatePresentationDAQ()

    End Sub
#End Region

#Region "Form"

    ''' <summary>
    ''' Tracks the top-level form so its resize events can set _form_resizing; cleared when this
    ''' control is disposed.
    ''' </summary>
    Public WithEvents _form As System.Windows.Forms.Form
    Private Sub DeviceParameterDisplayWithThresholds_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        _form = Nothing
    End Sub
    ''' <summary>
    ''' Re-reads the top-level control on each parent change; while the control has none, the field
    ''' is Nothing and no form events are handled.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        _form = CType(TopLevelControl, Form)

    End Sub
    ''' <summary>
    ''' Resize and ResizeBegin both raise the flag; only ResizeEnd lowers it.
    ''' </summary>
    Private Sub _form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Resize
        _form_resizing = True
    End Sub
    Private Sub _form_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.ResizeBegin
        _form_resizing = True
    End Sub
    Private Sub _form_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.ResizeEnd
        _form_resizing = False
    End Sub

    ''' <summary>
    ''' Repaints the control and pushes the current hot and cold states to the two selectors; called
    ''' from any thread, it re-enters itself on the UI thread with a blocking Invoke.
    ''' </summary>
    Public Sub InvokeUpdatePresentationDAQ()
        If InvokeRequired Then
            Invoke(New ThreadStart(AddressOf InvokeUpdatePresentationDAQ))
            Exit Sub
        End If
        ' The window may already be closed, so a disposed presented object ends the update and any
        ' exception is passed to the presentation's handler instead of escaping to the caller's
        ' thread.
        Try 'vinduet kan være lukket.
            If DisposedOrDisposing Then Exit Sub

            Invalidate()

            DoubleTrackbar1.UpdatePresentationDAQ()
            ' Each selector receives True when the current ThresholdColor equals its palette
            ' colour; both properties recompute ThresholdColor from the cached read.
            DoubleTrackbar1.DeviceParameterFunctionSelectorHot.WriteValue(ThresholdUserHotState)
            DoubleTrackbar1.DeviceParameterFunctionSelectorCld.WriteValue(ThresholdUserCldState)


        Catch ex As Exception
            Presentation.HandleException(ex)
        End Try
    End Sub

#End Region


#Region "OnPrint"
    Dim _form_resizing As Boolean
    Dim _displayrect As Rectangle
    Dim _labels As Label()
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)
    End Sub
    ''' <summary>
    ''' The base painting runs first, then the labels are drawn over the full client area.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(e)
        OnPrint_DALDATOR(e.Graphics, ClientRectangle)
    End Sub
    ''' <summary>
    ''' Lays out the labels for the given rectangle, fills them either with a waiting state or with
    ''' the read value and source names, and draws them all; nothing is drawn in design mode or
    ''' before ctrLabels.
    ''' </summary>
    Protected Overridable Sub OnPrint_DALDATOR(ByVal g As Graphics, ByVal rect As Rectangle)
        Try
            If DesignMode Then Exit Sub
            If _labels Is Nothing Then Exit Sub
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit


            ' Layout runs on every paint, but ResizeDrawRects exits early when the rectangle
            ' equals the trackbar's bounds.
            ResizeDrawRects(g, rect)

            ' Only with presenting data and a matching read does painting reach go1; otherwise
            ' every label turns grey and the value shows WAIT ... .
            If _eP IsNot Nothing Then
                If _eR Is Nothing Then GoTo go0
                If _eR.SourceObject.IsDisposed Then GoTo go0
                If PresentedParameterHeader Is Nothing Then GoTo go0
                If _eR.ParameterReadValueMasked <> Settings.Masked Then GoTo go0
                GoTo go1
            End If
' Waiting state: grey text and frame, the centre value set to WAIT ... and the four corner labels
' emptied so they are skipped when drawn.
go0:

            For Each lbl As Label In _labels
                lbl.ForeColor = Color.DarkGray
                lbl.BackColor = Color.Empty
                lbl.FrameColor = Color.Gray
            Next


            _label_vl("") = "WAIT ... "
            _label_RT("") = ""
            _label_RB("") = ""
            _label_LT("") = ""
            _label_LB("") = ""
            GoTo go2
' Data state: every Label has Text and colours assigned below, and _eR, _eP and
' PresentedParameterHeader are non-null here because of the checks above.
go1:

            ' A masked reading paints all labels in the threshold colour, and the value label also
            ' gets the highlight background from ThresholdBackColor.
            If Settings.Masked Then
                For Each lbl As Label In _labels
                    lbl.ForeColor = ThresholdColor
                    lbl.BackColor = Color.Empty
                    lbl.FrameColor = Color.Empty
                Next
                _label_vl.BackColor = ThresholdBackColor
                _label_vl.ForeColor = ThresholdColor
            Else
                For Each lbl As Label In _labels
                    lbl.ForeColor = Color.DarkGray
                    lbl.BackColor = Color.Empty
                    lbl.FrameColor = Color.Empty
                Next
                _label_vl.ForeColor = ThresholdColor
            End If

            ' Top right holds the header's full name and bottom right the range text for the
            ' current masked state.
            _label_RT("") = PresentedParameterHeader.FullName
            _label_RB("") = _eP.ParameterData.RangeText(Settings.Masked)

            ' The serial number goes on its own line; a name of X with serial 42 becomes X, a line
            ' break and " #SN42".
            Dim sn As String = vbCrLf & " #SN{0}"
            ' For a sensor, top left names the owning device and bottom left the sensor itself; a
            ' serial number of -1 is not appended.
            If _eP.ParameterData.SourceObject.IsSensor Then
                With _eP.ParameterData.SourceObject.ToSensor.Device.Header
                    _label_LT("") = .Name
                    If (.Serialnumber <> -1) Then
                        _label_LT("") &= String.Format(sn, .Serialnumber)

                    End If
                End With

                With _eP.ParameterData.SourceObject.Header
                    _label_LB("") = .Name
                    If (.Serialnumber <> -1) Then
                        _label_LB("") &= String.Format(sn, .Serialnumber)

                    End If
                End With

            ElseIf _eP.ParameterData.SourceObject.IsDevice Then
                ' For a device, top left holds its name and bottom left only its serial line, or
                ' stays empty when the serial number is -1.
                With _eP.ParameterData.SourceObject.Header
                    _label_LT("") = .Name
                    _label_LB("") = ""
                    If (.Serialnumber <> -1) Then
                        _label_LB("") &= String.Format(sn, .Serialnumber)

                    End If
                End With
            End If
            ' The value label gets the read text together with the parameter's maximum text, so
            ' its auto-sized font depends on the maximum text rather than on the digits currently
            ' shown.
            _label_vl(_eR.ParameterReadValueTextMaximum) = _eR.ParameterReadValueText

' Every label draws here; labels with empty text draw only their frame.
go2:
            For Each lbl As Label In _labels
                lbl.Draw(g, Font)
            Next


        Catch ex As Exception
            Presentation.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the rectangles of all seven labels from the control's client rectangle and marks
    ''' the trackbar as changed so it redraws.
    ''' </summary>
    Friend Sub ResizeDrawRects(ByVal g As System.Drawing.Graphics, ByVal displayrect As System.Drawing.Rectangle)
        If displayrect = DoubleTrackbar1.Bounds Then
            Exit Sub
        End If

        DoubleTrackbar1.__somethingchanged = True

        _displayrect = displayrect
        ' With spanh0 0 and spanv -1, Inflate(0, 1) grows the rectangle by one pixel above and
        ' below, and the offset rounds 0.5 to 0; a rectangle of 0,0,200,100 becomes 0,-1,200,102.
        Dim spanh0 As Integer = 0
        Dim spanv As Integer = -1
        If DoubleTrackbar1.Visible Then
            _displayrect.Inflate(-CType(spanh0, Integer), -CType(spanv, Integer))
            _displayrect.Offset(CType((-CType(spanh0, Integer)) / 2, Integer), CType((-CType(spanv, Integer)) / 2, Integer))
        Else
            _displayrect.Inflate(-CType(spanh0, Integer), -CType(spanv, Integer))
            _displayrect.Offset(CType(-CType(spanh0, Integer) / 2, Integer), CType((-CType(spanv, Integer)) / 2, Integer))
        End If


        ' hd is the height of two lines of text in the control font, which sets the height of each
        ' corner label.
        Dim hd As Single
        hd = g.MeasureString(" " & vbCrLf & " ", Font).Height

        ' _label_L_ has zero width and _label_R_ follows PictureBox2, whose width ctrLabels sets
        ' to 0, so both only mark the edges.
        _label_L_.Rect = New Rectangle(_displayrect.Left, _displayrect.Top, 0, _displayrect.Height)
        _label_R_.Rect = New Rectangle(PictureBox2.Left, _displayrect.Top, PictureBox2.Width, _displayrect.Height)

        ' Corner labels sit in two rows of two, each half the width; at 200x102 with hd 40, LT is
        ' 0,-1,100,40, LB is 0,39,100,40, RT is 100,-1,100,40 and RB is 100,39,100,40.
        _label_LT.Rect = New Rectangle(_label_L_.Rect.Right, _displayrect.Top, CInt(_displayrect.Width / 2), CInt(hd))
        _label_LB.Rect = New Rectangle(_label_LT.Rect.Left, _label_LT.Rect.Bottom, _label_LT.Rect.Width, CInt(hd))
        _label_RT.Rect = New Rectangle(_label_LT.Rect.Right, _label_LT.Rect.Top, _label_LT.Rect.Width, CInt(hd))
        _label_RB.Rect = New Rectangle(_label_RT.Rect.Left, _label_RT.Rect.Bottom, _label_RT.Rect.Width, CInt(hd))
        ' The value label spans both columns below the corners and takes the remaining height less
        ' one pixel; in that example it is 0,79,200,21.
        _label_vl.Rect = New Rectangle(_label_LT.Rect.Left, _label_RB.Rect.Bottom, _label_LT.Rect.Width + _label_RT.Rect.Width, _displayrect.Height - _label_RT.Rect.Height - _label_RB.Rect.Height - 1)

        ' The unadjusted rectangle is stored again, so the inflated copy is used only for this
        ' layout.
        _displayrect = displayrect

    End Sub

#End Region

#Region "Labels"
    ''' <summary>
    ''' A lightweight drawn text box rather than a control: it holds a rectangle, text, colours and
    ''' alignment and paints itself onto the host's Graphics; auto-sized labels own a font that fits
    ''' their rectangle.
    ''' </summary>
    Friend Class Label
        Implements System.IDisposable
        Friend WithEvents _tool As DeviceParameterDisplayWithThresholds
        ''' <summary>
        ''' A label disposes itself when its host control is disposed, which releases its
        ''' StringFormat and any owned font.
        ''' </summary>
        Private Sub _tool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tool.Disposed
            Dispose()
        End Sub
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' Both managed resources are released only when disposing is True, while the host
        ''' reference is dropped in either case.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Reset()
                _stringformat.Dispose()
            End If
            _tool = Nothing
        End Sub


        ''' <summary>
        ''' Stores the host and alignment; only fixed-size labels get a "#n " prefix, and only when
        ''' n is above zero and the header is measurable, so the labels made in ctrLabels, which
        ''' pass no number, get none.
        ''' </summary>
        Public Sub New(ByVal tool As DeviceParameterDisplayWithThresholds, ByVal align As System.Drawing.ContentAlignment, ByVal autotextsize As Boolean, Optional ByVal selectednumb As Int32 = 0)
            _tool = tool
            TextAlign = align
            _autotextsize = autotextsize
            If autotextsize Then Exit Sub
            If _tool.PresentedParameterHeader Is Nothing Then Exit Sub

            If selectednumb > 0 AndAlso _tool.PresentedParameterHeader.ToParameterData.Measurable Then

                SelectedNumber = String.Format("#{0} ", selectednumb)
            Else
                SelectedNumber = Nothing
            End If

        End Sub

        ''' <summary>
        ''' True for the value label only; it makes the label size its own font to the rectangle.
        ''' </summary>
        Dim _autotextsize As Boolean
        Dim SelectedNumber As String

        Dim _rect As Rectangle
        ''' <summary>
        ''' Changing the rectangle discards the cached font, so an auto-sized label refits on its
        ''' next draw.
        ''' </summary>
        Public Property Rect() As Rectangle
            Get
                Return _rect
            End Get
            Set(ByVal value As Rectangle)
                If _rect = value Then Exit Property
                _rect = value
                Reset()
            End Set
        End Property


        Dim _text As String
        Dim _textmaximum As String
        ''' <summary>
        ''' A default property indexed by the maximum text: assigning lbl("") = text makes the text
        ''' its own maximum, while lbl(max) = text keeps max as the width used when fitting the
        ''' font.
        ''' </summary>
        Default Public Property Text(ByVal txtmax As String) As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                If txtmax <> "" Then
                    _textmaximum = txtmax
                Else
                    _textmaximum = value
                End If
            End Set
        End Property
        Public ReadOnly Property TextMaximum() As String
            Get
                Return _textmaximum
            End Get
        End Property

        Dim _font As Font
        Dim _font_name As String
        Dim _rect_size As Size
        Dim _txtmax As String
        ''' <summary>
        ''' Picks the drawing font: fixed-size labels use the display font as given, while
        ''' auto-sized ones build a fitted font and cache it under the rectangle size, font family
        ''' and maximum text.
        ''' </summary>
        Public Sub NewFont(ByVal g As Graphics, ByVal displayfont As Font)

            If TextMaximum = "" Then Exit Sub
            ' Returns at once when the cache key is unchanged, so a new font is built only after a
            ' resize, a family change or a new maximum text.
            If _rect_size = Rect.Size AndAlso displayfont.FontFamily.Name = _font_name AndAlso _txtmax = TextMaximum Then Exit Sub
            If _autotextsize = False Then
                _font = displayfont
            Else
                _rect_size = Rect.Size
                _font_name = displayfont.FontFamily.Name
                _txtmax = TextMaximum
                ' The previous fitted font is owned by this label and is disposed before it is
                ' replaced.
                If _font IsNot Nothing Then _font.Dispose()
                _font = NewFont(TextMaximum, displayfont, Rect.Size)

            End If
        End Sub
        ''' <summary>
        ''' Grows the font one point at a time from 1 until the measured text no longer fits the
        ''' target size, which is the rectangle less 10 pixels each way and never negative.
        ''' </summary>
        Public Function NewFont(ByVal txt As String, ByVal diaplayfont As Font, ByVal newsize As System.Drawing.Size) As Font
            Dim fontsize As Int32 = 1
            Dim fnt As Font = Nothing
            Dim rsize As Size
            ' For a 210x60 rectangle the target is 200x50; a rectangle of 8x8 gives a 0x0 target,
            ' so the size-1 font is returned at once.
            newsize -= New Size(10, 10)
            If newsize.Width < 0 Then newsize.Width = 0
            If newsize.Height < 0 Then newsize.Height = 0
            Do
                If fnt IsNot Nothing Then fnt.Dispose()

                fnt = New Font(diaplayfont.FontFamily.Name, fontsize, diaplayfont.Style)

                rsize = TextRenderer.MeasureText(txt, fnt)

                ' The returned font is the first size whose measured width or height exceeds the
                ' target, and each smaller font tried is disposed on the next pass.
                If rsize.Width > newsize.Width OrElse rsize.Height > newsize.Height Then
                    Return fnt
                End If
                fontsize += 1
                ' Stops at 5000 points so a very large rectangle cannot loop without end.
                If fontsize > 5000 Then Return fnt

            Loop

        End Function
        ''' <summary>
        ''' Clears the cached font; it is disposed only for auto-sized labels, because a fixed-size
        ''' label holds the host's display font, which it does not own.
        ''' </summary>
        Public Sub Reset()
            If _font IsNot Nothing Then
                If _autotextsize Then _font.Dispose()

            End If
            _font = Nothing
            _rect_size = Nothing
        End Sub
        Dim _forecolor As Color = Color.Empty
        Public Overridable Property ForeColor() As Color
            Get
                ' An empty colour means the label follows the host's current ForeColor.
                If _forecolor = Color.Empty Then Return _tool.ForeColor
                Return _forecolor
            End Get
            Set(ByVal value As Color)
                If _forecolor = value Then Exit Property
                _forecolor = value


            End Set
        End Property
        Dim _backcolor As Color = Color.Empty
        ''' <summary>
        ''' An empty back colour means the rectangle is not filled before the text is drawn.
        ''' </summary>
        Public Overridable Property BackColor() As Color
            Get
                Return _backcolor
            End Get
            Set(ByVal value As Color)
                If _backcolor = value Then Exit Property
                _backcolor = value

            End Set
        End Property

        Dim _framecolor As Color = Color.Empty
        ''' <summary>
        ''' The frame colour applies only to the inner frame line; see Draw_Frame.
        ''' </summary>
        Public Overridable Property FrameColor() As Color
            Get
                Return _framecolor
            End Get
            Set(ByVal value As Color)
                If _framecolor = value Then Exit Property
                _framecolor = value


            End Set
        End Property
        Dim _textalign As System.Drawing.ContentAlignment
        ''' <summary>
        ''' Each of the nine ContentAlignment values maps to a vertical and horizontal
        ''' StringAlignment of the shared StringFormat; setting the same value again does nothing.
        ''' </summary>
        Public Overridable Property TextAlign() As System.Drawing.ContentAlignment
            Get
                Return _textalign
            End Get
            Set(ByVal value As System.Drawing.ContentAlignment)
                If _textalign = value Then Exit Property

                _textalign = value
                Select Case TextAlign
                    Case Drawing.ContentAlignment.BottomCenter
                        _stringformat.LineAlignment = StringAlignment.Far
                        _stringformat.Alignment = StringAlignment.Center
                    Case Drawing.ContentAlignment.BottomLeft
                        _stringformat.LineAlignment = StringAlignment.Far
                        _stringformat.Alignment = StringAlignment.Near
                    Case Drawing.ContentAlignment.BottomRight
                        _stringformat.LineAlignment = StringAlignment.Far
                        _stringformat.Alignment = StringAlignment.Far
                    Case Drawing.ContentAlignment.MiddleCenter
                        _stringformat.LineAlignment = StringAlignment.Center
                        _stringformat.Alignment = StringAlignment.Center
                    Case Drawing.ContentAlignment.MiddleLeft
                        _stringformat.LineAlignment = StringAlignment.Center
                        _stringformat.Alignment = StringAlignment.Near
                    Case Drawing.ContentAlignment.MiddleRight
                        _stringformat.LineAlignment = StringAlignment.Center
                        _stringformat.Alignment = StringAlignment.Far
                    Case Drawing.ContentAlignment.TopCenter
                        _stringformat.LineAlignment = StringAlignment.Near
                        _stringformat.Alignment = StringAlignment.Center
                    Case Drawing.ContentAlignment.TopLeft
                        _stringformat.LineAlignment = StringAlignment.Near
                        _stringformat.Alignment = StringAlignment.Near
                    Case Drawing.ContentAlignment.TopRight
                        _stringformat.LineAlignment = StringAlignment.Near
                        _stringformat.Alignment = StringAlignment.Far
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Created as a field initialiser, so it already exists when the constructor sets
        ''' TextAlign.
        ''' </summary>
        Dim _stringformat As New StringFormat
        Public Overridable ReadOnly Property StringFormat() As System.Drawing.StringFormat
            Get
                Return _stringformat
            End Get
        End Property


        ''' <summary>
        ''' The value is drawn before the frame, so the frame lines stay on top of any background
        ''' fill.
        ''' </summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal displayfont As System.Drawing.Font)
            Draw_Value(g, displayfont)
            Draw_Frame(g, displayfont)
        End Sub
        Public Sub Draw_Value(ByVal g As System.Drawing.Graphics, ByVal displayfont As System.Drawing.Font)

            ' Labels with empty text, such as the corners in the waiting state, draw no value.
            If Text("") = "" Then Exit Sub

            NewFont(g, displayfont)
            If _font Is Nothing Then Exit Sub

            If BackColor <> Color.Empty Then
                Using br As New SolidBrush(BackColor)
                    g.FillRectangle(br, Rect)
                End Using
            End If

            If ForeColor <> Color.Empty Then
                Using br As New SolidBrush(ForeColor)
                    ' The prefix is Nothing for every label made here, so the output is the text
                    ' alone.
                    g.DrawString(String.Format("{0}{1}", SelectedNumber, Text("")), _font, br, Rect, StringFormat)
                End Using
            End If

        End Sub
        ''' <summary>
        ''' Always draws a dark grey outer line on the rectangle and a second line one pixel inside
        ''' it, in FrameColor when one is set and in grey otherwise.
        ''' </summary>
        Public Sub Draw_Frame(ByVal g As System.Drawing.Graphics, ByVal displayfont As System.Drawing.Font)
            If FrameColor <> Color.Empty Then

                Using pn As New Pen(FrameColor)
                    g.DrawRectangle(Pens.DarkGray, Rect)
                    Dim r As Rectangle = Rect
                    r.Inflate(-1, -1)
                    g.DrawRectangle(pn, r)

                End Using

            Else
                g.DrawRectangle(Pens.DarkGray, Rect)
                Dim r As Rectangle = Rect
                r.Inflate(-1, -1)
                g.DrawRectangle(Pens.Gray, r)

            End If
        End Sub
    End Class
    Friend _label_LT As Label
    Friend _label_LB As Label
    Friend _label_RT As Label
    Friend _label_RB As Label
    Friend _label_L_ As Label
    Friend _label_R_ As Label
    Friend _label_vl As Label
    ''' <summary>
    ''' Creates the seven labels: six fixed-size labels centred and the value label right-aligned
    ''' and auto-sized; _labels fixes the order in which they are coloured and drawn.
    ''' </summary>
    Friend Sub ctrLabels()
        ' PictureBox2's width sets the width of _label_R_ in ResizeDrawRects.
        PictureBox2.Width = 0
        _label_LT = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_LB = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_RT = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_RB = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_L_ = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_R_ = New Label(Me, Drawing.ContentAlignment.MiddleCenter, False)
        _label_vl = New Label(Me, Drawing.ContentAlignment.MiddleRight, True)
        _labels = New Label() {_label_LT, _label_LB, _label_RT, _label_RB, _label_vl, _label_L_, _label_R_}


    End Sub


    ''' <summary>
    ''' Latest presenting data, holding the parameter range and source; Nothing until presenting
    ''' data arrives and again after Display__QueueParameterTaskRequired.
    ''' </summary>
    Dim _eP As PresentingDataEventArgs
    ''' <summary>
    ''' Latest accepted read result; its value and masked flag drive the value text and
    ''' ThresholdColor.
    ''' </summary>
    Dim _eR As ReadParameterCompletedEventArgs
#End Region


   ''' <summary>
   ''' Exposes the value label's alignment as the control's; before ctrLabels has run it reads as
   ''' TopLeft and ignores assignments.
   ''' </summary>
   Public Overridable Shadows Property TextAlign() As System.Drawing.ContentAlignment
        Get
            If _label_vl Is Nothing Then Return ContentAlignment.TopLeft
            Return _label_vl.TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            If _label_vl Is Nothing Then Exit Property
            _label_vl.TextAlign = value
        End Set
    End Property
    ''' <summary>
    ''' ForeColor is the fallback text colour of every label whose own ForeColor is empty.
    ''' </summary>
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value
        End Set
    End Property
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

#End Region
   
   
#Region "User/Mask-Thresholds"
    ''' <summary>
    ''' The user thresholds live in the threshold settings as whole numbers: the setters round with
    ''' CInt, so 12.6 is stored as 13.
    ''' </summary>
    Public Overridable Property ThresholdUserHotValue() As Single
        Get
            Return Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotValue
        End Get
        Set(ByVal value As Single)
            Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotValue = CInt(value)
        End Set
    End Property
    Public Overridable Property ThresholdUserCldValue() As Single
        Get
            Return Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldValue
        End Get
        Set(ByVal value As Single)
            Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldValue = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' The hysteresis bands lie around each threshold; cold 20 with hysteresis 5 spans 15 to 25,
    ''' hot 100 with hysteresis 5 spans 95 to 105.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserCldValMax() As Single
        Get
            Return ThresholdUserCldValue + ThresholdUserCldHyst
        End Get
    End Property
    ''' <summary>
    ''' True only for a 0..1 range; ThresholdColor then skips hysteresis so each reading takes its
    ''' band colour directly.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdDigitalLowHigh() As Boolean
        Get
            If ThresholdMaximum <> 1 Then Return False
            If ThresholdMinimum <> 0 Then Return False
            Return True

        End Get
    End Property
    Public Overridable ReadOnly Property ThresholdUserCldValMin() As Single
        Get
            Return ThresholdUserCldValue - ThresholdUserCldHyst
        End Get
    End Property
    Public Overridable ReadOnly Property ThresholdUserHotValMax() As Single
        Get
            Return ThresholdUserHotValue + ThresholdUserHotHyst
        End Get
    End Property
    ''' <summary>
    ''' The hot and cold colours come from the trackbar's selected palette, the same palette
    ''' ThresholdColor uses.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserHotColor() As Color
        Get
            Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot
        End Get

    End Property
    Public Overridable ReadOnly Property ThresholdUserCldColor() As Color
        Get
            Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld

        End Get

    End Property
    Public Overridable ReadOnly Property ThresholdUserHotValMin() As Single
        Get
            Return ThresholdUserHotValue - ThresholdUserHotHyst
        End Get
    End Property
    ''' <summary>
    ''' Hysteresis widths are stored rounded to whole numbers like the thresholds, and 0 turns
    ''' hysteresis off for that side.
    ''' </summary>
    Public Overridable Property ThresholdUserHotHyst() As Single
        Get
            Return Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotHyst
        End Get
        Set(ByVal value As Single)
            Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotHyst = CInt(value)
        End Set
    End Property
    Public Overridable Property ThresholdUserCldHyst() As Single
        Get
            Return Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldHyst
        End Get
        Set(ByVal value As Single)
            Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldHyst = CInt(value)
        End Set
    End Property
    Dim _thresholdinitialized As Boolean
    ''' <summary>
    ''' Starts False and is set on the first presenting data, which is when the user thresholds are
    ''' first seeded or kept.
    ''' </summary>
    Public Overridable Property ThresholdInitialized() As Boolean
        Get
            Return _thresholdinitialized
        End Get
        Set(ByVal value As Boolean)
            _thresholdinitialized = value
        End Set
    End Property

#End Region

#Region "ParameterHeader Threshold Parameters"

    ''' <summary>
    ''' The range maximum comes from the presenting data's unmasked maximum text; without presenting
    ''' data or when the text does not parse, 5000 is used.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdMaximum() As Single
        Get
            Dim t As Single
            If _eP Is Nothing Then Return 5000
            If Not Single.TryParse(_eP.ParameterData.UnmaskedMaximum, t) Then
                Return 5000
            Else
                Return t
            End If
        End Get
    End Property
    ''' <summary>
    ''' Likewise the minimum falls back to -300 without presenting data or when its text does not
    ''' parse.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdMinimum() As Single
        Get
            Dim t As Single
            If _eP Is Nothing Then Return -300
            If Not Single.TryParse(_eP.ParameterData.UnmaskedMinimum, t) Then
                Return -300
            Else
                Return t
            End If
        End Get
    End Property

#End Region

#Region "Read value in parameter"
    ''' <summary>
    ''' The read value as a number, or 0 when there is no read or its text does not parse.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdReadValue() As Single
        Get
            Dim t As Single
            If _eR Is Nothing Then Return 0
            If Not Single.TryParse(_eR.ParameterReadValue, t) Then
                Return 0
            Else
                Return t
            End If
        End Get
    End Property
#End Region


#Region "Threshold Colors"
    ''' <summary>
    ''' Highlights the value label only for a masked read whose header is the one selected in the
    ''' device collection, using that header's ForeLigthColor.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdBackColor() As Color
        Get
            If _eR IsNot Nothing AndAlso _eR.ParameterReadValueMasked Then
                If PresentedParameterHeader Is Nothing Then Return Color.Empty

                If Presentation.DeviceCollection Is Nothing Then Return Color.Empty
                ' Reference equality: the header must be the same object as the collection's
                ' selected header.
                If PresentedParameterHeader Is Presentation.DeviceCollection.SelectedParameterHeader Then
                    Return PresentedParameterHeader.ForeLigthColor
                End If
            End If
            Return Color.Empty

        End Get
    End Property

    ''' <summary>
    ''' Each state property compares a freshly computed ThresholdColor with one palette colour, so
    ''' at most one of the two is True.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdUserCldState() As Boolean
        Get
            Return (ThresholdColor = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld)
        End Get
    End Property
    Public Overridable ReadOnly Property ThresholdUserHotState() As Boolean
        Get
            Return (ThresholdColor = DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot)
        End Get
    End Property

    ''' <summary>
    ''' Chooses the value colour from the read value and the user thresholds, keeping the previous
    ''' colour while the value stays inside a hysteresis band.
    ''' </summary>
    Public Overridable ReadOnly Property ThresholdColor() As Color
        Get
            Try


                ' Same gate as in OnPrint_DALDATOR. A reading is coloured only when presenting
                ' data and a read result both exist, the source is alive, the header is known and
                ' the masked flag of the read matches the current setting.
                If _eP IsNot Nothing Then
                    If _eR Is Nothing Then GoTo go0
                    If _eR.SourceObject.IsDisposed Then GoTo go0
                    If PresentedParameterHeader Is Nothing Then GoTo go0
                    If _eR.ParameterReadValueMasked <> Settings.Masked Then GoTo go0
                    GoTo go1

                End If
go0:

                Return Color.Empty
go1:
                ' A non-measurable parameter is never coloured.
                If _eR.ParameterData.Measurable = False Then Return Color.Empty


                ' A masked read takes the header's ForeColor instead of a threshold colour.
                If _eR.ParameterReadValueMasked Then
                    If PresentedParameterHeader Is Nothing Then
                        Return Color.Empty
                    Else
                        Return PresentedParameterHeader.ForeColor
                    End If
                End If
                ' Only the Actual property is judged against thresholds; any other property is
                ' shown in the palette's good colour.
                If PresentedParameterProperty <> ParameterProperty.Actual Then
                    Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorGood
                End If

                Dim threshold_user_cld_min_w_hyst_value As Single
                Dim threshold_user_hot_min_w_hyst_value As Single

                Dim threshold_read_value As Single
                ' A read value that does not parse yields no colour.
                If Single.TryParse(_eR.ParameterReadValue, threshold_read_value) Then
                    threshold_user_hot_min_w_hyst_value = ThresholdUserHotValue
                    threshold_user_cld_min_w_hyst_value = ThresholdUserCldValue

                    Dim threshold_digital_low_high As Boolean = ThresholdDigitalLowHigh
                    ' The cases are tested in order, so a value at or above hot is hot even when
                    ' cold is set equal to or above it.
                    Select Case threshold_read_value
                        Case Is >= threshold_user_hot_min_w_hyst_value
                            ' Hot with hysteresis: hot 100, hyst 5, max 200 and a previous good
                            ' colour; a reading of 103 keeps the good colour, while 106 or a
                            ' digital range switches to hot.
                            If Not threshold_digital_low_high AndAlso _lastusedcolor <> Color.Empty AndAlso ThresholdUserHotValMax <> ThresholdUserHotValMin AndAlso threshold_read_value <= ThresholdUserHotValMax AndAlso threshold_read_value >= ThresholdUserHotValMin AndAlso threshold_read_value < ThresholdMaximum Then

                                Return _lastusedcolor
                            Else
                                Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorHot
                            End If
                        Case Is <= threshold_user_cld_min_w_hyst_value
                            ' Cold mirrors hot: cold 20, hyst 5, min 0, previous good colour; a
                            ' reading of 17 stays good and 14 turns cold; readings at the minimum
                            ' always turn cold.
                            If Not threshold_digital_low_high AndAlso _lastusedcolor <> Color.Empty AndAlso ThresholdUserCldValMax <> ThresholdUserCldValMin AndAlso threshold_read_value <= ThresholdUserCldValMax AndAlso threshold_read_value >= ThresholdUserCldValMin AndAlso threshold_read_value > ThresholdMinimum Then
                                'le and ge
                                Return _lastusedcolor
                            Else
                                Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorCld
                            End If
                        Case Else
                            ' Between the thresholds the previous colour is kept near either band:
                            ' cold 20 and hot 100 with hysteresis 5, a cold reading that rises to
                            ' 24 stays cold and one at 26 becomes good.
                            If Not threshold_digital_low_high AndAlso _lastusedcolor <> Color.Empty Then
                                If threshold_read_value <= ThresholdUserCldValMax OrElse threshold_read_value >= ThresholdUserHotValMin Then
                                    'le and ge
                                    Return _lastusedcolor
                                End If
                            End If
                            Return DoubleTrackbar1.Thresholds.SelectedColorPalette.ColorGood
                    End Select

                Else
                    Return Color.Empty
                End If
            Finally
                _lastusedcolor = ThresholdColor
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Colour from the previous evaluation; empty at start, so the first reading takes its plain
    ''' band colour.
    ''' </summary>
    Dim _lastusedcolor As Color = Color.Empty
#End Region

#Region "Extensions"

   

#Region "TrtTip Info"

    ''' <summary>
    ''' Created in ctr and filled by the PresentingData handler below.
    ''' </summary>
    Dim _tooltip As ToolTip

    ''' <summary>
    ''' PresentingData may be raised off the UI thread, so the tooltip is built through a blocking
    ''' Invoke.
    ''' </summary>
    Private Sub _tool_PresentingData(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Interfaces.RaiseEventArgs) Handles Me.PresentingData
        Me.Invoke(New ThreadStart(AddressOf _tool_PresentingData_handler))
    End Sub
    ''' <summary>
    ''' Shows WAIT ... until a header is known, then lists channel, name, description, device or
    ''' sensor, and range.
    ''' </summary>
    Private Sub _tool_PresentingData_handler()
        If PresentedParameterHeader Is Nothing Then
            _tooltip.SetToolTip(Me, "WAIT ...")
            Exit Sub
        End If
        Dim txt As String = ""

        ' The channel line appears only for selected numbers above zero.
        If PresentedParameterHeader.SelectedNumber > 0 Then
            txt &= String.Format("Channel: #{0}", PresentedParameterHeader.SelectedNumber) & vbCrLf
        End If

        txt &= String.Format("Name: {0}", PresentedParameterHeader.FullName)

        ' The description is added only when it differs from the full name, so the two lines never
        ' repeat.
        If PresentedParameterHeader.FullName <> PresentedParameterHeader.Description Then
            txt &= vbCrLf & String.Format("Info: {0}", PresentedParameterHeader.Description)
        End If

        txt &= vbCrLf

        ' For a sensor both the owning device and the sensor are named; otherwise only the source
        ' object.
        If PresentedParameterHeader.SourceObject.IsSensor Then
            txt &= vbCrLf & String.Format("Device: {0}", PresentedParameterHeader.SourceObject.ToSensor.Device.ToString)
            txt &= vbCrLf & String.Format("Sensor: {0}", PresentedParameterHeader.SourceObject.ToSensor.ToString)

        Else
            txt &= vbCrLf & String.Format("Device: {0}", PresentedParameterHeader.SourceObject.ToString)

        End If

        ' The range section is left out when the range text is empty.
        If PresentedParameterHeader.ToParameterData.RangeText <> "" Then

            txt &= vbCrLf & vbCrLf & String.Format("Range: {0}", vbCrLf & PresentedParameterHeader.ToParameterData.RangeText)
        End If

        _tooltip.SetToolTip(Me, txt)

    End Sub

#End Region
#End Region
End Class
End Namespace
