' Shows a parameter's selectable values as a drop-down list and writes the chosen one back to the
' parameter. ParamMaskCommon is built around the control with SetState as its refresh callback and
' the selection handler passed in. SetState rebuilds Items together with the parallel _values
' list, and the selection handler maps the chosen index back through _values to a parameter value.
' During a rebuild _bIgnoreEvent is set and the handler is detached, so filling the list never
' writes a value back. Items and _values must keep the same length and order, since SelectedIndex
' indexes both.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
    ''' <summary>
    ''' This Control contains a combobox to set a param of ValueType VT_UT (A List of Items ("Bold","Middle","Light")...
    ''' Implements the Interface IParamMaskControl.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1812")> _
      <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811")> _
      <DebuggerDisplay("{ToString}")> _
   Public Class DaldatorParamMaskComboBox

        ''' <summary>
        ''' Set by SetParam right after the base constructor, and the Common setter refuses Nothing,
        ''' so the null checks on it only matter for calls that arrive before SetParam has run.
        ''' </summary>
        Private _common As ParamMaskCommon
        ''' <summary>
        ''' True while SetState rebuilds the list, so the items added and the Text set during the
        ''' rebuild are not written back to the parameter by the selection handler.
        ''' </summary>
        Public _bIgnoreEvent As Boolean
        ''' <summary>
        ''' The parameter value of each listed item, in the order of Items.
        ''' </summary>
        Private _values As New System.Collections.Generic.List(Of Double)


        ''' <summary>
        ''' With no parameter the common part is still created, so Param reads Nothing instead of
        ''' failing and a parameter can be assigned later through the Param setter.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            SetParam(Nothing)
        End Sub

        Public Sub New(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            MyBase.New()
            SetParam(param)
        End Sub

        ''' <summary>
        ''' SetState is passed as the state callback and the selection handler as the last argument;
        ''' no accept callback is given, because the handler writes a selection as soon as it
        ''' changes.
        ''' </summary>
        Private Sub SetParam(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            Me._common = New ParamMaskCommon(param, Me, New ErrorProvider(), AddressOf Me.SetState, Nothing, AddressOf ComboBox_SelectedIndexChanged)
        End Sub


        ''' <summary>
        ''' Returns without writing when there is no common part, while the list is being rebuilt,
        ''' when nothing is selected (-1), or when the control is enabled, visible, focusable and
        ''' has a handle but Created is still False.
        ''' </summary>
        Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._common Is Nothing Then
                Return
            End If

            If Me._bIgnoreEvent = True Then
                Return
            End If

            If Me.SelectedIndex = -1 Then
                Return
            End If

            Dim param As DALDATOR.Core.INTERFACEs.IPARAM = Me._common.Param

            If Me.Enabled AndAlso Me.Visible AndAlso Me.CanFocus AndAlso _
                        Me.IsHandleCreated AndAlso Me.Created = False Then
                Return
            End If


            ' For DaldatorParam_ut_ut the visible text itself is the value. For other parameters
            ' the value recorded for the selected item when the list was built is written.
            If TypeOf param Is DaldatorParam_ut_ut Then
                Me._common.ParamValueWithMsgBoxOnErr = Me.Text
            Else
                ' Skips the write when the parameter already holds the item's recorded value, so
                ' reselecting the current entry sends nothing through ParamValueWithMsgBoxOnErr.
                If param.ParamValue = Me._values(Me.SelectedIndex) Then
                    Return
                End If
                Me._common.ParamValueWithMsgBoxOnErr = Me._values(Me.SelectedIndex)
            End If
        End Sub


        ''' <summary>
        ''' Rebuilds the list from the parameter's range; the presence check uses Me.Param while the
        ''' range and texts are read from the param argument.
        ''' </summary>
        Public Overridable Sub SetState(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            Try
                Me._bIgnoreEvent = True

                ' Detached here and reattached in Finally, even if building the list throws, so
                ' repeated calls do not stack subscriptions from this method and no list change
                ' reaches the handler.
                RemoveHandler SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged

                Me.Items.Clear()
                Me._values.Clear()

                Me.DropDownStyle = ComboBoxStyle.DropDownList

                If Me.Param IsNot Nothing Then

                    ' A range of exactly (0,0) gives a single disabled entry: the current display
                    ' text, or "<empty>" when that is empty, recorded with the range's Min.
                    If param.ParamRangeF = New DALDATOR.Core.Structures.RangeF(0, 0) Then
                        Me.Enabled = False
                        Dim text As String = param.ParamValueToDisplayText
                        If String.IsNullOrEmpty(text) Then
                            text = "<empty>"
                        End If
                        Me.Items.Add(text)
                        Me._values.Add(param.ParamRangeF.Min)
                        If Me.Items.Count > 0 Then
                            Me.SelectedIndex = 0
                        End If
                    Else
                        Me.Enabled = Me._common._param.ParamMaskEnabled AndAlso param.ParamValueIsReadOnly = False
                        Dim id As Integer

                        ' The loop counts upward in whole steps when Diff is positive and downward
                        ' otherwise; when Min equals Max either direction makes one pass.
                        If param.ParamRangeF.Diff > 0 Then
                            id = 1
                        Else
                            id = -1
                        End If

                        Dim width As Integer = 0
                        Dim strOld As String = Nothing

                        ' Consecutive values with the same text are merged, keeping the first
                        ' value: texts Light, Light, Middle, Bold for 0..3 give three items with
                        ' values 0, 2, 3. Empty texts become "<empty>" and skip the comparison, so
                        ' they are never merged.
                        For i As Double = param.ParamRangeF.Min To _
                         param.ParamRangeF.Max Step id

                            Dim str As String = param.GetValueDisplayText(i)
                            If String.IsNullOrEmpty(str) Then
                                str = "<empty>"
                            ElseIf Len(strOld) > 0 Then
                                If strOld.CompareTo(str) = 0 Then
                                    Continue For
                                End If
                            End If
                            strOld = str

                            Me.Items.Add(str)
                            Me._values.Add(i)

                            Dim size As Size = TextRenderer.MeasureText(str, Me.Font)
                            Dim iWidth As Integer = size.Width

                            If iWidth > width Then
                                width = iWidth
                            End If
                        Next
                        ' The widest measured text plus 15 pixels sets the drop-down width, so the
                        ' open list is at least as wide as the longest entry.
                        Me.DropDownWidth = width + 15

                        Dim text As String = param.ParamValueToDisplayText
                        If String.IsNullOrEmpty(text) Then
                            text = "<empty>"
                        End If
                        If Me.Items.Count > 0 Then
                            ' In DropDownList style, assigning Text selects the item whose text
                            ' matches the current value's display text.
                            Me.Text = text
                        End If
                    End If
                End If
            Finally
                Me._bIgnoreEvent = False
                AddHandler SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End Try
        End Sub

        Public Property Common() As ParamMaskCommon
            Get
                Return Me._common
            End Get
            Set(ByVal value As ParamMaskCommon)
                If Me._common Is value Then
                    Return
                End If
                If value Is Nothing Then
                    Throw New ArgumentNullException()
                End If
                Me._common = value
                ' Assigns the new common part's own Param back to itself, so the parameter is set
                ' again through the new ParamMaskCommon's setter.
                Me.Param = Me.Param
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base Param; a read returns Nothing while there is no common part, and a
        ''' write then throws.
        ''' </summary>
        Public Shadows Property Param() As DALDATOR.Core.INTERFACEs.IPARAM
            Get
                If Me._common Is Nothing Then
                    Return Nothing
                End If
                Return Me._common.Param
            End Get
            Set(ByVal value As DALDATOR.Core.INTERFACEs.IPARAM)
                If Me._common Is Nothing Then
                    Throw New ExNullParamException("DaldatorParamMaskLabel._common")
                End If
                Me._common.Param = value
            End Set
        End Property

    End Class
End Namespace
