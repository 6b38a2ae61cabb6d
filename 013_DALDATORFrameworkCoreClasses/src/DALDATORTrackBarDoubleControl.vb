' Implements a WinForms track bar with two thumbs that mark a sub-range ValueLow..ValueHigh inside
' Minimum..Maximum, plus a strip beside the track that moves both thumbs together. Mouse handlers
' turn a pointer position into a value with Value(e) and hit-test through the same rectangle
' helpers that OnPaint draws with, so hit-testing and drawing share one geometry. Values then
' change through the property setters or the Increment/Decrement methods, which check
' IsValidValue* first so the limits and MinDiff hold. Each setter validates, raises ValueChanged
' followed by ValueLowChanged or ValueHighChanged, and invalidates. The flags _vIgnoreChecking and
' _IgnoreRefresh let SetDefaultValues and the strip drag assign several values without
' intermediate checks or repaints. Under Horizontal the track runs top to bottom with the highest
' value at the top; under Vertical it runs left to right.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports System.Windows.Forms.VisualStyles

''' <summary>
''' ToString below feeds the debugger display, so the debugger shows the outer and inner range
''' instead of the type name.
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")>
<DefaultEvent("ValueChanged")>
Public Class DALDATORTrackBarDoubleControl
    Inherits Control

#Region "Properties"

    ''' <summary>
    ''' Set only by mouse handling. It decides which thumb the mouse wheel moves, which thumb paints
    ''' in its focus colour, and which part stays Hot when the pointer leaves it.
    ''' </summary>
    <Description("The THUMB that had focus last.")>
    Public Property SelectedTHUMB As Enums.THUMBs
        Get
            Return _vSelectedTHUMB
        End Get
        Private Set(value As Enums.THUMBs)
            If _vSelectedTHUMB <> value Then
                _vSelectedTHUMB = value
            End If
        End Set
    End Property
    Private _vSelectedTHUMB As Enums.THUMBs

    ''' <summary>
    ''' A new Range is built from the current ValueLow and ValueHigh on every read, so it reflects
    ''' the values at the moment of the call.
    ''' </summary>
    Overridable ReadOnly Property InnerRange As Range
        Get
            Return New Range(ValueLow, ValueHigh)
        End Get
    End Property

    Overridable ReadOnly Property Range As Range
        Get
            Return New Range(Minimum, Maximum)
        End Get
    End Property

    <Description("The position of the left slider.")>
    Public Property ValueLow() As Integer
        Get
            Return _valueLow
        End Get
        Set(ByVal value As Integer)
            ' With _vIgnoreChecking set, both the validation and the unchanged-value early return
            ' are skipped, so even an identical value goes on to raise the events. The strip drag
            ' relies on this to fire events after it has written the field directly.
            If Not _vIgnoreChecking Then
                If value < Minimum OrElse value > Maximum Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'ValueLow'. 'ValueLow' should be between 'Minimum={1}' and 'Maximum={2}'.",
                                                              value.ToString(), Minimum, Maximum), "ValueLow")
                End If

                ' Equality with ValueHigh is accepted here. MinDiff is not checked by this setter
                ' and is enforced only by the mouse and increment paths through
                ' IsValidValueTHUMBLow.
                If value > ValueHigh Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'ValueLow'. 'ValueLow' should be less than 'ValueHigh={1}'.",
                                                              value.ToString(), ValueHigh), "ValueLow")
                End If

                If _valueLow = value Then
                    Return
                End If
            End If

            ' The flag stays True while ValueChanged and then ValueLowChanged run, so a handler of
            ' the shared ValueChanged event can read ValueLowIsChanging to tell which thumb moved.
            ' If a handler throws, the flag remains True.
            _ValueLowIsChanging = True
            _valueLow = value
            OnValueChanged(EventArgs.Empty)
            OnValueLowChanged(EventArgs.Empty)
            _ValueLowIsChanging = False

            ' SetDefaultValues sets _IgnoreRefresh so that a batch of assignments ends with a
            ' single repaint.
            If Not _IgnoreRefresh Then
                Invalidate()
            End If
        End Set
    End Property

    Private _valueLow As Integer

    <Description("Ruft einen Wert ab, der angibt, ob die Eigenschaft ValueLow im Moment geändert wird.")>
    Public ReadOnly Property ValueLowIsChanging() As Boolean
        Get
            Return _ValueLowIsChanging
        End Get
    End Property

    Private _ValueLowIsChanging As Boolean

    <Description("The position of the right slider.")>
    Public Property ValueHigh() As Integer
        Get
            Return _valueHigh
        End Get
        Set(ByVal value As Integer)
            If Not _vIgnoreChecking Then
                If value < Minimum OrElse value > Maximum Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'ValueHigh'. 'ValueHigh' should be between 'Minimum={1}' and 'Maximum={2}'.",
                                                              value.ToString(), Minimum, Maximum), "ValueHigh")
                End If

                ' This mirrors ValueLow: equality with ValueLow passes, and the MinDiff gap is
                ' left to IsValidValueTHUMBHigh.
                If value < ValueLow Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'ValueHigh'. 'ValueHigh' should be greater than 'ValueLow={1}'.",
                                                              value.ToString(), ValueLow), "ValueLow")
                End If

                If _valueHigh = value Then
                    Return
                End If
            End If

            ' Same flag pattern as ValueLow: ValueHighIsChanging is True only while ValueChanged
            ' and ValueHighChanged run.
            _ValueHighIsChanging = True
            _valueHigh = value
            OnValueChanged(EventArgs.Empty)
            OnValueHighChanged(EventArgs.Empty)
            _ValueHighIsChanging = False

            If Not _IgnoreRefresh Then
                Invalidate()
            End If
        End Set
    End Property

    Private _valueHigh As Integer

    <Description("Ruft einen Wert ab, der angibt, ob die Eigenschaft ValueHigh im Moment geändert wird.")>
    Public ReadOnly Property ValueHighIsChanging() As Boolean
        Get
            Return _ValueHighIsChanging
        End Get
    End Property

    Private _ValueHighIsChanging As Boolean

    <Description("The minimum value.")>
    Public Property Minimum() As Integer
        Get
            Return _vMinimum
        End Get
        Set(ByVal value As Integer)
            ' Only the ordering against Maximum is checked. ValueLow, ValueHigh and MinDiff keep
            ' their values, so narrowing the limits can leave them outside the new range until
            ' they are reassigned.
            If Not _vIgnoreChecking Then
                If value >= Maximum Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'Minimum'. 'Minimum' should be less than 'Maximum={1}'.",
                                                              value.ToString(), Maximum), "Minimum")
                End If

                If _vMinimum = value Then
                    Return
                End If
            End If

            _vMinimum = value

            If Not _IgnoreRefresh Then
                Invalidate()
            End If
        End Set
    End Property

    Private _vMinimum As Integer

    <Description("The minimum difference between ValueLow and ValueHigh.")>
    Public Property MinDiff() As Integer
        Get
            Return _vMinDiff
        End Get
        Set(ByVal value As Integer)
            If Not _vIgnoreChecking Then
                ' The accepted range is 1 to Maximum - Minimum inclusive; with Minimum 0 and
                ' Maximum 10, a MinDiff of 10 passes and 11 throws.
                If value <= 0 Then
                    Throw New ArgumentException("The minimum difference between ValueLow and ValueHigh should be greater than or the same as 1.")
                End If

                If value > Maximum - Minimum Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'MinDiff'. 'MinDiff' should be less than " & (Maximum - Minimum) & ".",
                                                              value.ToString()), "MinDiff")
                End If

                If _vMinDiff = value Then
                    Return
                End If
            End If

            _vMinDiff = value

            If Not _IgnoreRefresh Then
                Invalidate()
            End If
        End Set
    End Property

    Private _vMinDiff As Integer

    <Description("The maximum value.")>
    Public Property Maximum() As Integer
        Get
            Return _vMaximum
        End Get
        Set(ByVal value As Integer)
            ' As with Minimum, only the ordering against the other limit is checked.
            If Not _vIgnoreChecking Then
                If value <= Minimum Then
                    Throw New ArgumentException(String.Format("Value of '{0}' is not valid for 'Maximum'. 'Maximum' should be greater than 'Minimum={1}'.",
                                                              value.ToString(), Minimum), "Maximum")
                End If

                If _vMaximum = value Then
                    Return
                End If
            End If

            _vMaximum = value

            If Not _IgnoreRefresh Then
                Invalidate()
            End If
        End Set
    End Property

    Private _vMaximum As Integer

    <Description("The orientation of the control.")>
    Public Property Orientation() As Orientation
        Get
            Return _vOrientation
        End Get
        Set(ByVal value As Orientation)
            If _vOrientation <> value Then
                _vOrientation = value

                ' Horizontal expects a tall control and Vertical a wide one; if the shape does
                ' not match, width and height are swapped. The early Exit Select skips only
                ' the swap when no swap was needed.
                Select Case _vOrientation
                    Case Orientation.Horizontal
                        If Height >= Width Then
                            Exit Select
                        End If
                        Size = New Size(Height, Width)

                    Case Orientation.Vertical
                        If Width >= Height Then
                            Exit Select
                        End If
                        Size = New Size(Height, Width)
                End Select

                ' The repaint happens whether or not a swap occurred; a swap also raises
                ' SizeChanged, which invalidates again.
                Invalidate()
            End If
        End Set
    End Property

    Private _vOrientation As Orientation

    <Description("The amount of positions the closest slider moves when the control is clicked.")>
    Public Property SmallChange() As Integer
        Get
            Return _vSmallChange
        End Get
        Set(ByVal value As Integer)
            ' The assignment happens whenever the value differs or checking is off. The Increment
            ' and Decrement methods step by exactly one, independent of this value.
            If _vIgnoreChecking OrElse _vSmallChange <> value Then
                _vSmallChange = value
            End If
        End Set
    End Property

    Private _vSmallChange As Integer

    ''' <summary>
    ''' Selects how OnPaint layers and draws the track and thumbs. The setter does not invalidate,
    ''' so a new style appears at the next repaint.
    ''' </summary>
    <Description("The amount of positions the closest slider moves when the control is clicked.")>
    Public Property DrawnStyle() As Enums.TrackBarDrawnStyle
        Get
            Return _vDrawnStyle
        End Get
        Set(ByVal value As Enums.TrackBarDrawnStyle)
            If _vDrawnStyle <> value Then
                _vDrawnStyle = value
            End If
        End Set
    End Property

    Private _vDrawnStyle As Enums.TrackBarDrawnStyle

#End Region

#Region "'COLOR PROPERTIES'"

    ''' <summary>
    ''' Stores the colour used while the high thumb is SelectedTHUMB and the colour used otherwise.
    ''' It repaints only once a window handle exists, so the constructor can call it before the
    ''' control is shown.
    ''' </summary>
    Overridable Sub SetTHUMHighColor(vFocusColor As Color, vLostColor As Color)
        _vTHUMB_High_FocusColor = vFocusColor
        _vTHUMB_High_LostColor = vLostColor
        If Me.IsHandleCreated Then
            Invalidate()
        End If
    End Sub

    Private _vTHUMB_High_FocusColor As Color
    Private _vTHUMB_High_LostColor As Color
    ''' <summary>
    ''' Same as SetTHUMHighColor, for the low thumb.
    ''' </summary>
    Overridable Sub SetTHUMLowColor(vFocusColor As Color, vLostColor As Color)
        _vTHUMB_Low_FocusColor = vFocusColor
        _vTHUMB_Low_LostColor = vLostColor
        If Me.IsHandleCreated Then
            Invalidate()
        End If
    End Sub

    Private _vTHUMB_Low_FocusColor As Color
    Private _vTHUMB_Low_LostColor As Color

#End Region

#Region "'Focus Handling Events'"

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)

    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)

    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnStyleChanged(e As EventArgs)
        MyBase.OnStyleChanged(e)
    End Sub

    ''' <summary>
    ''' When True, the value and limit setters skip their own Invalidate. Only SetDefaultValues sets
    ''' it.
    ''' </summary>
    Private _IgnoreRefresh As Boolean

    ''' <summary>
    ''' Converts a mouse position to a track value as a proportion of the control's full height or
    ''' width, then adds Minimum. Horizontal measures from the bottom, so higher values sit at the
    ''' top: with Height 200, Y 50 and range 0..10, (150/200)*10 = 7.5, and CInt rounds half to
    ''' even, giving 8. Vertical with Width 100 and X 25 gives 2.5, which rounds to 2. The result is
    ''' not clamped; callers test it with IsValidValue*.
    ''' </summary>
    Private Function Value(ByVal e As MouseEventArgs) As Integer
        Dim vValue As Integer = 0
        Select Case Orientation
            Case Orientation.Horizontal
                vValue = CInt(((Height - e.Location.Y) / Height) * (Maximum - Minimum))
            Case Orientation.Vertical
                vValue = CInt((e.Location.X / Width) * (Maximum - Minimum))
        End Select
        Return Minimum + vValue
    End Function

    ''' <summary>
    ''' Gradient colours painted behind the strip bitmap; SetTHUMBImage sets them.
    ''' </summary>
    Private _vFilledTopColor As Color
    Private _vFilledBottomColor As Color
#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Repaints so the thumbs switch between their colours and the ControlDark disabled look.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Hover state and cursor are updated first, then each active drag mode applies the pointer
    ''' value. Any move without the left button held ends that drag, which covers a button released
    ''' outside the control.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        SetTHUMBState(e.Location, TrackBarThumbState.Hot)
        SetTHUMBToolTip(e.Location)
        Dim vNewValue As Integer = Value(e)

        If _vIsDraggingTHUMBLow Then
            If e.Button <> MouseButtons.Left Then
                _vIsDraggingTHUMBLow = False
            Else
                ' Invalid positions are ignored rather than clamped, so a fast drag past a limit
                ' leaves the thumb at its last valid value.
                If IsValidValueTHUMBLow(vNewValue) Then
                    Me.ValueLow = vNewValue
                End If
            End If
        End If

        If _vIsDraggingTHUMBHigh Then
            If e.Button <> MouseButtons.Left Then
                _vIsDraggingTHUMBHigh = False
            Else
                If IsValidValueTHUMBHigh(vNewValue) Then
                    Me.ValueHigh = vNewValue
                End If
            End If
        End If

        ' Strip drag: the offset from the press position is added to both saved start values, so
        ' the gap between the thumbs is kept. Starting from Low 2, High 5 with the press at value
        ' 4, a pointer value of 6 gives offset 2 and the pair 4..7.
        If _vIsDraggingTHUMBDiff Then
            vNewValue -= _vSavedStartValue
            If e.Button <> MouseButtons.Left Then
                _vIsDraggingTHUMBDiff = False
            Else
                If IsValidValueTHUMBDiff(_vSavedStartLow + vNewValue, _vSavedStartHigh + vNewValue) Then
                    ' The fields are written first because assigning ValueHigh through a checking
                    ' setter while ValueLow still holds its older value could break the ordering
                    ' check. Reassigning each property to itself with checking off then raises the
                    ' change events and invalidates. Each such move therefore raises ValueChanged
                    ' twice, even when the offset did not change.
                    _valueHigh = _vSavedStartHigh + vNewValue
                    _valueLow = _vSavedStartLow + vNewValue
                    _vIgnoreChecking = True
                    Me.ValueHigh = Me.ValueHigh
                    Me.ValueLow = Me.ValueLow
                    _vIgnoreChecking = False
                End If
            End If
        End If
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Taking focus lets the control receive the mouse-wheel input that OnMouseWheel handles.
        Me.Focus()

        SetTHUMBState(e.Location, TrackBarThumbState.Pressed)
        SetTHUMBToolTip(e.Location)

        ' The Pressed state comes from the SetTHUMBState call just above. The priority is strip,
        ' then low thumb, then high thumb, because each later test runs only if the earlier one
        ' did not start a drag. SetTHUMBState has already demoted the strip when a thumb is also
        ' pressed.
        _vIsDraggingTHUMBDiff = _vTHUMBDiffState = TrackBarThumbState.Pressed

        If Not _vIsDraggingTHUMBDiff Then
            _vIsDraggingTHUMBLow = _vTHUMBLowState = TrackBarThumbState.Pressed
        End If

        If Not _vIsDraggingTHUMBLow Then
            _vIsDraggingTHUMBHigh = _vTHUMBHighState = TrackBarThumbState.Pressed
        End If

        ' SelectedTHUMB is assigned in High, Low, Strip order, so the last matching drag mode
        ' wins.
        If _vIsDraggingTHUMBHigh Then
            SelectedTHUMB = Enums.THUMBs.THUMB_High
        End If

        If _vIsDraggingTHUMBLow Then
            SelectedTHUMB = Enums.THUMBs.THUMB_Low
        End If

        If _vIsDraggingTHUMBDiff Then
            SelectedTHUMB = Enums.THUMBs.THUMB_Difference
            ' The start pointer value and both values are saved so OnMouseMove applies offsets
            ' relative to the press instead of accumulating per-move steps.
            _vSavedStartValue = Value(e)
            _vSavedStartHigh = ValueHigh
            _vSavedStartLow = ValueLow
        End If

        ' A click outside the thumbs and the strip steps the nearest thumb one position toward the
        ' click. Under Horizontal, a click above the thumb rectangle's top edge increments because
        ' higher values sit at the top. Under Vertical, a click left of its left edge decrements.
        If Not _vIsDraggingTHUMBLow AndAlso Not _vIsDraggingTHUMBHigh AndAlso Not _vIsDraggingTHUMBDiff Then
            Select Case GetClosestSlider(e.Location)
                Case Enums.THUMBs.THUMB_Low
                    Select Case Me.Orientation
                        Case Orientation.Horizontal
                            If e.Y < GetTHUMBLowRectangle().Y Then
                                IncrementTHUMBLow()
                            Else
                                DecrementTHUMBLow()
                            End If

                        Case Orientation.Vertical
                            If e.X < GetTHUMBLowRectangle().X Then
                                DecrementTHUMBLow()
                            Else
                                IncrementTHUMBLow()
                            End If
                    End Select
                    Me.SelectedTHUMB = Enums.THUMBs.THUMB_Low

                Case Enums.THUMBs.THUMB_High
                    Select Case Me.Orientation
                        Case Orientation.Horizontal
                            If e.Y < GetTHUMBHighRectangle().Y Then
                                IncrementTHUMBHigh()
                            Else
                                DecrementTHUMBHigh()
                            End If


                        Case Orientation.Vertical
                            If e.X < GetTHUMBHighRectangle().X Then
                                DecrementTHUMBHigh()
                            Else
                                IncrementTHUMBHigh()
                            End If
                    End Select
                    Me.SelectedTHUMB = Enums.THUMBs.THUMB_High
            End Select
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' A Nothing argument skips the base call but still ends all drags, so the method can be called
    ''' directly to cancel dragging.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If e IsNot Nothing Then
            MyBase.OnMouseUp(e)
        End If
        _vIsDraggingTHUMBLow = False
        _vIsDraggingTHUMBHigh = False
        _vIsDraggingTHUMBDiff = False

        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        SetTHUMBToolTip(New Point(-1, -1))
    End Sub

    ''' <summary>
    ''' The wheel moves only the SelectedTHUMB, one position per event whatever the size of the
    ''' delta. For the strip, both values shift together.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If e.Delta <> 0 Then
            If SelectedTHUMB = Enums.THUMBs.THUMB_High Then
                If e.Delta > 0 Then
                    IncrementTHUMBHigh()
                Else
                    DecrementTHUMBHigh()
                End If

            ElseIf SelectedTHUMB = Enums.THUMBs.THUMB_Low Then
                If e.Delta > 0 Then
                    IncrementTHUMBLow()
                Else
                    DecrementTHUMBLow()
                End If
            ElseIf SelectedTHUMB = Enums.THUMBs.THUMB_Difference Then
                If e.Delta > 0 Then
                    IncrementTHUMBDiff()
                Else
                    DecrementTHUMBDiff()
                End If

            End If
        End If
    End Sub
#End Region

#Region "'PROPERTIES CHANGED EVENTS'"

    Private Sub SetTHUMBToolTip(ByVal vLocation As Point)
    End Sub

    ''' <summary>
    ''' Each of the three parts takes vNewState when vLocation lies inside its rectangle, otherwise
    ''' Hot if it is SelectedTHUMB, otherwise Normal. Once a dragged part has turned Hot, later
    ''' calls change nothing until the drag ends.
    ''' </summary>
    Private Sub SetTHUMBState(ByVal vLocation As Point, ByVal vNewState As TrackBarThumbState)
        ' Only change the state of the thumb if the user is not dragging anything
        If Not ((_vTHUMBLowState = TrackBarThumbState.Hot AndAlso _vIsDraggingTHUMBLow) _
                Or (_vTHUMBHighState = TrackBarThumbState.Hot AndAlso _vIsDraggingTHUMBHigh) _
                Or (_vTHUMBDiffState = TrackBarThumbState.Hot AndAlso _vIsDraggingTHUMBDiff)) Then

            Dim vLowThumbRect As Rectangle = GetTHUMBLowRectangle()
            Dim vHighThumbRect As Rectangle = GetTHUMBHighRectangle()
            Dim vDiffThumbRect As Rectangle = GetTHUMBDiffRectangle()

            If vLowThumbRect.Contains(vLocation) Then
                _vTHUMBLowState = vNewState
            ElseIf SelectedTHUMB = Enums.THUMBs.THUMB_Low Then
                _vTHUMBLowState = TrackBarThumbState.Hot
            Else
                _vTHUMBLowState = TrackBarThumbState.Normal
            End If

            If vHighThumbRect.Contains(vLocation) Then
                _vTHUMBHighState = vNewState
            ElseIf SelectedTHUMB = Enums.THUMBs.THUMB_High Then
                _vTHUMBHighState = TrackBarThumbState.Hot
            Else
                _vTHUMBHighState = TrackBarThumbState.Normal
            End If

            If vDiffThumbRect.Contains(vLocation) Then
                _vTHUMBDiffState = vNewState
            ElseIf SelectedTHUMB = Enums.THUMBs.THUMB_Difference Then
                _vTHUMBDiffState = TrackBarThumbState.Hot
            Else
                _vTHUMBDiffState = TrackBarThumbState.Normal
            End If

            ' The hand cursor appears over any of the three parts.
            If vLowThumbRect.Contains(vLocation) OrElse vHighThumbRect.Contains(vLocation) OrElse vDiffThumbRect.Contains(vLocation) Then
                Cursor = Cursors.Hand
            Else
                Cursor = Cursors.Default
            End If

            ' When a thumb and the strip both contain the point, the thumb wins. This keeps
            ' OnMouseDown from starting a strip drag on a thumb.
            If (_vTHUMBHighState = TrackBarThumbState.Pressed Or _vTHUMBLowState = TrackBarThumbState.Pressed) AndAlso _vTHUMBDiffState = TrackBarThumbState.Pressed Then
                _vTHUMBDiffState = TrackBarThumbState.Normal
            End If
        End If
    End Sub

    ''' <summary>
    ''' A convenience overload for mouse handling: it creates a Graphics only to query the themed
    ''' thumb size and disposes it afterwards, whereas OnPaint passes its own Graphics.
    ''' </summary>
    Private Function GetTHUMBLowRectangle() As Rectangle
        Using vG As Graphics = CreateGraphics()
            Return GetTHUMBLowRectangle(vG)
        End Using
    End Function

    Private Function GetTHUMBLowRectangle(ByVal g As Graphics) As Rectangle
        Return GetTHUMBRectangle(RelativeValue(Me.ValueLow), g, Enums.THUMBs.THUMB_Low)
    End Function

    Private Function GetTHUMBDiffRectangle() As Rectangle
        Using vG As Graphics = CreateGraphics()
            Return GetTHUMBDiffRectangle(vG)
        End Using
    End Function

    ''' <summary>
    ''' Builds the strip as a band 20 pixels thick. Under Horizontal it runs along the right edge
    ''' from the high thumb's top to the low thumb's bottom; with Low at y 160, High at y 0 and
    ''' 11-pixel thumbs it is 171 tall. Under Vertical it runs along the top edge from the low
    ''' thumb's left to the high thumb's right.
    ''' </summary>
    Private Function GetTHUMBDiffRectangle(ByVal g As Graphics) As Rectangle
        Dim vTHUMBDiffRect As Rectangle
        Dim vTHUMBLowRect As Rectangle = GetTHUMBLowRectangle(g)
        Dim vTHUMBHighRect As Rectangle = GetTHUMBHighRectangle(g)
        Dim vHeight As Integer = 20

        Select Case Me.Orientation
            Case Orientation.Horizontal
                vTHUMBDiffRect = New Rectangle(Me.Width - vHeight, vTHUMBHighRect.Top, vHeight, vTHUMBLowRect.Bottom - vTHUMBHighRect.Top)
            Case Orientation.Vertical
                vTHUMBDiffRect = New Rectangle(vTHUMBLowRect.Left, 0, vTHUMBHighRect.Right - vTHUMBLowRect.Left, vHeight)
        End Select

        Return vTHUMBDiffRect
    End Function

    Private Function GetTHUMBHighRectangle() As Rectangle
        Using vG As Graphics = Me.CreateGraphics()
            Return GetTHUMBHighRectangle(vG)
        End Using
    End Function

    Private Function GetTHUMBHighRectangle(ByVal g As Graphics) As Rectangle
        Return GetTHUMBRectangle(RelativeValue(Me.ValueHigh), g, Enums.THUMBs.THUMB_High)
    End Function

    ''' <summary>
    ''' Places a thumb of the themed size, or a fixed 21x11 or 11x21 fallback, along the track.
    ''' Subtracting RelativeValue(Minimum) turns the raw ratio into (value - Minimum)/(Maximum -
    ''' Minimum). Horizontal example: Height 212 and a 21x11 thumb give half = CInt(5.5) = 6 and a
    ''' track height of 212 - 12 = 200. ValueLow 2 in 0..10 then gives 0.2*200 = 40, so the top is
    ''' at y = 200 - 40 = 160, and the thumb is centred across the width. Under Vertical the left
    ''' edge is fraction*trackWidth, centred across the height.
    ''' </summary>
    Private Function GetTHUMBRectangle(ByVal vRelativeValue As Double, ByVal g As Graphics, ByVal vTHUMB As Enums.THUMBs) As Rectangle
        Dim vRect As Rectangle

        Select Case Me.Orientation
            Case Orientation.Vertical
                Dim thumbHorizontalSize As Size
                If TrackBarRenderer.IsSupported Then
                    thumbHorizontalSize = TrackBarRenderer.GetBottomPointingThumbSize(g, TrackBarThumbState.Normal)
                Else
                    thumbHorizontalSize = New Size(11, 21)
                End If
                Dim half As Integer = CInt(thumbHorizontalSize.Width / 2.0)
                Dim trackHorizontalSize As Integer = Me.GetTrackRectangle(half).Width
                Dim distance As Object = vRelativeValue - Me.RelativeValue(Me.Minimum)
                distance = CInt(distance * trackHorizontalSize)
                Dim halfHorizontal As New Integer()
                halfHorizontal = CInt((Me.Height - thumbHorizontalSize.Height) / 2.0)

                vRect = New Rectangle(New Point(CInt(distance), halfHorizontal), thumbHorizontalSize)
            Case Orientation.Horizontal
                Dim thumbVerticalSize As Size
                If TrackBarRenderer.IsSupported Then
                    thumbVerticalSize = TrackBarRenderer.GetRightPointingThumbSize(g, TrackBarThumbState.Normal)
                Else
                    thumbVerticalSize = New Size(21, 11)
                End If : Dim half As Integer = CInt(thumbVerticalSize.Height / 2.0)
                Dim trackVerticalSize As Integer = Me.GetTrackRectangle(half).Height
                Dim distance As Object = vRelativeValue - Me.RelativeValue(Me.Minimum)
                distance = trackVerticalSize - CInt(distance * trackVerticalSize)
                Dim halfVertical As New Integer()
                halfVertical = CInt((Me.Width - thumbVerticalSize.Width) / 2.0)
                vRect = New Rectangle(New Point(halfVertical, CInt(distance)), thumbVerticalSize)
        End Select

        Return vRect
    End Function

    ''' <summary>
    ''' Divides the raw value by the span without subtracting Minimum; callers subtract
    ''' RelativeValue(Minimum) themselves to get the fraction.
    ''' </summary>
    Private Function RelativeValue(ByVal value As Integer) As Double
        Dim difference As Integer = Me.Maximum - Me.Minimum
        If difference <> 0 Then
            Return (CDbl(value) / CDbl(difference))
        Else
            Return ValueLow
        End If

    End Function

    ''' <summary>
    ''' Builds a 4-pixel track centred across the control and inset by vBorder at both ends of its
    ''' length. Callers pass half the thumb length, so thumb positions line up with the track ends.
    ''' </summary>
    Private Function GetTrackRectangle(ByVal vBorder As Integer) As Rectangle
        Dim vTrackRect As Rectangle

        Select Case Me.Orientation
            Case Orientation.Horizontal
                vTrackRect = New Rectangle(CInt(Me.Width / 2.0) - 3, vBorder, 4, Me.Height - 2 * vBorder)
            Case Orientation.Vertical
                vTrackRect = New Rectangle(vBorder, CInt(Me.Height / 2.0) - 3, Me.Width - 2 * vBorder, 4)
        End Select

        Return vTrackRect
    End Function

    ''' <summary>
    ''' Assigns all limits and values in one batch with validation and per-property repaints off,
    ''' then repaints once; nothing happens if every argument already matches. Because checks are
    ''' off, the caller must pass Minimum &lt; Maximum, Minimum &lt;= ValueLow &lt;= ValueHigh &lt;=
    ''' Maximum and MinDiff &gt;= 1. Each value setter still raises its change events, even for an
    ''' unchanged value.
    ''' </summary>
    Public Sub SetDefaultValues(Optional ByVal vMaximum As Integer = 10, Optional ByVal vMinimum As Integer = 0, Optional ByVal vValueHigh As Integer = 10, Optional ByVal vValueLow As Integer = 0, Optional ByVal vMinDiff As Integer = 1, Optional ByVal vSmallChange As Integer = 1)
        If _vSmallChange <> vSmallChange OrElse _vMaximum <> vMaximum OrElse _vMinimum <> vMinimum _
                OrElse _valueHigh <> vValueHigh OrElse _valueLow <> vValueLow OrElse _vMinDiff <> vMinDiff Then

            _vIgnoreChecking = True
            _IgnoreRefresh = True
            SmallChange = vSmallChange
            Maximum = vMaximum
            Minimum = vMinimum
            ValueHigh = vValueHigh
            ValueLow = vValueLow
            MinDiff = vMinDiff
            _vIgnoreChecking = False
            _IgnoreRefresh = False
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Raises ValueLow by one, capped at Maximum, and only if the MinDiff gap below ValueHigh still
    ''' holds: with High 7 and MinDiff 2, Low stops at 5. The final Invalidate repaints even when
    ''' nothing changed.
    ''' </summary>
    Public Sub IncrementTHUMBLow()
        Dim newValue As Integer = Math.Min(ValueLow + 1, Maximum)
        If IsValidValueTHUMBLow(newValue) Then
            ValueLow = newValue
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Raises ValueHigh by one, capped at Maximum. The lower bound against ValueLow + MinDiff
    ''' already holds when moving up.
    ''' </summary>
    Public Sub IncrementTHUMBHigh()
        Dim newValue As Integer = Math.Min(ValueHigh + 1, Maximum)
        If IsValidValueTHUMBHigh(newValue) Then
            ValueHigh = newValue
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Shifts both values up by one. ValueHigh is set first so that, while ValueLow still holds its
    ''' old value, the ordering check in the setter passes; DecrementTHUMBDiff sets ValueLow first
    ''' for the same reason. When ValueHigh is already at Maximum the check fails and nothing moves.
    ''' </summary>
    Public Sub IncrementTHUMBDiff()
        Dim newValueHigh As Integer = ValueHigh + 1
        Dim newValueLow As Integer = ValueLow + 1

        If IsValidValueTHUMBDiff(newValueLow, newValueHigh) Then
            ValueHigh = newValueHigh
            ValueLow = newValueLow
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Lowers ValueLow by one, floored at Minimum; IsValidValueTHUMBLow still applies, though
    ''' moving down only widens the gap.
    ''' </summary>
    Public Sub DecrementTHUMBLow()
        Dim newValue As Integer = Math.Max(ValueLow - 1, Minimum)
        If IsValidValueTHUMBLow(newValue) Then
            ValueLow = newValue
        End If

        Invalidate()
    End Sub
    ''' <summary>
    ''' Lowers ValueHigh by one, floored at Minimum, but stops at ValueLow + MinDiff: with Low 3 and
    ''' MinDiff 2, High stops at 5.
    ''' </summary>
    Public Sub DecrementTHUMBHigh()
        Dim newValue As Integer = Math.Max(ValueHigh - 1, Minimum)
        If IsValidValueTHUMBHigh(newValue) Then
            ValueHigh = newValue
        End If

        Invalidate()
    End Sub
    Public Sub DecrementTHUMBDiff()
        Dim newValueHigh As Integer = ValueHigh - 1
        Dim newValueLow As Integer = ValueLow - 1

        If IsValidValueTHUMBDiff(newValueLow, newValueHigh) Then
            ValueLow = newValueLow
            ValueHigh = newValueHigh
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Combines the limits with the MinDiff gap: with Minimum 0, ValueHigh 7 and MinDiff 2, only
    ''' values 0..5 pass.
    ''' </summary>
    Private Function IsValidValueTHUMBLow(ByVal value As Integer) As Boolean
        Return value >= Minimum AndAlso value <= Maximum AndAlso value <= ValueHigh - MinDiff
    End Function

    Private Function IsValidValueTHUMBHigh(ByVal value As Integer) As Boolean
        Return value >= Minimum AndAlso value <= Maximum AndAlso value >= ValueLow + MinDiff
    End Function

    ''' <summary>
    ''' Checks only the limits, because moving both values by the same offset keeps their gap and
    ''' MinDiff needs no check.
    ''' </summary>
    Private Function IsValidValueTHUMBDiff(ByVal vLow As Integer, ByVal vHigh As Integer) As Boolean
        Return vLow >= Minimum AndAlso vLow <= Maximum AndAlso vHigh >= Minimum AndAlso vHigh <= Maximum
    End Function

    ''' <summary>
    ''' High is chosen only when both its leading and trailing edges are nearer the point than the
    ''' low thumb's edges; ties and split results go to Low. NONE is returned only for an
    ''' Orientation other than the two handled.
    ''' </summary>
    Private Function GetClosestSlider(ByVal vPoint As Point) As Enums.THUMBs
        Dim vLowThumb As Rectangle = GetTHUMBLowRectangle()
        Dim vHighThumb As Rectangle = GetTHUMBHighRectangle()

        Select Case Me.Orientation
            Case Orientation.Horizontal
                If Math.Abs(vLowThumb.Y - vPoint.Y) > Math.Abs(vHighThumb.Y - vPoint.Y) AndAlso Math.Abs(vLowThumb.Bottom - vPoint.Y) > Math.Abs(vHighThumb.Bottom - vPoint.Y) Then
                    Return Enums.THUMBs.THUMB_High
                Else
                    Return Enums.THUMBs.THUMB_Low
                End If

            Case Orientation.Vertical
                If Math.Abs(vLowThumb.X - vPoint.X) > Math.Abs(vHighThumb.X - vPoint.X) AndAlso Math.Abs(vLowThumb.Right - vPoint.X) > Math.Abs(vHighThumb.Right - vPoint.X) Then
                    Return Enums.THUMBs.THUMB_High
                Else
                    Return Enums.THUMBs.THUMB_Low
                End If
        End Select
        Return Enums.THUMBs.NONE
    End Function

    ''' <summary>
    ''' The one-argument overload runs first because it resets both colours to Color.Empty; the
    ''' colours given here then replace them. If the bitmap is rejected, the colours are still
    ''' stored.
    ''' </summary>
    Overridable Sub SetTHUMBImage(ByVal vBitmap As Bitmap, ByVal vFilledTopColor As Color, ByVal vFilledBottomColor As Color)
        SetTHUMBImage(vBitmap)
        _vFilledTopColor = vFilledTopColor
        _vFilledBottomColor = vFilledBottomColor
        Invalidate()
    End Sub
    Private _vBitmap As Bitmap

    ''' <summary>
    ''' The bitmap is held by reference and drawn stretched over the strip in OnPaint. A bitmap for
    ''' which BitmapEx.IsEmptyOrNull returns True leaves the image and colours unchanged.
    ''' </summary>
    Overridable Sub SetTHUMBImage(value As System.Drawing.Bitmap)
        If Not BitmapEx.IsEmptyOrNull(value) Then
            _vBitmap = value
            _vFilledTopColor = Color.Empty
            _vFilledBottomColor = Color.Empty
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Default indexed property: Me(New Size(10, 0)) is True because a dimension is zero or
    ''' negative. It does not look at the control's own size.
    ''' </summary>
    Default Public ReadOnly Property IsCriticalSize(Size As Size) As Boolean
        Get
            Return Size.Width <= 0 OrElse Size.Height <= 0
        End Get
    End Property

#End Region

#Region "Graphic state"

    ''' <summary>
    ''' Paint and hit states of the low thumb, high thumb and strip, set by SetTHUMBState.
    ''' OnMouseDown reads the Pressed value to start a drag.
    ''' </summary>
    Private _vTHUMBLowState As TrackBarThumbState

    Private _vTHUMBHighState As TrackBarThumbState

    Private _vTHUMBDiffState As TrackBarThumbState

    ''' <summary>
    ''' Drag modes, set in OnMouseDown and cleared by OnMouseUp or by a mouse move without the left
    ''' button.
    ''' </summary>
    Private _vIsDraggingTHUMBHigh As Boolean

    Private _vIsDraggingTHUMBLow As Boolean

    Private _vIsDraggingTHUMBDiff As Boolean

#End Region

#Region "Private Fields"

    ''' <summary>
    ''' The pointer value, ValueHigh and ValueLow at the start of a strip drag, used as the base for
    ''' offsets.
    ''' </summary>
    Private _vSavedStartValue As Integer

    Private _vSavedStartHigh As Integer

    Private _vSavedStartLow As Integer

    Private _vSavedToolTipText As String

    ''' <summary>
    ''' When True, the value and limit setters skip validation and their unchanged-value shortcut.
    ''' It is set around batch updates and direct-field updates and reset right after them.
    ''' </summary>
    Private _vIgnoreChecking As Boolean

#End Region

#Region "Constructor"

    Public Sub New()
        ' Double buffering avoids flicker from the frequent Invalidate calls in the mouse
        ' handlers.
        Me.DoubleBuffered = True
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' All fields are still zero here, so the guard in SetDefaultValues always proceeds, giving
        ' range 0..10 with both values at its ends.
        SetDefaultValues(10, 0, 10, 0, 1, 1)
        DrawnStyle = Enums.TrackBarDrawnStyle.CoveredOutlined
        SetTHUMHighColor(Color.Red, Color.LightPink)
        SetTHUMLowColor(Color.Blue, Color.LightBlue)
    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' Draws the track, the strip between the thumbs (its SetTHUMBImage image over the filled colours) and the two
    ''' thumbs where the rectangle helpers place them. CoveredOutlined: outlined thumbs in their colours over the
    ''' track; ThumbOnSides: the track over the thumbs, so they show at its sides; Trackbutton: button thumbs
    ''' (TrackBarRenderer's where supported). The selected thumb takes its focus colour, the other its lost colour.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim vLow As Rectangle = GetTHUMBLowRectangle(g)
        Dim vDiff As Rectangle = GetTHUMBDiffRectangle(g)
        ' The track is inset by half the thumb's length, the same inset GetTHUMBRectangle uses, so
        ' thumb positions match the track ends.
        Dim vTrack As Rectangle = GetTrackRectangle(CInt(If(Orientation = Orientation.Horizontal, vLow.Height, vLow.Width) / 2.0))
        If DrawnStyle <> Enums.TrackBarDrawnStyle.ThumbOnSides Then DrawTrack(g, vTrack)
        ' The empty-size test keeps LinearGradientBrush away from a zero-sized rectangle, which it
        ' rejects. The gradient is filled first and the bitmap stretched on top, so transparent
        ' parts of the image show the colours.
        If _vBitmap IsNot Nothing AndAlso vDiff.Width > 0 AndAlso vDiff.Height > 0 Then
            Using vBrush As New Drawing2D.LinearGradientBrush(vDiff, _vFilledTopColor, _vFilledBottomColor, Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(vBrush, vDiff)
            End Using
            g.DrawImage(_vBitmap, vDiff)
        End If
        DrawTHUMB(g, vLow, _vTHUMBLowState, If(SelectedTHUMB = Enums.THUMBs.THUMB_Low, _vTHUMB_Low_FocusColor, _vTHUMB_Low_LostColor))
        ' The high thumb is drawn after the low one, so it lies on top where they overlap.
        DrawTHUMB(g, GetTHUMBHighRectangle(g), _vTHUMBHighState, If(SelectedTHUMB = Enums.THUMBs.THUMB_High, _vTHUMB_High_FocusColor, _vTHUMB_High_LostColor))
        If DrawnStyle = Enums.TrackBarDrawnStyle.ThumbOnSides Then DrawTrack(g, vTrack)
    End Sub

    ''' <summary>
    ''' Under Horizontal this control's values run top to bottom, so it draws a vertical track and
    ''' vice versa. Without visual styles, a sunken 3D box is drawn instead.
    ''' </summary>
    Private Sub DrawTrack(ByVal g As Graphics, ByVal vTrack As Rectangle)
        If Not TrackBarRenderer.IsSupported Then
            g.FillRectangle(SystemBrushes.Control, vTrack)
            ControlPaint.DrawBorder3D(g, vTrack, Border3DStyle.Sunken)
        ElseIf Orientation = Orientation.Horizontal Then
            TrackBarRenderer.DrawVerticalTrack(g, vTrack)
        Else
            TrackBarRenderer.DrawHorizontalTrack(g, vTrack)
        End If
    End Sub

    ''' <summary>
    ''' A disabled control forces the Disabled state and a ControlDark fill. The Trackbutton style
    ''' draws button or themed thumbs and ignores vColor.
    ''' </summary>
    Private Sub DrawTHUMB(ByVal g As Graphics, ByVal vRect As Rectangle, ByVal vState As TrackBarThumbState, ByVal vColor As Color)
        If Not Enabled Then vState = TrackBarThumbState.Disabled
        If DrawnStyle <> Enums.TrackBarDrawnStyle.Trackbutton Then
            Using vBrush As New SolidBrush(If(Enabled, vColor, SystemColors.ControlDark))
                g.FillRectangle(vBrush, vRect)
            End Using
            If DrawnStyle = Enums.TrackBarDrawnStyle.CoveredOutlined Then ControlPaint.DrawBorder(g, vRect, SystemColors.ControlDarkDark, ButtonBorderStyle.Solid)
        ElseIf Not TrackBarRenderer.IsSupported Then
            ControlPaint.DrawButton(g, vRect, If(Not Enabled, ButtonState.Inactive, If(vState = TrackBarThumbState.Pressed, ButtonState.Pushed, ButtonState.Normal)))
        ElseIf Orientation = Orientation.Horizontal Then
            TrackBarRenderer.DrawRightPointingThumb(g, vRect, vState)
        Else
            TrackBarRenderer.DrawBottomPointingThumb(g, vRect, vState)
        End If
    End Sub

#End Region

#Region "Disposed"

    Private Sub DALDATORTrackBarDoubleControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub

#End Region

#Region "Size ByVal Size As Size CHANGED"

    Private Sub DALDATORTrackBarDoubleControl_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' All geometry derives from the current size, so any resize needs a repaint.
        Me.Invalidate()
    End Sub

    Public Overrides Function ToString() As String
        ' Range and InnerRange are read only while the control is not disposed; otherwise the base
        ' text is returned.
        If IsDisposed Then
            Return MyBase.ToString
        Else
            Return String.Format("Range=({0},{1}); InnerRange=({2},{3})",
                            Range.Min, Range.Max, InnerRange.Min, InnerRange.Max)
        End If
    End Function

#End Region

#Region "EVENTS"

#Region "OnValueChanged"

    ''' <summary>
    ''' Each setter run raises ValueChanged before ValueLowChanged or ValueHighChanged; a strip drag
    ''' or a SetDefaultValues call raises both pairs.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    Event ValueHighChanged(sender As Object, e As EventArgs)
    Event ValueLowChanged(sender As Object, e As EventArgs)



    ''' <summary>
    ''' Public and overridable, so a subclass can intercept the shared notification; the setters
    ''' call it before the specific event.
    ''' </summary>
    Public Overridable Sub OnValueChanged(ByVal e As EventArgs)
        RaiseEvent ValueChanged(Me, e)
    End Sub

    Overridable Sub OnValueLowChanged(ByVal e As EventArgs)
        RaiseEvent ValueLowChanged(Me, e)
    End Sub
    Overridable Sub OnValueHighChanged(ByVal e As EventArgs)
        RaiseEvent ValueHighChanged(Me, e)
    End Sub

#End Region

#End Region


End Class
