' Drives a horizontal scroll bar that pages an IOsiControl back through its data by writing the
' bar's Value into the control's RangeXshiftShadow and refreshing it. setStateX derives Minimum,
' Maximum, LargeChange and SmallChange from channel 0 (RangeXshiftBase plus RangeX.Diff) and from
' a frozen start value. It detaches the ValueChanged handler while it writes, so its own updates
' are not sent back to the control. Paints of the linked control in the archive open modes resync
' the bounds unless a left-button drag on the bar is in progress. ShowNow and ShowStart jump to
' either end and align the zoom window with the matching edge.
Namespace DALDATOR.Framework.Core.Classes

    Public Class DaldatorOsiScrollBarHistory
        Inherits HScrollBar
        Implements DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty

#Region "DECLARATIONS"

        ''' <summary>
        ''' Same object as _osi, cast to Control, so its Paint event can be handled; it is set and
        ''' cleared together with _osi.
        ''' </summary>
        Private WithEvents _control As Control

        Private WithEvents _osi As DALDATOR.Framework.Core.INTERFACEs.IOsiControl

        ''' <summary>
        ''' Set during a paint while the left button is held over the bar, which keeps the bounds
        ''' frozen on later paints; cleared by OnMouseUp and on each left-button-down message.
        ''' </summary>
        Private _mouseButtons_left_detected As Boolean

        Private Const _const_WM_LBUTTONDOWN As String = "WM_LBUTTONDOWN"

        Private _isBusy_setStateX As Boolean
        ''' <summary>
        ''' Used as the scroll bar Minimum by setStateX; set by ShowStart and reset to 0 whenever
        ''' the linked control opens or closes.
        ''' </summary>
        Private _freezedPointStartValue As Integer

        Private _Language As DALDATOR.Framework.Core.INTERFACEs.ILanguage

#End Region

        Public Sub New()
            MyBase.New()

            ' With no control linked yet, this leaves the bar at Minimum 0, Maximum 0, LargeChange
            ' 1 and Value 0.
            setStateScrollBar()
            'Apply language
            PerformLanguageChanged()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Guards against a second dispose; setting the WithEvents fields to Nothing also
            ' detaches their event handlers.
            If Me.IsDisposed Then Return
            _osi = Nothing
            _control = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Public Sub SetOsiControl(value As DALDATOR.Framework.Core.INTERFACEs.IOsiControl)
            Try
                ' Even when the same control is passed again, the Finally block still runs and
                ' resets the bar and the shadow shift to -1.
                If _osi Is value Then Return
                _osi = value
                ' If value is not a Control this cast throws after _osi is already set, and the
                ' Finally still recalculates the bar.
                _control = CType(value, Control)
            Finally
                setStateScrollBar()
            End Try
        End Sub

        Private Sub Me_ValueChanged(sender As Object, e As System.EventArgs) Handles Me.ValueChanged
            ' Each user or code change of Value becomes the control's shadow shift, then the
            ' control repaints with it.
            setRangeXshiftShadow(Me.Value)
            If _osi IsNot Nothing Then
                _osi.Refresh()
            End If
        End Sub

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            MyBase.WndProc(m)
            Dim wmstr As String = WM_Message.GetString(m)

            If wmstr = _const_WM_LBUTTONDOWN Then
                ' Each left-button-down message, after normal processing, clears the drag flag
                ' through OnMouseUp.
                OnMouseUp(Nothing)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            _mouseButtons_left_detected = False
        End Sub

        Private Sub _osi__Opened(sender As Object, e As System.EventArgs) Handles _osi._Opened, _osi._Closed
            ' Handles both Opened and Closed, so new or closed data never keeps an old frozen
            ' start as Minimum.
            _freezedPointStartValue = 0
        End Sub

        Private Sub _control_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles _control.Paint
            Select Case _osi.OpenMode
                Case DALDATOR.Framework.Core.Enums.OsiOpenMode.Archive, DALDATOR.Framework.Core.Enums.OsiOpenMode.ViewerArchive

                    If _osi.RangeXshiftShadowingVisible Then
                        Dim setLargeChangeMaximum As Boolean = True
                        Try

                            ' While the left button is held over the bar, the bounds stay put so a
                            ' drag is not disturbed. The Return still runs the Finally block, which
                            ' skips setStateScrollBarMaximum in this case.
                            If _mouseButtons_left_detected _
                               OrElse System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left AndAlso HScrollBarFocused Then
                                ' The flag stays set only when the bar can actually move
                                ' (ValueEnabled), so the freeze continues on later paints.
                                _mouseButtons_left_detected = ValueEnabled
                                setLargeChangeMaximum = False
                                Return
                            End If

                            Dim val_LargeChangeStart As Integer
                            ' The margin handed to MaximumCritical: 1 when Value is below
                            ' LargeChange - 1, else 10 percent of LargeChange, else LargeChange -
                            ' 1. For example LargeChange 50 and Value 100 gives CInt(500 / 100) =
                            ' 5; LargeChange 5 and Value 10 gives 4; LargeChange 50 and Value 20
                            ' gives 1.
                            If LargeChange - 1 > Value Then
                                'Overfolow verhindern, da bei minimum settings aprox -Int.MaxValue angezeigt werden, tatsaechlich aber nur -9900 harte physishce Datengrenze.
                                val_LargeChangeStart = 1
                            ElseIf LargeChange >= 10 Then
                                val_LargeChangeStart = CInt(LargeChange * 10 / 100)
                            Else
                                val_LargeChangeStart = LargeChange - 1
                            End If

                            If ScrollbarEx.MaximumCritical(Me, val_LargeChangeStart) Then
                                ' A full recalculation also resets Value and the shadow shift, so
                                ' the lighter bounds-only update in Finally is skipped.
                                setStateScrollBar()
                                setLargeChangeMaximum = False
                            End If

                        Finally
                            If setLargeChangeMaximum Then
                                ' Reached on every exit path except the two cleared cases; it
                                ' updates the bounds but leaves Value alone.
                                setStateScrollBarMaximum()
                            End If
                        End Try
                    End If
            End Select
        End Sub

        Public Sub ShowNow()
            'Show now werden auch diese Punkt betrachtet, deren Zeitpunkt normal konnte wieder angezeit werden.
            RemoveHandler ValueChanged, AddressOf Me_ValueChanged
            ' Moving to the minimum with the handler detached makes the following assignment to
            ' the maximum a real change, so ValueChanged fires and pushes the shift to the
            ' control.
            Me.Value = ScrollbarEx.GetValueMin(Me)
            AddHandler ValueChanged, AddressOf Me_ValueChanged
            Me.Value = ScrollbarEx.GetValueMax(Me)
            ' After that, the shift is forced to -1, which is what MaximumReached and
            ' ShowNowEnabled read.
            setRangeXshiftShadow(-1)
            setState_xRangeZoom(HorizontalAlignment.Right)
        End Sub

        Public Sub ShowStart()
            RemoveHandler ValueChanged, AddressOf Me_ValueChanged
            ' Parking at the maximum silently means the jump to the start below raises
            ' ValueChanged whenever the start differs from the maximum.
            Me.Value = ScrollbarEx.GetValueMax(Me)
            AddHandler ValueChanged, AddressOf Me_ValueChanged
            Dim startValue = PointStartValue
            ' A start outside the current bounds leaves the bar at the maximum, with no freeze and
            ' no zoom change.
            If startValue > Me.Maximum Then
                Return
            ElseIf startValue < Me.Minimum Then
                Return
            End If
            Me.Value = CInt(startValue)
            ' Freezes the start so the next setStateX keeps it as Minimum.
            _freezedPointStartValue = Me.Value
            setState_xRangeZoom(HorizontalAlignment.Left)
        End Sub

        Public ReadOnly Property PointStartValue As Double
            Get
                Dim first_ramData = New DALDATOR.Framework.Core.Structures.OsiRamData(OsiControl, CType(-1, DALDATOR.Framework.Core.Enums.OsiRamPointsRange), False)

                ' A negative first-sample X is reported as 0.
                If first_ramData.RamFirstSample.X < 0 Then Return 0

                Dim absCursorFromFirstUnzoomedPoint = first_ramData.RamFirstSample.X - OsiControl.OsiChannel(0).RangeX.Min
                Return first_ramData.RamFirstSample.X
            End Get
        End Property

        Public ReadOnly Property ShowStartEnabled As Boolean
            Get
                Return PointStartValue <> Me.Value
            End Get
        End Property

        Public ReadOnly Property ShowNowEnabled As Boolean
            Get
                Return Not MaximumReached
            End Get
        End Property

        Public ReadOnly Property HistoryEnabled As Boolean
            Get
                If Not HistoryVisible Then Return False
                Return ValueEnabled
            End Get
        End Property

        Public ReadOnly Property HistoryVisible As Boolean
            Get
                Return _osi IsNot Nothing AndAlso _osi.OsiChannelCount > 0 AndAlso _osi.OsiChannel(0).RangeXshiftShadowingVisible
            End Get
        End Property

        Public ReadOnly Property MaximumReached As Boolean
            Get
                ' The shadow shift is -1 after ShowNow or any full recalculation.
                Return OsiControl.RangeXshiftShadow = -1
            End Get
        End Property

        Public ReadOnly Property MinimumReached As Boolean
            Get
                Return OsiControl.RangeXshiftShadow = 0
            End Get
        End Property

        Private Sub setState_xRangeZoom(direction As HorizontalAlignment)
            ' Only a zoomed view is moved. Left proceeds when the zoom Min is at or right of the
            ' pixel Min, Right when the zoom Max is at or left of the pixel Max; the shift is the
            ' distance to that edge. For example pixel Min 0 and zoom Min 40 give a shift of -40.
            If Not OsiControl.RangeXzoomed Then Return
            Dim out_Shift As Integer
            Select Case direction
                Case HorizontalAlignment.Left
                    out_Shift = CInt(OsiControl.RangeXpixel.Min - OsiControl.RangeXzoomPixel.Min)
                    If out_Shift > 0 Then Return
                Case HorizontalAlignment.Right
                    out_Shift = CInt(OsiControl.RangeXpixel.Max - OsiControl.RangeXzoomPixel.Max)
                    If out_Shift < 0 Then Return
                Case Else
                    Throw New System.ArgumentException(New System.ArgumentException().Message, "direction")
            End Select
            Dim buff_RangeXZoomPixel = OsiControl.RangeXzoomPixel
            buff_RangeXZoomPixel.Shift(out_Shift)

            ' The zoom range is applied only if the shifted edge now matches the pixel range
            ' exactly.
            Select Case direction
                Case HorizontalAlignment.Left
                    If buff_RangeXZoomPixel.Min <> OsiControl.RangeXpixel.Min Then Return
                Case HorizontalAlignment.Right
                    If buff_RangeXZoomPixel.Max <> OsiControl.RangeXpixel.Max Then Return
            End Select

            ' Refreshes only when SetRangeXzoomPixel reports True.
            If OsiControl.SetRangeXzoomPixel(buff_RangeXZoomPixel) Then
                OsiControl.Refresh()
            End If
        End Sub

        Private Sub setStateScrollBarMaximum()
            setStateX("setStateScrollBarMaximum")
        End Sub

        Private Sub setStateScrollBar()
            setStateX("setStateScrollBar")
        End Sub

        Private Sub setStateX(taskt As String)
            ' Only the full task resets the shadow shift and later sets Value; the Maximum task
            ' leaves both alone.
            If taskt = "setStateScrollBar" Then
                setRangeXshiftShadow(-1)
            End If

            Dim out_dimMin As Double
            Dim out_dimValue As Double

            Dim _osi = Me._osi
            Dim dimMax As Double
            Dim dimDim As Double
            Dim osiChannel As DALDATOR.Framework.Core.INTERFACEs.IOsiChannel = Nothing
            If _osi IsNot Nothing AndAlso _osi.OsiChannelCount > 0 Then
                osiChannel = _osi.OsiChannel(0)
            End If

            ' Without history (no channel, shadowing hidden, control closed or zero shift base)
            ' the bar falls back to Minimum 0, Maximum 0, LargeChange 1 and Value 0.
            If Not HistoryEnabled Then osiChannel = Nothing

            If osiChannel Is Nothing Then
                out_dimMin = 0
                dimDim = 1
                dimMax = 0
                out_dimValue = 0
            Else
                If taskt = "setStateScrollBarMaximum" Then
                    out_dimMin = _freezedPointStartValue
                Else
                    out_dimMin = _freezedPointStartValue 'für die Stabilität der Minimumgrenze ist die Eigenschaft RangeX.Min unzureichend, da sie oft bei Neuladungen der Daten aktualisiert werden muss.
                End If

                dimDim = osiChannel.RangeX.Diff
                ' The range runs from the frozen start to the shift base plus one visible span.
                ' For example a base of 500 and a Diff of 100 give Maximum 600.
                dimMax = osiChannel.RangeXshiftBase + dimDim

                ' Leaves the bar unchanged when Maximum would not fit in Integer, because the CInt
                ' calls below would overflow.
                If dimMax > Int32.MaxValue Then Return 'the max doubleValue to int32 is nearly the maximum possible size of the scrollbar, may the sql timestamps has been destroied during data archiving before.
                out_dimValue = ScrollbarEx.GetValueMax(CInt(out_dimMin), CInt(dimMax), CInt(dimDim))
                dimDim = ScrollbarEx.GetLargChangeMax(CInt(out_dimMin), CInt(dimMax), CInt(out_dimValue))
            End If

            'Critic positionsveranderungen(stepping) der scrollbar verhindern. Wegen Microsoft inkonsheten ist PerformStep() nicht geeignet.
            If dimDim < 0 OrElse out_dimMin > dimMax Then Return

            ' Keeps Value within [Minimum, Maximum] before it is assigned.
            If out_dimValue > dimMax Then out_dimValue = dimMax
            If out_dimValue < out_dimMin Then out_dimValue = out_dimMin

            ' Changing the bounds can make the bar raise ValueChanged; detaching here keeps those
            ' changes from reaching the control's shadow shift.
            RemoveHandler ValueChanged, AddressOf Me_ValueChanged

            Me.Minimum = CInt(out_dimMin)
            Me.Maximum = CInt(dimMax)
            Me.LargeChange = CInt(dimDim)
            ' SmallChange equals LargeChange, so arrow clicks move as far as page clicks.
            Me.SmallChange = CInt(dimDim)

            If taskt = "setStateScrollBar" Then
                Me.Value = CInt(out_dimValue)
            End If

            AddHandler ValueChanged, AddressOf Me_ValueChanged
        End Sub

        Private Sub setRangeXshiftShadow(value As Integer)
            If _osi Is Nothing Then Return
            _osi.SetRangeXshiftShadow(value)
        End Sub

        Private ReadOnly Property HScrollBarFocused As Boolean
            Get
                Dim point_mouse As Point = Me.PointToClient(MousePosition)
                ' The inner area leaves out a one-pixel border. For example Width 100 and Height
                ' 17 give a rectangle from (1,1) of size 98 by 15, which contains X from 1 to 98.
                Dim area_focus As Rectangle = New Rectangle(1, 1, Me.Width - 1 - 1, Me.Height - 1 - 1)
                Return area_focus.Contains(point_mouse)
            End Get
        End Property

        Public ReadOnly Property OsiControl As INTERFACEs.IOsiControl
            Get
                Return _osi
            End Get
        End Property

        Public ReadOnly Property ValueEnabled As Boolean
            Get
                If _osi Is Nothing Then Return False
                If Not _osi.IsOpen Then Return False
                ' A bar on an open control can move only when channel 0 has a positive shift base.
                Return _osi.OsiChannel(0).RangeXshiftBase > 0
            End Get
        End Property

#Region "Language property"

        Private Sub DaldatorPointStreamTrendViewerExplorer__LanguageChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        End Sub

        Public Event _LanguageChanged As DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty._LanguageChanged

        <DebuggerNonUserCode()>
        Public Sub PerformLanguageChanged() Implements DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty.PerformLanguageChanged
            ' Raises the event with the current language even if it did not change; the
            ' constructor uses this to apply the initial state.
            OnLanguageChanged(New DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs(Language))
        End Sub

        Public Sub SetLanguage(value As DALDATOR.Framework.Core.INTERFACEs.ILanguage) Implements DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty.SetLanguage
            ' The event is raised only when a different reference is passed.
            If _Language IsNot value Then
                _Language = value
                OnLanguageChanged(New DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs(value))
            End If
        End Sub

        <DebuggerNonUserCode()>
        Protected Overridable Sub OnLanguageChanged(e As DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub

        Public ReadOnly Property Language As DALDATOR.Framework.Core.INTERFACEs.ILanguage Implements DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty.Language
            <DebuggerNonUserCode()>
            Get
                Return _Language
            End Get
        End Property

#End Region 'Language property

    End Class

End Namespace
