' Abstract numeric text box kept in step with another control. A ToolTimer tick calls SetState,
' which pulls the enabled flag, the allowed range and the value through the subclass's Get_
' methods. User edits travel the other way, through Accepting and Set_value_ToControl.
' _IgnoreAccept is raised around each programmatic SetRange and Setvalue, and both input handlers
' drop events while it is set. Any failure while reading from or writing to the control is wrapped
' in ExConsoleException and reported, not rethrown.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
<ToolboxBitmap(GetType(TextBoxInput))> _
Public MustInherit Class ToolTextBoxInputBase
    Inherits TextBoxInput
    Implements ITool


#Region "Language"

    Dim _Language As INTERFACEs.ILanguage

    Public Event _LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    <DebuggerNonUserCode()> _
    Public Overloads Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
        Me.OnLanguageChanged(New LanguageChangedEventArgs((Me.Language)))
    End Sub
    Public Sub SetLanguage(value As ILanguage) Implements ILanguageProperty.SetLanguage
        If Me._Language Is value Then Return
        Me._Language = value
        Me.OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public ReadOnly Property Language As ILanguage Implements ILanguageProperty.Language
        <DebuggerNonUserCode()> _
        Get
            Return Me._Language
        End Get
    End Property

#End Region

    Friend WithEvents _Timer As ToolTimer
    Friend _ShortCutKeys As Keys

    Friend _IgnoreAccept As Boolean

    Public Sub New()
        MyBase.New()
        ' The default poll interval is 100 ms; a subclass chooses another interval through the
        ' Integer constructor.
        Me.CreateInstance(100)
    End Sub

    Public Sub New(ByVal vInterval As Integer)
        MyBase.New
        Me.CreateInstance(vInterval)
    End Sub


    Friend Overloads Sub CreateInstance(ByVal vInterval As Integer)
        Me._Timer = New ToolTimer(Me)
        Me._Timer.Interval = vInterval
        Me._Timer.Enabled = True
        Me.Name = Me.GetType.Name
        Me.TextAlign = HorizontalAlignment.Center
        Me.SetInputType(Enums.TextBoxInputType.Int)
        Me.SetBackColorGood(Color.White)
        Me.SetShortCutKeys(Keys.None)
        Me.PerformLanguageChanged()
        ' As in the label base, SetState runs inside the base constructor, so the subclass's Get_
        ' methods are called before its own fields are initialized.
        Me.SetState()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        Me._Timer.Enabled = False
        Me._Timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub _Timer_Disposed(sender As Object, e As System.EventArgs) Handles _Timer.Disposed
    End Sub

    Private Sub _Timer_Tick(sender As Object, e As System.EventArgs) Handles _Timer.Tick
        Try
            Me.SetState()
        Catch ex As Exception
            Basics.HandleException(Me, ex)
            Exit Sub
        End Try
    End Sub

    Public Sub SetState() Implements IToolStateFunction.SetState
        ' Enabled is copied only when the concrete subclass also implements IToolEnabledProperty;
        ' otherwise the base Enabled is left untouched.
        If TypeOf Me Is IToolEnabledProperty Then
            With Me
                .Enabled = CType(Me, IToolEnabledProperty).Enabled
            End With
        End If
        Me.SetState_Range()
        Me.SetState_value()
    End Sub

#Region "Input handler"

    Protected MustOverride Sub Accepting(sender As Object, e As EventArgs.TextBoxInputAcceptingEventArgs)
    Private Sub ToolThermoStreamReaderButtonSeek__EAccepting(sender As Object, e As TextBoxInputAcceptingEventArgs) Handles MyBase._EAccepting
        ' While SetState_Range or SetState_value is writing, _IgnoreAccept is true, and any
        ' _EAccepting raised in that window is dropped instead of reaching Accepting.
        If Me._IgnoreAccept Then Exit Sub
        Me.Accepting(Me, e)
    End Sub

    Private Sub ToolThermoStreamReaderButtonSeek__EvalueChanged(sender As Object, e As TextBoxInputChangedEventArgs) Handles MyBase._EvalueChanged
        If Me._IgnoreAccept Then Exit Sub
        Try
            ' The new value is pushed into the control; a failure is wrapped in ExConsoleException
            ' and reported, not rethrown.
            Me.Set_value_ToControl(e.value)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
            Exit Sub
        End Try
    End Sub


    Protected MustOverride Sub Set_value_ToControl(value As Double)

    <DebuggerNonUserCode()> _
    Public Overrides Sub SetToolTipText(value As String) Implements ITool.SetToolTipText
        MyBase.SetToolTipText(value)
    End Sub

    Public Sub SetShortCutKeys(value As Keys) Implements ITool.SetShortCutKeys
        Me._ShortCutKeys = value
    End Sub

    Protected Sub SetState_Range()
        Dim r As RangeF
        Try
            r = Me.Get_Range_FromControl
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
            Exit Sub
        End Try

        ' A default RangeF, compared here as Nothing, means the control offers no range, so the
        ' current range is kept. An unchanged range is skipped as well, which avoids a SetRange
        ' call on every tick.
        If r = Nothing Then Exit Sub
        If r = Me.Range Then Exit Sub

        Me._IgnoreAccept = True
        Me.SetRange(r)
        Me._IgnoreAccept = False
    End Sub
    Protected Overridable Sub SetState_value()
        ' While AcceptRequired is true, the box is not refreshed from the control, so a pending
        ' entry survives the next tick.
        If Me.AcceptRequired Then Exit Sub
        Dim A As Double
        Try
            A = Me.Get_value_FromControl
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
            Exit Sub
        End Try

        ' This is an exact Double comparison, so even a tiny difference such as 1.0 against
        ' 1.0000001 leads to Setvalue.
        If A = Me.value Then Exit Sub

        Me._IgnoreAccept = True
        Me.Setvalue(A)
        Me._IgnoreAccept = False
    End Sub

    Protected MustOverride Function Get_Range_FromControl() As RangeF
    Protected MustOverride Function Get_value_FromControl() As Double

#End Region

    Public Overrides ReadOnly Property ToolTipText As String
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.ToolTipText
        End Get
    End Property

    Public ReadOnly Property ShortCutKeys As Keys
        Get
            Return Me._ShortCutKeys
        End Get
    End Property

End Class
End Namespace
