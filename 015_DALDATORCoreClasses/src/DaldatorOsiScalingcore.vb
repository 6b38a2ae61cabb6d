' Keeps an axis scale (X or Y, fixed at construction) in step with a linked IOsiControl and lets
' the user change that control's ranges from the scale. Each Paint of the linked control runs
' tryRefresh, which pulls fresh ScalingData through GetScalingData, caches it in _scalingData,
' copies the control's padding and repaints. This control's Paint handler then pushes the cached
' data into the inherited range setters and draws the scale, with edit icons added on top. A click
' in the top or bottom label strip opens two text boxes for the new maximum and minimum, which are
' applied to the linked control when accepted. A left-button drag (MouseDown, MouseMove,
' setMouseRange__X__Y, setMouseRangeY) shifts or spreads the range, and on X it can also move the
' zoom window or a bound history scroll bar.
Imports DALDATOR.Core.Controls
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures
Imports System.Threading
Imports DALDATOR.Core.CustomTypes
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Imports DALDATOR.Core
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design

Partial Public MustInherit Class DaldatorOsiScalingcore
   Inherits DaldatorCarSystemControl


   ''' <summary>
   ''' Height of one Y range label, taken once in newInput; TopRect and BottomRect use this cached
   ''' value as the height of their hit strips.
   ''' </summary>
   Private _LabelSize As Size
   Private _Visible As Boolean
   ''' <summary>
   ''' Shown and hidden by hand from OnMouseMove and OnMouseLeave rather than bound to a control;
   ''' disposed in the Disposed handler.
   ''' </summary>
   Private _toolTip As ToolTip
   ''' <summary>
   ''' Set when the tooltip for the middle area has been shown, so it appears once per entry into
   ''' that area instead of on every mouse move; cleared on entering a label strip, on leaving the
   ''' control and on a language change.
   ''' </summary>
   Private _mouseScaleInfoShown As Boolean
   ''' <summary>
   ''' Icon that drawEditImages paints into the top and bottom label strips.
   ''' </summary>
   Private _EditImage As Bitmap

   ''' <summary>
   ''' Tooltip texts; the language handler fills them with English defaults and then with
   ''' translations where the language provides them.
   ''' </summary>
   Protected _msgScalingUpperRangeInfo As String
   Protected _msgScalingLowRangeInfo As String
   Protected _msgMouseScaleMove As String
   Protected _msgMouseScaleSpread As String

   ''' <summary>
   ''' When one of these is False, the matching strip property returns an empty rectangle, so
   ''' hovering there never counts as the strip, and no edit icon is drawn there.
   ''' </summary>
   Private _topRectVisible As Boolean
   Private _bottomRectVisible As Boolean
   ''' <summary>
   ''' Raw flag; the RangeMouseAccessable getter also reports True whenever history shifting is
   ''' enabled, whatever this field holds.
   ''' </summary>
   Private _rangeMouseAccessable As Boolean
   Private _rangeZoomMouseAccessable As Boolean

   ''' <summary>
   ''' Runs from the constructor after _axis is set. The text boxes must exist before anything that
   ''' can show or hide them runs.
   ''' </summary>
   Private Sub newInput()
      Me._toolTip = New ToolTip

      ' Measured once, so the strip height does not follow later font changes.
      Me._LabelSize = GetRangeYlabelSize(Size.Empty)
      Me._EditImage = My.Resources.Edit_8

      Me.ctrInput()

      Me.TopRectVisible = True
      Me.BottomRectVisible = True
      Me.RangeMouseAccessable = True
      Me.RangeZoomMouseAccessable = True

      Me.PerformLanguageChanged()

   End Sub

   ''' <summary>
   ''' Defaults are assigned first and then passed to Language.Get as the fallback, so any key the
   ''' language lacks keeps its English text.
   ''' </summary>
   Private Sub Me__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
      Me._msgScalingUpperRangeInfo = "Click to set new maximum scale"
      Me._msgScalingLowRangeInfo = "Click to set new minimum scale"
      Me._msgMouseScaleMove = "Use Mouse+Left to shift the minimum and maximum scale"
      Me._msgMouseScaleSpread = "Use Mouse+Left+Ctrl to spread or shrink minimum or maximum scale"

      ' Without a language, the English defaults stay.
      If Not e.Language Is Nothing Then
         Me._msgScalingUpperRangeInfo = e.Language.Get(Translate.TTInfoScalingUpperRange_L29, Me._msgScalingUpperRangeInfo)
         Me._msgScalingLowRangeInfo = e.Language.Get(Translate.TTInfoScalingLowRange_L30, Me._msgScalingLowRangeInfo)
         Me._msgMouseScaleMove = e.Language.Get(Translate.TTInfoMouseScaleMove_L19, Me._msgMouseScaleMove)
         Me._msgMouseScaleSpread = e.Language.Get(Translate.TTInfoMouseScaleSpread_L20, Me._msgMouseScaleSpread)
      End If

      ' Clearing the shown flags makes the next mouse move show the tooltip again, now in the new
      ' language.
      Me._TopInputShown = False
      Me._BottomInputShown = False
      Me._mouseScaleInfoShown = False
   End Sub

   ''' <summary>
   ''' Draws the base Y scale first so the edit icons land on top of it.
   ''' </summary>
   Public Overrides Sub DrawScalingY(ByVal foreColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, Optional ByVal grids() As Double = Nothing, Optional ByVal tickOption As Enums.ScalingTickOption = Enums.ScalingTickOption.Near, Optional ByVal vTextAlign As System.Drawing.ContentAlignment = System.Drawing.ContentAlignment.MiddleCenter)
      MyBase.DrawScalingY(foreColor, backColor, grids, tickOption, vTextAlign)
      Me.drawEditImages()
   End Sub

   ''' <summary>
   ''' Same as the Y override: scale first, then the edit icons on top.
   ''' </summary>
   Public Overrides Sub DrawScalingX(ByVal foreColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, Optional ByVal grids() As Double = Nothing, Optional ByVal tickOption As Enums.ScalingTickOption = Enums.ScalingTickOption.Near, Optional ByVal vTextAlign As System.Drawing.ContentAlignment = System.Drawing.ContentAlignment.MiddleCenter)
      MyBase.DrawScalingX(foreColor, backColor, grids, tickOption, vTextAlign)
      Me.drawEditImages()
   End Sub

   ''' <summary>
   ''' Paints the edit icon into each visible label strip. Nothing is drawn while a clip is being
   ''' copied, so copied images carry no icons. Nothing is drawn either when the range spans less
   ''' than 1 unit, which covers the 0..0 range GetScalingData sets when the linked control has no
   ''' channels.
   ''' </summary>
   Private Sub drawEditImages()
      If Me.CopyingClip Then
         Return
      End If
      If Me._scalingData.Range.Diff < 1 Then
         Return
      End If

      Dim topRect As Rectangle = Me.TopRect
      Dim bottomRect As Rectangle = Me.BottomRect
      ' Offset of the icon from the strip corner: 2 px in, 4 px down.
      Dim location As New Point(2, 4)

      ' Unique Zero puts the icon at the right end of the strip. For example, a strip 60 px wide
      ' and an icon 8 px wide give x = 60 - 8 - 2 = 50. Every other group puts it at the strip's
      ' left corner plus the offset.
      Select Case Me.Unique
         Case Enums.UniqueState.Zero
            If Me.TopRectVisible Then
               Me.g.DrawImage(Me._EditImage, New Point(topRect.Width - Me._EditImage.Width - location.X, topRect.Location.Y + location.Y))
            End If
            If Me.BottomRectVisible Then
               Me.g.DrawImage(Me._EditImage, New Point(bottomRect.Width - Me._EditImage.Width - location.X, bottomRect.Location.Y + location.Y))
            End If
         Case Else
            If Me.TopRectVisible Then
               Me.g.DrawImage(Me._EditImage, topRect.Location + location)
            End If
            If Me.BottomRectVisible Then
               Me.g.DrawImage(Me._EditImage, bottomRect.Location + location)
            End If
      End Select

   End Sub

   ''' <summary>
   ''' Hover logic with three zones: the top strip, the bottom strip and the rest. Entering a zone
   ''' sets its flag, shows that zone's tooltip once and clears the other flags, so moving back into
   ''' a zone shows its tooltip again. The top and bottom flags also decide which box ToggelInput
   ''' opens on mouse up, so they must match the pointer's current zone.
   ''' </summary>
   Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseMove(e)

      Dim labelSize As Size = Me.GetRangeYlabelSize(Size.Empty)
      Dim location As Point = Me.PointToClient(MousePosition)
      Using g As Graphics = Me.CreateGraphics
         Using b As New SolidBrush(Color.FromArgb(100, _scalingData.ForeColor))
            ' An empty rectangle from a hidden strip contains no point, so a hidden strip never
            ' matches.
            If Me.TopRect.Contains(location) Then
               Me.Cursor = Cursors.Hand
               If Not Me._TopInputShown Then
                  Me._TopInputShown = True
                  Me._toolTip.Hide(Me)
                  If Me.TopRectVisible Then
                     If Not String.IsNullOrEmpty(Me._msgScalingUpperRangeInfo) Then
                        Me._toolTip.Show(Me._msgScalingUpperRangeInfo, Me)
                     End If
                  End If
               End If

               Me._mouseScaleInfoShown = False
               Me._BottomInputShown = False
            ElseIf Me.BottomRect.Contains(location) Then
               Me.Cursor = Cursors.Hand
               If Not Me._BottomInputShown Then
                  Me._BottomInputShown = True
                  Me._toolTip.Hide(Me)
                  If Me.BottomRectVisible Then
                     If Not String.IsNullOrEmpty(Me._msgScalingLowRangeInfo) Then
                        Me._toolTip.Show(Me._msgScalingLowRangeInfo, Me)
                     End If
                  End If
               End If

               Me._mouseScaleInfoShown = False
               Me._TopInputShown = False
            Else
               ' The hand cursor set in MouseDown stays while the left button is held, so a drag
               ' that leaves the strips keeps it.
               If MouseButtons <> Windows.Forms.MouseButtons.Left Then
                  Me.Cursor = Cursors.Default
               End If
               If Not Me._mouseScaleInfoShown Then
                  Me._mouseScaleInfoShown = True
                  Me._toolTip.Hide(Me)

                  Dim enabled As Boolean = Me.RangeMouseAccessable
                  Dim zoomable As Boolean = Me.RangeZoomMouseAccessable
                  ' A drag while this axis is zoomed only shifts, so only the move hint is shown
                  ' then. Unzoomed with both kinds of access, the move and spread hints are shown
                  ' together. With zoom access but no range access, an empty tooltip is shown.
                  ' With range access but no zoom access, nothing is shown.
                  If enabled OrElse zoomable Then
                     If zoomable AndAlso Me._axis = Enums.Axis.X AndAlso Not Me._osi Is Nothing AndAlso Me._osi.RangeXzoomed Then
                        Me._toolTip.Show(Me._msgMouseScaleMove, Me)
                     ElseIf zoomable AndAlso Me._axis = Enums.Axis.Y AndAlso Not Me._osi Is Nothing AndAlso Me._osi.RangeYzoomed Then
                        Me._toolTip.Show(Me._msgMouseScaleMove, Me)
                     Else
                        If Not enabled Then
                           Me._toolTip.Show(String.Empty, Me)
                        Else
                           If enabled Then
                              If zoomable Then
                                 Me._toolTip.Show(Me._msgMouseScaleMove & ControlChars.NewLine & Me._msgMouseScaleSpread, Me)
                              End If
                           End If
                        End If
                     End If
                  End If
               End If

               Me._BottomInputShown = False
               Me._TopInputShown = False
            End If
         End Using
      End Using
   End Sub

   ''' <summary>
   ''' Clearing all zone flags means that after re-entering, the next move shows a tooltip again,
   ''' and a mouse up no longer opens an edit box until the pointer is back over a strip.
   ''' </summary>
   Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
      MyBase.OnMouseLeave(e)

      Me._BottomInputShown = False
      Me._TopInputShown = False
      Me._mouseScaleInfoShown = False
      Me._toolTip.Hide(Me)

   End Sub

   ''' <summary>
   ''' Top hit strip: 1 px inside the carsys bounds on the left and top, one label high. For
   ''' example, bounds (0,10,50,200) with a label height of 14 give (1,11,49,14).
   ''' </summary>
   Private ReadOnly Property TopRect() As Rectangle
      Get
         If Not Me.TopRectVisible Then
            Return Nothing
         End If
         Dim carSysBounds As Rectangle = Me.CarSysBounds
         Dim rect As New Rectangle(carSysBounds.Left + 1, carSysBounds.Top + 1, carSysBounds.Width - 1, Me._LabelSize.Height)
         Return rect
      End Get
   End Property

   ''' <summary>
   ''' Bottom hit strip, ending at the bounds' bottom edge. For example, bounds (0,10,50,200) have
   ''' Bottom 210 and, with a label height of 14, give (1,196,49,14).
   ''' </summary>
   Private ReadOnly Property BottomRect() As Rectangle
      Get
         If Not Me.BottomRectVisible Then
            Return Nothing
         End If
         Dim carSysBounds As Rectangle = Me.CarSysBounds
         Dim rect As New Rectangle(carSysBounds.Left + 1, carSysBounds.Bottom - Me._LabelSize.Height, carSysBounds.Width - 1, Me._LabelSize.Height)
         Return rect
      End Get
   End Property

   ''' <summary>
   ''' The setter only stores the flag and does not repaint; the change shows on the next paint.
   ''' </summary>
   Public Property TopRectVisible() As Boolean
      <DebuggerNonUserCode()>
      Get
         Return Me._topRectVisible
      End Get
      Set(ByVal value As Boolean)
         If Me._topRectVisible = value Then
            Return
         End If
         Me._topRectVisible = value
      End Set
   End Property

   Public Property BottomRectVisible() As Boolean
      <DebuggerNonUserCode()>
      Get
         Return Me._bottomRectVisible
      End Get
      Set(ByVal value As Boolean)
         If Me._bottomRectVisible = value Then
            Return
         End If
         Me._bottomRectVisible = value
      End Set
   End Property

   ''' <summary>
   ''' Reports True when the flag is set or when history shifting is enabled. Setting False
   ''' therefore does not block drags on an online X scale that has a bound history scroll bar.
   ''' </summary>
   Public Property RangeMouseAccessable() As Boolean
      <DebuggerNonUserCode()>
      Get
         If Not Me._rangeMouseAccessable AndAlso Not Me.historyShiftingEnabled Then
            Return False
         End If
         Return True
      End Get
      Set(ByVal value As Boolean)
         If Me._rangeMouseAccessable = value Then
            Return
         End If
         Me._rangeMouseAccessable = value
      End Set
   End Property

   ''' <summary>
   ''' Governs drags while this axis is zoomed (see IsMouseAccessable) and picks the tooltip text in
   ''' OnMouseMove.
   ''' </summary>
   Public Property RangeZoomMouseAccessable() As Boolean
      <DebuggerNonUserCode()>
      Get
         Return Me._rangeZoomMouseAccessable
      End Get
      Set(ByVal value As Boolean)
         If Me._rangeZoomMouseAccessable = value Then
            Return
         End If
         Me._rangeZoomMouseAccessable = value
      End Set
   End Property


#Region "editbox"

   ''' <summary>
   ''' ShowInputs loads the top box with the range maximum and the bottom box with the minimum;
   ''' AcceptInputs reads them back in that order.
   ''' </summary>
   Private WithEvents _TextBoxInput_Top As InputTextBox
   Private WithEvents _TextBoxInput_Btm As InputTextBox

   ''' <summary>
   ''' Raised while this code moves focus, cancels or accepts the boxes itself, so the boxes' own
   ''' LostFocus, Accepted and edit-end events do not call back into hiding or accepting.
   ''' </summary>
   Private _IgnoreEvents As Boolean

   Private _NextFocusedTextBox As Control

   ''' <summary>
   ''' Set from hover in OnMouseMove and meaning that the pointer is over a strip, not that a box is
   ''' open.
   ''' </summary>
   Private _TopInputShown As Boolean
   Private _BottomInputShown As Boolean

   ''' <summary>
   ''' Both boxes start hidden and docked. ShowInputs undocks them to place them exactly. Enter
   ''' accepts and Escape cancels. Adding them to Controls makes them children drawn over the scale.
   ''' </summary>
   Public Sub ctrInput()
      Me._TextBoxInput_Top = New InputTextBox
      Me._TextBoxInput_Btm = New InputTextBox

      Me._TextBoxInput_Top.SetInputMode(Enums.TextBoxInputMode.All)
      Me._TextBoxInput_Top.Dock = DockStyle.Top
      Me._TextBoxInput_Top.Visible = False
      Me._TextBoxInput_Top.TextAlign = HorizontalAlignment.Center
      Me._TextBoxInput_Top.SetShowToolTip(False)
      Me._TextBoxInput_Top.AcceptOnEnter = True
      Me._TextBoxInput_Top.CancelOnEscape = True

      Me._TextBoxInput_Btm.SetInputMode(Enums.TextBoxInputMode.All)
      Me._TextBoxInput_Btm.Dock = DockStyle.Bottom
      Me._TextBoxInput_Btm.Visible = False
      Me._TextBoxInput_Btm.TextAlign = HorizontalAlignment.Center
      Me._TextBoxInput_Btm.SetShowToolTip(False)
      Me._TextBoxInput_Btm.AcceptOnEnter = True
      Me._TextBoxInput_Btm.CancelOnEscape = True

      Me.Controls.Add(Me._TextBoxInput_Top)
      Me.Controls.Add(Me._TextBoxInput_Btm)

   End Sub

   ''' <summary>
   ''' Releases the child boxes and the tooltip and clears the fields, so IsInputTexoBoxShown
   ''' reports False afterwards.
   ''' </summary>
   Private Sub OsiScalingInput_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      If Not Me._TextBoxInput_Top Is Nothing Then
         Me._TextBoxInput_Top.Dispose()
         Me._TextBoxInput_Top = Nothing
      End If
      If Not Me._TextBoxInput_Btm Is Nothing Then
         Me._TextBoxInput_Btm.Dispose()
         Me._TextBoxInput_Btm = Nothing
      End If
      If Not Me._toolTip Is Nothing Then
         Me._toolTip.Dispose()
         Me._toolTip = Nothing
      End If
   End Sub

   ''' <summary>
   ''' A zoom or channel change on the linked control closes any open boxes, since their values may
   ''' no longer match. This is skipped while ShowInputs runs. The hide runs on a pool thread, so
   ''' HideInputs takes its InvokeRequired branch and marshals back through Invoke.
   ''' </summary>
   Private Sub _osi__SelectedChannelChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osi._ZoomRangeChanged, _osi._SelectedChannelChanged
      If Not Me.IsInputTexoBoxShown Then
         Return
      End If
      If Me._IgnoreEvents Then
         Return
      End If
      ThreadPool.QueueUserWorkItem(Sub() Me.HideInputs())
   End Sub

   Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
      MyBase.OnClick(e)
   End Sub

   ''' <summary>
   ''' Runs after every mouse up, including the end of a drag. ShowInputs rejects the drag case by
   ''' comparing the pointer with the mouse-down point.
   ''' </summary>
   Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseUp(e)
      Me.ToggelInput()
   End Sub

   ''' <summary>
   ''' A mouse up over the top strip opens the boxes with the top box focused, over the bottom strip
   ''' with the bottom box focused, and anywhere else closes them, cancelling unaccepted edits. The
   ''' repaint updates the scale under the boxes.
   ''' </summary>
   Private Sub ToggelInput()
      If Me._osi Is Nothing Then
         Return
      End If
      If Me._osi.OsiChannels Is Nothing Then
         Return
      End If
      If Me._osi.OsiChannels.Count = 0 Then
         Return
      End If
      If Me.IsInputTop Then
         Me.ShowInputs(Me._TextBoxInput_Top)
      ElseIf Me.IsInputBottom Then
         Me.ShowInputs(Me._TextBoxInput_Btm)
      Else
         Me.HideInputs()
      End If
      Me.Refresh()

   End Sub

   ''' <summary>
   ''' Shows both boxes together; selectedInput only decides which one gets focus. It opens only for
   ''' a plain click, meaning the pointer is on the exact mouse-down pixel, and only when the linked
   ''' control has channels and a selected channel for this Unique. The Finally clears _IgnoreEvents
   ''' on every early Return as well.
   ''' </summary>
   Private Sub ShowInputs(ByVal selectedInput As TextBox)

      Dim channel As IOsiChannel = Nothing
      Try

         Me._IgnoreEvents = True
         If _osi Is Nothing Then
            Return
         End If
         If Me._osi.OsiChannels Is Nothing Then
            Return
         End If
         If Me._osi.OsiChannels.Count = 0 Then
            Return
         End If
         ' Any movement since mouse down, even one pixel, counts as a drag and keeps the boxes
         ' closed.
         If Not Me._mouseDownMousPosition = Me.PointToClient(MousePosition) Then
            Return
         End If
         channel = Me.OsiControl.SelectedChannel(Me.Unique)
         If channel Is Nothing Then
            Return
         End If

         ' Undocking lets Location and Width be set explicitly; the top box sits at the top of the
         ' carsys bounds and spans the whole control.
         Me._TextBoxInput_Top.Dock = DockStyle.None

         Me._TextBoxInput_Top.Location = New Point(Me._TextBoxInput_Top.Location.X, Me.CarSysBounds.Top)
         Me._TextBoxInput_Top.Width = Me.Width
         ' IIf evaluates both branches, so the channel's X and Y ranges are both read whatever the
         ' axis.
         Me._TextBoxInput_Top.SetValue(IIf(Me._axis = Enums.Axis.X, channel.RangeX.Max, channel.RangeY.Max))
         Me._TextBoxInput_Top.ForeColor = Color.White
         ' X boxes are black, while Y boxes take the channel's pen color so the box matches its
         ' channel.
         Me._TextBoxInput_Top.BackColor = IIf(Me._axis = Enums.Axis.X, Color.Black, channel.Pen.Color)
         Me._TextBoxInput_Top.Font = Me.Font
         Me._TextBoxInput_Top.BorderStyle = BorderStyle.FixedSingle
         Me._TextBoxInput_Top.Visible = True

         Me._TextBoxInput_Btm.Dock = DockStyle.None
         ' Places the bottom box so its lower edge is 1 px below the carsys bottom. For example,
         ' Bottom 210 and a box height of 20 give y = 191.
         Me._TextBoxInput_Btm.Location = New Point(Me._TextBoxInput_Btm.Location.X, Me.CarSysBounds.Bottom - Me._TextBoxInput_Btm.Height + 1)
         Me._TextBoxInput_Btm.Width = Me.Width
         Me._TextBoxInput_Btm.SetValue(IIf(Me._axis = Enums.Axis.X, channel.RangeX.Min, channel.RangeY.Min))
         Me._TextBoxInput_Btm.ForeColor = Color.White
         Me._TextBoxInput_Btm.BackColor = IIf(Me._axis = Enums.Axis.X, Color.Black, channel.Pen.Color)
         Me._TextBoxInput_Btm.Font = Me.Font
         Me._TextBoxInput_Btm.BorderStyle = BorderStyle.FixedSingle
         Me._TextBoxInput_Btm.Visible = True

         ' Focus moves while _IgnoreEvents is still True, so any LostFocus raised here does not
         ' trigger tryAccept.
         selectedInput.Select()

      Finally
         channel = Nothing
         Me._IgnoreEvents = False
      End Try

   End Sub

   ''' <summary>
   ''' Applies the typed range to the linked control. X sets the whole control's X range, Y sets the
   ''' range of this Unique's group, and an XY axis sets nothing. In every case the boxes are hidden
   ''' and the linked control refreshed.
   ''' </summary>
   Private Sub AcceptInputs()
      If Me._osi Is Nothing Then
         Return
      End If
      If Me._osi.OsiChannels Is Nothing Then
         Return
      End If
      If Me._osi.OsiChannels.Count = 0 Then
         Return
      End If

      ' The values are read before HideInputs, which cancels any box that still needs acceptance.
      Dim newRange As New RangeF(Me._TextBoxInput_Btm.Value, Me._TextBoxInput_Top.Value)

      Me.HideInputs()
      Select Case Me._axis
         Case Enums.Axis.X
            Me._osi.SetRangeX(newRange)
         Case Enums.Axis.Y
            Me._osi.SetRangeY(newRange, Me.Unique)
      End Select
      Me._osi.Refresh()
   End Sub

   ''' <summary>
   ''' Closes both boxes. Off the UI thread, it returns when this control is hidden or unparented
   ''' and otherwise re-enters itself through a synchronous Invoke; exceptions from this go to
   ''' Basics.HandleException. On the UI thread, it cancels pending edits and hides the boxes under
   ''' _IgnoreEvents, so the cancel and the focus loss do not start an accept.
   ''' </summary>
   Private Sub HideInputs()
      If Me.InvokeRequired Then
         Try
            If Not Me.Visible Then
               Return
            End If
            If Me.Parent Is Nothing Then
               Return
            End If
            Me.Invoke(New ThreadStart(AddressOf HideInputs))
         Catch ex As Exception
            Basics.HandleException(Me, ex)
         End Try

      Else
         Me._IgnoreEvents = True
         If Me._TextBoxInput_Top.AcceptRequired Then
            Me._TextBoxInput_Top.Cancel()
         End If

         If Me._TextBoxInput_Btm.AcceptRequired Then
            Me._TextBoxInput_Btm.Cancel()
         End If
         Me._TextBoxInput_Top.Visible = False
         Me._TextBoxInput_Btm.Visible = False
         Me._IgnoreEvents = False
      End If
   End Sub

   Private ReadOnly Property IsInputTop() As Boolean
      Get
         Return Me._TopInputShown
      End Get
   End Property

   Private ReadOnly Property IsInputBottom() As Boolean
      Get
         Return Me._BottomInputShown
      End Get
   End Property

   ''' <summary>
   ''' False when the boxes were never created or have been disposed; otherwise True if either box
   ''' is visible.
   ''' </summary>
   Private ReadOnly Property IsInputTexoBoxShown() As Boolean
      Get
         If Me._TextBoxInput_Top Is Nothing Then
            Return False
         End If
         If Me._TextBoxInput_Btm Is Nothing Then
            Return False
         End If
         If Me._TextBoxInput_Top.Visible Then
            Return True
         End If
         If Me._TextBoxInput_Btm.Visible Then
            Return True
         End If
         Return False
      End Get
   End Property

   Private Sub _TextBoxInput__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Btm._ValueChanged, _TextBoxInput_Top._ValueChanged
      If Me._IgnoreEvents Then
         Return
      End If
   End Sub

   ''' <summary>
   ''' An edit-end event from either box, which Escape can raise through CancelOnEscape, closes both
   ''' boxes unless this code caused it.
   ''' </summary>
   Private Sub _TextBoxInput__TryCanceled(ByVal sender As Object, ByVal e As InputTextBoxEditEndEventArgs) Handles _TextBoxInput_Btm._EditEdit, _TextBoxInput_Top._EditEdit
      If Me._IgnoreEvents Then
         Return
      End If
      Me.HideInputs()
   End Sub

   ''' <summary>
   ''' Moving focus from one box to the other keeps both open, because the other box already reports
   ''' Focused when LostFocus fires. Focus leaving both boxes commits them.
   ''' </summary>
   Private Sub _TextBoxInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Top.LostFocus, _TextBoxInput_Btm.LostFocus
      If Me._IgnoreEvents Then
         Return
      End If
      If Me._TextBoxInput_Top.Focused Then
         Return
      End If
      If Me._TextBoxInput_Btm.Focused Then
         Return
      End If
      Me.tryAccept()
   End Sub

   ''' <summary>
   ''' Enter in either box (AcceptOnEnter) commits both.
   ''' </summary>
   Private Sub _TextBoxInput_Btm__Accepted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Btm._Accepted, _TextBoxInput_Top._Accepted
      If Me._IgnoreEvents Then
         Return
      End If
      Me.tryAccept()
   End Sub

   ''' <summary>
   ''' Accepts both boxes, not only the edited one, so the range built in AcceptInputs always has a
   ''' committed minimum and maximum. _IgnoreEvents stops the boxes' own Accepted events from
   ''' re-entering here. AcceptInputs then applies the range and hides the boxes.
   ''' </summary>
   Private Sub tryAccept()
      Me._IgnoreEvents = True
      If Me._TextBoxInput_Top.AcceptRequired Then
         Me._TextBoxInput_Top.Accept()
      End If
      If Me._TextBoxInput_Btm.AcceptRequired Then
         Me._TextBoxInput_Btm.Accept()
      End If
      Me._IgnoreEvents = False
      Me.AcceptInputs()
   End Sub

#End Region

#Region "OsiControl"

   Private WithEvents _osi As DaldatorOsiControl

   ''' <summary>
   ''' Passing the same instance does nothing. Otherwise open boxes are closed first so no edit is
   ''' applied to a different control. _scalingData is reset so the next tryRefresh sees a change,
   ''' and refreshing the new control makes its Paint event pull fresh data here.
   ''' </summary>
   Public Overridable Sub SetOsiControl(ByVal value As INTERFACEs.IOsiControl, Optional ByVal unique As Enums.UniqueState = Enums.UniqueState.One)
      If Me._osi Is value Then
         Return
      End If
      Me.HideInputs()
      Me._osi = value
      Me._Unique = unique
      Me._scalingData = New ScalingData
      If Not value Is Nothing Then
         value.Refresh()
      End If
      Me.Refresh()
   End Sub

   Public ReadOnly Property OsiControl() As INTERFACEs.IOsiControl
      <DebuggerNonUserCode()>
      Get
         Return Me._osi
      End Get
   End Property

   Private Sub _osi__RangeTotalChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs) Handles _osi._RangeTotalChanged

   End Sub

   ''' <summary>
   ''' Only an X scale reacts to the linked control opening; it re-syncs its data and padding.
   ''' </summary>
   Private Sub _osi__Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osi._Opened
      If Me._axis <> Enums.Axis.X Then
         Return
      End If
      Dim disp As String = Me.OsiControl.RangeXdisplayFormat
      Me.tryRefresh()
   End Sub

   ''' <summary>
   ''' Each paint of the linked control drives the sync, so this scale follows every range, channel
   ''' or padding change the control paints.
   ''' </summary>
   Private Sub _osi_Paint(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osi.Paint
      Me.tryRefresh()
   End Sub

   ''' <summary>
   ''' When the fresh data equals the cache, the scale repaints only if the padding changed.
   ''' Otherwise the data is cached, the padding copied and the scale repainted.
   ''' </summary>
   Private Sub tryRefresh()
      Dim scalingData As ScalingData = Me.GetScalingData
      Dim nullSD As New ScalingData
      Dim dataEquals As Boolean = scalingData = nullSD
      If Me._scalingData = scalingData Then
         If Me.syncCarSysPadding Then
            Me.Refresh()
         End If
      Else
         Me._scalingData = scalingData
         Me.syncCarSysPadding()
         Me.Refresh()
      End If
   End Sub


   ''' <summary>
   ''' Copies the linked control's padding along this axis with 1 px added on each side and 0 across
   ''' it. For example, an X scale with a linked padding of Left 40 and Right 10 gets (41, 0, 11,
   ''' 0). Returns True only when the padding actually changed. An XY axis gets an all-zero padding.
   ''' </summary>
   Private Function syncCarSysPadding() As Boolean
      Dim padding As Padding
      Select Case Me._axis
         Case Enums.Axis.X
            padding = New Padding(Me.OsiControl.CarSysPadding.Left + 1, 0, Me.OsiControl.CarSysPadding.Right + 1, 0)
         Case Enums.Axis.Y
            padding = New Padding(0, Me.OsiControl.CarSysPadding.Top + 1, 0, Me.OsiControl.CarSysPadding.Bottom + 1)
      End Select
      If Not Me.CarSysPadding = padding Then
         Me.SetCarSysPadding(padding)
         Return True
      End If
      Return False
   End Function

   ''' <summary>
   ''' Draws nothing while hidden, unlinked or before GetScalingData has run once, which clears
   ''' _ScalingData_IsEmpty. Each branch pushes the cached data into the inherited range setters
   ''' before drawing, because DrawScalingX and DrawScalingY draw from those.
   ''' </summary>
   Private Sub DaldatorScalingcore_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
      If Not Visible Then
         Return
      End If
      If Me._osi Is Nothing Then
         Return
      End If
      If Me._ScalingData_IsEmpty Then
         Return
      End If

      Dim unzoomed As Boolean = Me._scalingData.RangeZoom = Nothing
      Select Case Me._axis
         Case Enums.Axis.X


            Me.SetRangeX(Me._scalingData.RangeZoom)
            Me.SetRangeXunit(Me._scalingData.Unit)
            Me.SetRangeXgridCount(Me._scalingData.GridCount)
            Me.SetRangeXgridUserStep(Me._scalingData.GridUserStep)
            Me.SetRangeXgridAuto(Not Me._osi Is Nothing AndAlso Me._osi.RangeXgridAuto)
            ' A counted X scale gets a default date as its start, so no date base applies; dated
            ' scales take the start date from the data.
            If Me._scalingData.Counted Then
               Me.SetRangeXstartDate(New Date)
            Else
               Me.SetRangeXstartDate(Me._scalingData.StartDate)
            End If
            Me.RangeXdisplayFormat = Me.OsiControl.RangeXdisplayFormat

            Dim xForeColor As Color = Color.Black
            ' A counted X scale gets a faint 10-alpha black background unless a clip is being
            ' copied. A dated one, when shading is on, gets the gradient background and a PrePaint
            ' event before the scale.
            If Me._scalingData.Counted Then
               If Me.CopyingClip Then
                  Me.DrawScalingX(xForeColor, Color.Transparent, , Me.RangeXticksOption, Me.RangeXtextAlign)
               Else
                  Me.DrawScalingX(xForeColor, Color.FromArgb(10, Color.Black), , Me.RangeXticksOption, Me.RangeXtextAlign)
               End If
            Else

               If Me.CopyingClip Then
                  Me.DrawScalingX(xForeColor, Color.Transparent, , Me.RangeXticksOption, Me.RangeXtextAlign)
               ElseIf Not Me.ShadowSelectedChannel Then
                  Me.DrawScalingX(xForeColor, Color.Transparent, , Me.RangeXticksOption, Me.RangeXtextAlign)
               Else
                  Me.DrawBackColor(Me._axis, e, Me.BackColor)
                  Me.OnPrePaint(e) 'event for drawing bars, additional elements at paint time
                  Me.DrawScalingX(xForeColor, Color.Transparent, , Me.RangeXticksOption, Me.RangeXtextAlign)
               End If
            End If

         Case Enums.Axis.Y
            ' A non-zero group with no channels shows only a tinted background and no scale.
            If Not Me.Unique = UniqueState.Zero AndAlso Me.OsiControl.OsiChannelCount(Me.Unique) = 0 Then
               Me.DrawBackColor(Me._axis, e, Color.FromArgb(30, Me._scalingData.ForeColor))
               Return
            Else
               Me.RangeYdisplayFormat = Me.OsiControl.RangeYdisplayFormat
               Me.SetRangeY(Me._scalingData.RangeZoom)
               Me.SetRangeYunit(Me._scalingData.Unit)
               Me.SetRangeYgridCount(Me._scalingData.GridCount)
               Me.SetRangeYgridUserStep(Me._scalingData.GridUserStep)
               Dim tickOption As Enums.ScalingTickOption
               ' Group Two draws plain tick lines; every other group adds the extra ticks.
               If Me.Unique = Enums.UniqueState.Two Then
                  tickOption = Enums.ScalingTickOption.Lines
               Else
                  tickOption = Enums.ScalingTickOption.AddAndLines
               End If
               If Me.CopyingClip Then
                  Me.DrawScalingY(Me._scalingData.ForeColor, Color.Transparent, , tickOption, System.Drawing.ContentAlignment.MiddleCenter)
               ElseIf Not Me.ShadowSelectedChannel Then
                  Me.DrawScalingY(Me._scalingData.ForeColor, Color.Transparent, , tickOption, System.Drawing.ContentAlignment.MiddleCenter)
               Else
                  ' With shading on, the background is tinted with the scale color only when this
                  ' group's selected channel is in the control's channel list; otherwise the plain
                  ' gradient is used.
                  If Me._osi.OsiChannels.Contains(Me._osi.SelectedChannel(Me.Unique)) Then
                     Me.DrawBackColor(Me._axis, e, Color.FromArgb(30, Me._scalingData.ForeColor))
                  Else
                     Me.DrawBackColor(Me._axis, e, Me.BackColor)
                  End If
                  Me.DrawScalingY(Me._scalingData.ForeColor, Color.Transparent, , tickOption, System.Drawing.ContentAlignment.MiddleCenter)
               End If
            End If
      End Select
   End Sub

#Region "BackColor"

   ''' <summary>
   ''' Setting BackColor repaints at once, because the gradient drawn in Paint depends on it.
   ''' </summary>
   Public Overrides Property BackColor() As System.Drawing.Color
      Get
         Return MyBase.BackColor
      End Get
      Set(ByVal value As System.Drawing.Color)
         MyBase.BackColor = value
         Me.Refresh()
      End Set
   End Property

   ''' <summary>
   ''' Y scales get a horizontal white-to-color gradient and X scales a vertical color-to-white one.
   ''' The clip area is cleared to white first so semi-transparent colors do not blend with old
   ''' content, and then a 1 px border in the color is drawn.
   ''' </summary>
   Public Sub DrawBackColor(ByVal axis As Enums.Axis, ByVal e As System.Windows.Forms.PaintEventArgs, ByVal backColor As Color)
      Dim whiteColor As Color = Color.White
      Dim carSysColor As Color = backColor
      Dim c1 As Color = IIf(axis = Enums.Axis.Y, whiteColor, carSysColor)
      Dim c1C As Color = IIf(axis = Enums.Axis.Y, carSysColor, whiteColor)
      Dim gMode As LinearGradientMode = IIf(axis = Enums.Axis.Y, LinearGradientMode.Horizontal, LinearGradientMode.Vertical)

      Using gBrush As New LinearGradientBrush(Me.ClientRectangle, c1, c1C, gMode)
         Using ipen As New Pen(backColor)
            e.Graphics.FillRectangle(Brushes.White, Me.ClipRectangle)
            e.Graphics.FillRectangle(gBrush, Me.ClientRectangle)
            ' Width and height are reduced by 1 because DrawRectangle covers one pixel more than
            ' its size, which would push the right and bottom edges outside the client area.
            e.Graphics.DrawRectangle(ipen, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1) ' mind the border
         End Using
      End Using
   End Sub

#End Region

#Region "selectedChannelHighlighting"

   ''' <summary>
   ''' The axis is fixed here for the instance's lifetime. X scales get centered labels and the
   ''' extra ticks, while Y keeps the inherited defaults. The empty flag keeps Paint from drawing
   ''' before the first data pull. newInput runs last because it needs _axis.
   ''' </summary>
   Sub New(axis As DALDATOR.Core.Enums.Axis)

      MyBase.New()

      Me.DoubleBuffered = True
      Me._axis = axis
      Select Case axis
         Case Enums.Axis.X
            Me.SetRangeXtextAlign(System.Drawing.ContentAlignment.MiddleCenter)
            Me.SetRangeXticksOption(Enums.ScalingTickOption.AddAndLines)
         Case Enums.Axis.Y
      End Select
      Me._ScalingData_IsEmpty = True
      Me.SetShadowSelectedChannel(True)
      Me.newInput()

   End Sub

   Private Sub DaldatorOsiScalingcore__PrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me._PrePaint
   End Sub

   ''' <summary>
   ''' Clearing _osi detaches the WithEvents handlers from the linked control, and the history
   ''' scroll bar binding is dropped too.
   ''' </summary>
   Private Sub DaldatorScalingXControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      Me._osi = Nothing
      Me.disposeHistory()
   End Sub

#End Region

   Friend _axis As Enums.Axis

   ''' <summary>
   ''' The scaling data this scale shows: X from the first channel (counted X without unit), Y from
   ''' the selected channel of this Unique; without channels the control's own data over an empty
   ''' range. Clears the empty flag, so Paint draws from then on.
   ''' </summary>
   Friend Function GetScalingData() As ScalingData
      ' Nothing is returned without a linked control, and the empty flag stays set.
      If Me._osi Is Nothing Then Return Nothing
      Dim result As New ScalingData
      If Me._osi.OsiChannels.Count > 0 Then
         Dim channel As IOsiChannel = Nothing
         Select Case Me._axis
            Case Enums.Axis.X
               ' X always reads the first channel, whatever channel is selected.
               If Me._osi.OsiChannelCount > 0 Then channel = Me._osi.OsiChannel(0)
            Case Enums.Axis.Y
               channel = Me._osi.SelectedChannel(Unique)
         End Select
         ' With no usable channel the result is Nothing and the empty flag is left unchanged.
         If channel Is Nothing Then Return Nothing
         Select Case Me._axis
            Case Enums.Axis.X
               result = channel.RangeXdata
               If result.Counted Then result.Unit = " "
            Case Enums.Axis.Y
               result = channel.RangeYdata
               result.Unit = Me.OsiControl.RangeYunit(Unique)
         End Select
      Else
         Select Case Me._axis
            Case Enums.Axis.X
               result = Me._osi.RangeXdata
            Case Enums.Axis.Y
               result = Me._osi.RangeYdata
         End Select
         ' The 0..0 range gives a Diff of 0, which also makes drawEditImages skip the icons.
         result.Range = New RangeF(0, 0)
         result.RangeZoom = result.Range
         result.ForeColor = Color.Black
         result.Unit = ""
      End If
      Me._ScalingData_IsEmpty = False
      Return result
   End Function

   ''' <summary>
   ''' Data last applied to this scale; tryRefresh compares fresh data against it to decide whether
   ''' to repaint.
   ''' </summary>
   Friend _scalingData As ScalingData
   Friend _ScalingData_IsEmpty As Boolean
   Friend _ShadowSelectedChannel As Boolean
   Private _Unique As Enums.UniqueState

   ''' <summary>
   ''' Repaints only when the value actually changes.
   ''' </summary>
   Public Sub SetShadowSelectedChannel(ByVal value As Boolean)
      If Me._ShadowSelectedChannel = value Then
         Return
      End If
      Me._ShadowSelectedChannel = value
      Me.Refresh()
   End Sub

   Public ReadOnly Property ShadowSelectedChannel() As Boolean
      <DebuggerNonUserCode()>
      Get
         Return Me._ShadowSelectedChannel
      End Get
   End Property

   Public ReadOnly Property Unique() As Enums.UniqueState
      <DebuggerNonUserCode()>
      Get
         Return Me._Unique
      End Get
   End Property

#End Region

#Region "mouse moving"

   ''' <summary>
   ''' A double click resets the linked control to its total range on this axis, or the whole clip
   ''' for XY. The mouse up of the same click still goes through ToggelInput.
   ''' </summary>
   Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
      If Not Me.OsiControl Is Nothing Then
         Select Case Me._axis
            Case Enums.Axis.X
               Me.OsiControl.SetRangeXtotalClip()
            Case Enums.Axis.Y
               Me.OsiControl.SetRangeYtotalClip()
            Case Enums.Axis.XY
               Me.OsiControl.ShowTotalClip()
         End Select
         Me.OsiControl.Refresh()
      End If
      MyBase.OnMouseDoubleClick(e)
   End Sub

   Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseWheel(e)
   End Sub

   ''' <summary>
   ''' True from an accepted MouseDown until setMouseScalingEnd; MouseMove drags only while it is
   ''' set.
   ''' </summary>
   Friend _mouseScalingRunning As Boolean
   ''' <summary>
   ''' Client point of the last press, recorded on every MouseDown before any guard, so both
   ''' ShowInputs and MouseMove can tell a click from a drag.
   ''' </summary>
   Private _mouseDownMousPosition As Point
   ''' <summary>
   ''' _startValue is the press position in the units of _startRange. getMouseCarSystem maps the
   ''' pointer through _startRange, so the two must always be set as a pair.
   ''' </summary>
   Private _startValue As Single
   Private _startRange As RangeF

   ''' <summary>
   ''' Start values of an X drag that moves the zoom range or scrolls history. getMouseCarSystem
   ''' maps the mouse through _startRange, so _startRange is set to the channel zoom range before
   ''' the history start is read, then to the control zoom range before the zoom start is read; it
   ''' ends as the pixel span CarSysBounds.Left..Right with a pixel start.
   ''' </summary>
   Private Sub setStartValues()
      ' The channel zoom range is the start for history moves.
      Me._startRange = Me._osi.OsiChannel(0).RangeXzoom
      Me._startValue_history = Me.getMouseCarSystem(Enums.Axis.X)
      Me._startRange_history = Me._startRange

      If Me.ScrollBarHistory Is Nothing Then
         Me._startValue_scrollBarHistory = 0
      Else
         Me._startValue_scrollBarHistory = Me.ScrollBarHistory.Value
      End If

      ' The control-wide zoom range is the start for zoom moves, each captured against its own
      ' range.
      Me._startRange = Me._osi.RangeXzoom
      Me._startValue_xZoom = Me.getMouseCarSystem(Enums.Axis.X)
      Me._startRange_xZoom = Me._startRange

      Me._startRange = New RangeF(Me.CarSysBounds.Left, Me.CarSysBounds.Right)
      Me._startValue = Me.PointToClient(MousePosition).X
   End Sub

   ''' <summary>
   ''' Starts a drag. It is refused while the linked control is missing, a box is open or access is
   ''' off for the current zoom state. Y starts from the control zoom when zoomed, otherwise from
   ''' the selected channel's zoom range. X uses the history and zoom start values when either
   ''' applies, otherwise the selected channel's X range.
   ''' </summary>
   Private Sub DaldatorOsiScalingY_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
      Me._mouseDownMousPosition = Me.PointToClient(MousePosition)
      If Me._osi Is Nothing Then
         Return
      End If
      If IsInputTexoBoxShown Then
         Return
      End If
      If Not Me.IsMouseAccessable Then
         Return
      End If
      Select Case Me._axis
         Case Enums.Axis.Y
            If Me._osi.RangeYzoomed Then
               Me._startRange = Me.OsiControl.RangeYzoom
            Else
               If Me.OsiControl.SelectedChannel(Unique) Is Nothing Then
                  Return
               End If
               Me._startRange = Me.OsiControl.SelectedChannel(Unique).RangeYzoom
            End If
            Me._startValue = CSng(Me.getMouseCarSystem(Enums.Axis.Y))
         Case Enums.Axis.X
            If Me.historyOrElseXzoomEnabled Then
               Me.setStartValues()
            Else
               If Me.OsiControl.SelectedChannel(Unique) Is Nothing Then
                  Return
               End If
               Me._startRange = Me.OsiControl.SelectedChannel(Unique).RangeX
               Me._startValue = CSng(Me.getMouseCarSystem(Enums.Axis.X))
            End If
      End Select
      Me.Cursor = Cursors.Hand
      Me._mouseScalingRunning = True
   End Sub

   ''' <summary>
   ''' Runs alongside the OnMouseMove override. A drag ends here if the left button is no longer
   ''' down, for example when it was released outside the control. The difference is measured
   ''' against the fixed start range, so the range follows the pointer: with a start of 0..100 and a
   ''' press at 40, moving to 50 gives -10, the range becomes -10..90 and 40 is under the pointer
   ''' again.
   ''' </summary>
   Private Sub DaldatorOsiScalingY_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
      If Me._osi Is Nothing Then
         Return
      End If

      If Not Me._mouseScalingRunning Then
         Return
      End If

      If MouseButtons <> Windows.Forms.MouseButtons.Left Then
         Me.setMouseScalingEnd()
         Return
      End If
      If Not Me.mouseEnabled Then
         Return
      End If

      If Me._mouseDownMousPosition = Me.PointToClient(MousePosition) Then
         Return
      End If

      Me.setMouseRange__X__Y(Me._startRange, Me._startValue - Me.getMouseCarSystem(Me._axis))
   End Sub

   ''' <summary>
   ''' Shifts the whole range when on the history or zoom path or zoomed on this axis. Unzoomed with
   ''' exactly Ctrl held, it moves only the end on the press side of the range centre instead. For
   ''' example, with a start of 0..100 (centre 50), a press at 80 moving by -10 gives 0..90, and a
   ''' press at 20 moves the minimum. For an inverted range the ends swap. A press exactly at the
   ''' centre moves the maximum for negative differences and the minimum for positive ones.
   ''' </summary>
   Private Sub setMouseRange__X__Y(ByVal startRange As RangeF, ByVal moveDiff As Double)
      Dim newRange As RangeF = startRange
      Dim factor As Double = 1

      If Me.historyOrElseXzoomEnabled OrElse (Me._axis = Enums.Axis.X AndAlso Me._osi.RangeXzoomed) OrElse (Me._axis = Enums.Axis.Y AndAlso Me._osi.RangeYzoomed) Then
         newRange.Shift(moveDiff)
      Else
         If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
            Dim startRangeCenter As Double = Me._startRange.Min + Me._startRange.Diff / 2
            Dim addValue As Double = Me._startValue * factor
            If addValue > startRangeCenter * factor Then
               If Me._startRange.Diff >= 0 Then
                  '->max
                  newRange.Max = newRange.Max + moveDiff
               Else
                  newRange.Min = newRange.Min + moveDiff
               End If
            ElseIf addValue < startRangeCenter * factor Then
               If Me._startRange.Diff >= 0 Then
                  newRange.Min = newRange.Min + moveDiff
               Else
                  newRange.Max = newRange.Max + moveDiff
               End If
            Else
               If moveDiff < 0 Then
                  newRange.Max = newRange.Max + moveDiff
               ElseIf moveDiff > 0 Then
                  newRange.Min = newRange.Min + moveDiff
               End If
            End If
         Else
            newRange.Shift(moveDiff)
         End If
      End If

      Me.setMouseRangeY(newRange, moveDiff)
   End Sub

   ''' <summary>
   ''' Applies a candidate range to the linked control for either axis. Ranges spanning less than 2
   ''' units are ignored, so spreading 0..10 by -9 at the maximum (0..1) is rejected. The linked
   ''' control is refreshed only when a setter reports a change.
   ''' </summary>
   Private Sub setMouseRangeY(ByVal newRange As RangeF, ByVal moveDiff As Single)
      If Not mouseEnabled() Then
         Return
      End If
      If Math.Abs(newRange.Diff) < 2 Then
         Return
      End If
      Dim apply As Boolean = False

      Select Case Me._axis
         Case Enums.Axis.Y
            ' A zoomed Y range is applied only while it stays inside the full Y range. Otherwise
            ' the start pair is rebased on the current zoom, so the next move continues from the
            ' edge instead of jumping.
            If Me._osi.RangeYzoomed Then
               If Me._osi.RangeY.Contains(newRange) Then
                  apply = Me._osi.SetRangeYzoom(newRange)
               Else
                  Me._startRange = Me.OsiControl.RangeYzoom
                  Me._startValue = CSng(Me.getMouseCarSystem(Enums.Axis.Y))
               End If

            Else
               apply = Me.OsiControl.SetRangeY(newRange, Me.Unique)
            End If
         Case Enums.Axis.X

            ' Chooses history scrolling or zoom moving. When zoomed and online, a drag that can no
            ' longer step the zoom in its direction goes to history; otherwise the zoom moves.
            ' When unzoomed with history enabled, history is used.
            If Me.historyOrElseXzoomEnabled Then
               Dim fromX As Boolean = False
               Dim fromXzoom As Boolean = False
               Dim startRange_xzoom_history As RangeF
               If Me._osi.RangeXzoomed Then
                  If Me._osi.IsOnline AndAlso moveDiff > 0 AndAlso Not Me._osi.RangeXzoomStepForwardPossible Then
                     startRange_xzoom_history = Me._startRange_history
                     fromX = True
                     fromXzoom = False
                  ElseIf Me._osi.IsOnline AndAlso moveDiff < 0 AndAlso Not Me._osi.RangeXzoomStepBackwordPossible Then
                     startRange_xzoom_history = Me._startRange_history
                     fromX = True
                     fromXzoom = False
                  Else
                     startRange_xzoom_history = Me._startRange_xZoom
                     fromX = False
                     fromXzoom = True
                  End If
               ElseIf Me.historyShiftingEnabled() Then
                  startRange_xzoom_history = Me._startRange_history
                  fromX = True
                  fromXzoom = False
               End If
               ' When the source changes from the previous step, the difference is zeroed and all
               ' start values recaptured, so the new mode starts from the current pointer rather
               ' than from the original press.
               If Me._xLastAction = xAction.zoomMoved AndAlso fromX Then
               ElseIf Me._xLastAction = xAction.historyMoved AndAlso fromXzoom Then
               Else
                  GoTo lb0
               End If

               moveDiff = 0
               Me.setStartValues()
lb0:
               Dim eq As New LinearEq
               ' Converts the pixel difference from _startRange, which is the pixel span at this
               ' point, into units of the target range through the 0..Diff span. For a linear map,
               ' 20 px across 0..200 px with a 10-unit range gives 1.
               Dim relativeMoveDiff As Double = eq.GetY(moveDiff, Me._startRange, New RangeF(0, startRange_xzoom_history.Diff))
               startRange_xzoom_history.Shift(relativeMoveDiff)
               newRange = startRange_xzoom_history


               moveDiff = relativeMoveDiff

               ' Zoom moves continue at the clamping code below, while history moves fall through
               ' to the scroll bar step.
               If fromXzoom Then
                  Me._xLastAction = xAction.zoomMoved
                  GoTo lb1
               ElseIf fromX Then
                  Me._xLastAction = xAction.historyMoved
               Else
                  Exit Select
               End If
            ElseIf Not Me.historyShiftingEnabled() Then
               GoTo lb1
            End If

            If Me.ScrollBarHistory Is Nothing Then
               Return
            End If
            If Not Me.ScrollBarHistory.Enabled Then
               Return
            End If

            ' Scroll bar step. After the sign flip, move is the scroll bar value at drag start
            ' plus the converted difference. It is clamped to 0 and capped at the bar's maximum,
            ' and values still outside the bar's range are dropped.
            moveDiff *= -1
            Dim val As Integer = ScrollbarEx.GetValueMax(Me.ScrollBarHistory)
            Dim valMin As Integer = ScrollbarEx.GetValueMin(Me.ScrollBarHistory)
            ' For example, a scroll bar value of 50 at drag start and a flipped difference of -5
            ' give move = 55, which is applied if it lies within the bar's minimum and maximum.
            Dim move As Double = Me._startValue_scrollBarHistory - moveDiff

            If moveDiff > 0 AndAlso move < 0 Then
               move = 0
            End If
            If move > val Then
               move = val
            End If
            Dim range As New RangeF(valMin, val)
            If range.Contains(move) Then
               Try
                  ' Apply is True only when the scroll bar value actually changes. A failure to
                  ' set it shows a message and unbinds the scroll bar, so later drags skip
                  ' history.
                  apply = Not Me.ScrollBarHistory.Value = move
                  Me.ScrollBarHistory.Value = CInt(move)
               Catch ex As Exception
                  MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & "Mouse function on this control will be disabled for the history", MsgBoxStyle.Critical)
                  Me.SetScrollBarHistory(Nothing)
               End Try
            End If
            Exit Select

' A zoomed X range that runs past the full range is shifted back inside, as long as the full range
' ascends. For example, a full range of 0..100 and a zoom of 95..105 give moveAdd = -5 and
' 90..100. The mouse-movement drawing flag is set here and cleared in setMouseScalingEnd.
lb1:
            If Me._osi.RangeXzoomed Then
               Dim maxScrollRange As RangeF = Me._osi.RangeX
               Dim moveAdd As Double = 0
               Select Case maxScrollRange.Diff
                  Case Is >= 0
                     If newRange.Min < maxScrollRange.Min Then
                        moveAdd = maxScrollRange.Min - newRange.Min
                     ElseIf newRange.Max > maxScrollRange.Max Then
                        moveAdd = maxScrollRange.Max - newRange.Max
                     End If
                  Case Is < 0
                  Case Else
               End Select
               If Not moveAdd = 0 Then
                  newRange.Shift(moveAdd)
               End If
               If maxScrollRange.Contains(newRange) Then
                  Me._osi.DrawPoints_MouseMovement = True
                  apply = Me._osi.SetRangeXzoom(newRange)
               Else
                  Me._startRange = Me.OsiControl.RangeXzoom
                  Me._startValue = CSng(Me.getMouseCarSystem(Enums.Axis.X))
               End If
            Else
               apply = Me.OsiControl.SetRangeX(newRange)
            End If
      End Select

      If Not apply Then
         Return
      End If
      Me.OsiControl.Refresh()
   End Sub

   ''' <summary>
   ''' Ends a drag; the OnMouseUp override then runs ToggelInput for the same release.
   ''' </summary>
   Private Sub DaldatorOsiScalingY_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
      If Me._osi Is Nothing Then
         Return
      End If
      Me.setMouseScalingEnd()
   End Sub

   ''' <summary>
   ''' Maps the current pointer to a value on the requested axis using the carsys bounds and
   ''' _startRange. It returns 0 when the mouse is not enabled and also for an XY axis.
   ''' </summary>
   Private Function getMouseCarSystem(ByVal axis As Enums.Axis) As Double
      If Not Me.mouseEnabled Then
         Return Nothing
      End If
      Select Case axis
         Case Enums.Axis.X
            Return Me.Renderer.GetCarSysX(Me.CarSysBounds, Me._startRange, Me.PointToClient(System.Windows.Forms.Control.MousePosition).X, False)
         Case Enums.Axis.Y
            Return Me.Renderer.GetCarSysY(Me.CarSysBounds, Me._startRange, Me.PointToClient(System.Windows.Forms.Control.MousePosition).Y, False)
      End Select
   End Function

   ''' <summary>
   ''' Ends a drag and refreshes the linked control only when turning off its mouse-movement drawing
   ''' reports a change.
   ''' </summary>
   Private Sub setMouseScalingEnd()
      If Me._osi Is Nothing Then
         Return
      End If
      Me._mouseScalingRunning = False
      Me.Cursor = Cursors.Default
      If Me._osi.SetDrawPoints_MouseMovement(False) Then
         Me._osi.Refresh()
      End If
   End Sub

   ''' <summary>
   ''' True only with a linked control that has a selected channel for this Unique.
   ''' </summary>
   Private ReadOnly Property mouseEnabled() As Boolean
      Get
         If Me.OsiControl Is Nothing Then
            Return False
         End If
         If Not Me.Unique = Enums.UniqueState.Zero AndAlso Not Me.Unique = Enums.UniqueState.Two Then
         End If
         If Me.OsiControl.SelectedChannel(Unique) Is Nothing Then
            Return False
         End If
         Return True
      End Get
   End Property

   ''' <summary>
   ''' While this axis is zoomed, only zoom access counts; otherwise range access counts, which
   ''' includes history shifting. An XY axis is always allowed.
   ''' </summary>
   <DebuggerNonUserCode()>
   Private Function IsMouseAccessable() As Boolean

      Select Case Me._axis
         Case Enums.Axis.Y
            If Me._osi.RangeYzoomed Then
               If Not Me.RangeZoomMouseAccessable Then
                  Return False
               End If
            Else
               If Not Me.RangeMouseAccessable Then
                  Return False
               End If
            End If
         Case Enums.Axis.X

            If Me._osi.RangeXzoomed Then
               If Not Me.RangeZoomMouseAccessable Then
                  Return False
               End If
            Else
               If Not Me.RangeMouseAccessable Then
                  Return False
               End If
            End If

      End Select
      Return True
   End Function

   Private WithEvents _scrollBarHistory As DaldatorOsiScrollBarHistory

   Private Sub disposeHistory()
      Me._scrollBarHistory = Nothing
   End Sub

   ''' <summary>
   ''' Only X scales may bind a history scroll bar. Passing Nothing is always allowed and unbinds
   ''' it, as the error path in setMouseRangeY does.
   ''' </summary>
   Public Sub SetScrollBarHistory(ByVal value As DaldatorOsiScrollBarHistory)
      If Not value Is Nothing Then
         If Not Me._axis = Enums.Axis.X Then
            Throw New ArgumentException("History can be binded just with an X scaling")
         End If
      End If
      Me._scrollBarHistory = value


   End Sub

   ''' <summary>
   ''' True for an X scale that either can shift history or is zoomed, meaning a drag goes through
   ''' history or the zoom window rather than the plain range.
   ''' </summary>
   Private ReadOnly Property historyOrElseXzoomEnabled() As Boolean
      Get
         If Me._osi Is Nothing Then
            Return False
         End If
         If Not Me._axis = Enums.Axis.X Then
            Return False
         End If
         If Not (Me.historyShiftingEnabled OrElse Me._osi.RangeXzoomed) Then
            Return False
         End If
         Return True

      End Get
   End Property

   ''' <summary>
   ''' Start pairs captured by setStartValues, each value in the units of its range.
   ''' </summary>
   Private _startValue_scrollBarHistory As Double

   Private _startValue_xZoom As Double
   Private _startRange_xZoom As RangeF

   Private _startValue_history As Double
   Private _startRange_history As RangeF

   ''' <summary>
   ''' Source used by the previous drag step; a change of source makes setMouseRangeY recapture all
   ''' start values.
   ''' </summary>
   Private _xLastAction As xAction

   Friend Enum xAction
      none
      historyMoved
      zoomMoved
   End Enum

   ''' <summary>
   ''' Needs a bound scroll bar, an X axis and an online control. Unzoomed, it reports True. Zoomed,
   ''' it reports True only when moveDiff points in a direction the zoom can no longer step. Every
   ''' call here uses the default 0, so it reports False whenever the control is zoomed.
   ''' </summary>
   Private ReadOnly Property historyShiftingEnabled(Optional ByVal moveDiff As Integer = 0) As Boolean
      Get
         If Me._scrollBarHistory Is Nothing Then
            Return False
         End If
         If Me._osi Is Nothing Then
            Return False
         End If
         If Not Me._axis = Enums.Axis.X Then
            Return False
         End If
         If Not Me._osi.IsOnline Then
            Return False
         End If
         If Me._osi.RangeXzoomed Then
            If Not moveDiff = 0 Then
               If moveDiff > 0 AndAlso Not Me._osi.RangeXzoomStepForwardPossible Then
                  Return True
               ElseIf moveDiff < 0 AndAlso Not Me._osi.RangeXzoomStepBackwordPossible Then
                  Return True
               End If
            End If
            Return False
         End If
         Return True
      End Get
   End Property

   ''' <summary>
   ''' The setter goes through SetScrollBarHistory, so the X-axis check also applies at design time.
   ''' </summary>
   <DesignOnly(True)>
   Public Property ScrollBarHistory() As DaldatorOsiScrollBarHistory
      Get
         Return Me._scrollBarHistory
      End Get
      Set(ByVal value As DaldatorOsiScrollBarHistory)
         Me.SetScrollBarHistory(value)
      End Set
   End Property

#End Region

End Class
