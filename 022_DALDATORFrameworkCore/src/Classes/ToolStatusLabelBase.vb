' Abstract status-bar label that refreshes itself on a ToolTimer. Each tick calls the subclass's
' SetState, and exceptions from it go to Basics.HandleException instead of escaping the timer. The
' label also holds its own language and raises _LanguageChanged when PerformLanguageChanged is
' called or the language reference changes. Both constructors go through CreateInstance, which
' builds the timer, the tooltip and the default name and text before the first SetState.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace Classes
<DebuggerDisplay("{ToString}")> _
<ToolboxBitmap(GetType(Button))> _
Public MustInherit Class ToolStatusLabelBase
    Inherits ToolStripStatusLabel
    Implements IToolStateFunction
    Implements ILanguageProperty


#Region "Language"

    Dim _Language As INTERFACEs.ILanguage

    Public Event _LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    <DebuggerNonUserCode()> _
    Public Overloads Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
        Me.OnLanguageChanged(New LanguageChangedEventArgs((Me.Language)))
    End Sub
    Public Sub SetLanguage(value As ILanguage) Implements ILanguageProperty.SetLanguage
        ' This is a reference comparison: assigning the same object again raises nothing, while
        ' PerformLanguageChanged raises the event every time it is called.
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
    Friend _ToolTip As ToolTip
    Public Sub New()
        ' Default refresh interval of 100 ms between SetState calls.
        Me.CreateInstance(100)
    End Sub
    Public Sub New(ByVal vInterval As Integer)
        Me.CreateInstance(vInterval)
    End Sub


    Friend Overloads Sub CreateInstance(ByVal vInterval As Integer)
        Me._Timer = New ToolTimer(Me)
        Me._Timer.Interval = vInterval
        Me._Timer.Enabled = True
        Me._ToolTip = Basics.InitToolTip(Me._ToolTip)
        Me.Name = Me.GetType.Name
        Me.Text = Me.GetType.Name
        ' SetState runs here once, so the label is filled before the first tick. This call happens
        ' inside the base constructor, before any subclass fields are initialized.
        Me.PerformLanguageChanged()
        Me.SetState()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        ' The timer is stopped before it is disposed, so no further tick reaches SetState on a
        ' disposed label.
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

    Public MustOverride Sub SetState() Implements IToolStateFunction.SetState
End Class
End Namespace
