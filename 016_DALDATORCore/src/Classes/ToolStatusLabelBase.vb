' Status-strip label that refreshes itself through the abstract SetState, once at construction and
' then on every tick of its own ToolTimer, which runs from the start with a default interval of
' 100. Exceptions raised during ticks go to HandleException. The label reports no shortcut keys,
' takes its tool tip from the inherited ToolStripItem text, and handles language changes with the
' same SetLanguage and PerformLanguageChanged pattern as the other tool bases.
#Region "Imports"

Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

#End Region

Namespace Classes

    <ToolboxBitmap(GetType(Button)), DebuggerDisplay("{ToString}")> Partial Public MustInherit Class ToolStatusLabelBase
        Inherits ToolStripStatusLabel
        Implements IToolStateFunction, ILanguageProperty

#Region "Timer"
        Friend WithEvents _Timer As ToolTimer
        Friend _ToolTip As ToolTip

        Dim _Language As ILanguage

        Public Sub New()
            MyBase.New()

            CreateInstance(100)
        End Sub

        Public Sub New(ByVal vInterval As Integer)
            MyBase.New()

            CreateInstance(vInterval)
        End Sub

        ''' <summary>
        ''' Called from the base constructor, so the first SetState runs before any derived
        ''' constructor body. Name and Text start as the runtime type name.
        ''' </summary>
        Friend Sub CreateInstance(ByVal vInterval As Integer)
            _Timer = New ToolTimer(Me)
            _Timer.Interval = vInterval
            _Timer.Enabled = True

            _ToolTip = InitToolTip(_ToolTip)
            Name = MyBase.GetType.Name
            Text = MyBase.GetType.Name

            PerformLanguageChanged()
            SetState()
        End Sub

        ''' <summary>
        ''' The timer is stopped before it is disposed, so no tick calls SetState during disposal. A
        ''' second Dispose returns early.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If IsDisposed Then
                Return
            End If

            _Timer.Enabled = False
            _Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed
        End Sub

        ''' <summary>
        ''' Tick errors are routed to HandleException so that one failed refresh does not propagate
        ''' out of the timer event.
        ''' </summary>
        Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
            Try
                SetState()
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Refreshes the label's state; the timer calls it on every tick.
        ''' </summary>
        Protected MustOverride Sub SetState() Implements IToolStateFunction.SetState

        ''' <summary>
        ''' A status label has no shortcut keys.
        ''' </summary>
        Public ReadOnly Property ShortCutKeys() As Keys Implements IToolShortcutProperty.ShortCutKeys
            Get
                Return Keys.None
            End Get
        End Property

        Public Overloads ReadOnly Property ToolTipText() As String Implements IToolTipTextProperty.ToolTipText
            Get
                Return MyBase.ToolTipText
            End Get
        End Property

#Region "Language"

        <DebuggerNonUserCode()> Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            OnLanguageChanged(New LanguageChangedEventArgs(Language))
        End Sub

        ''' <summary>
        ''' Compared by reference, so reassigning the same instance raises nothing.
        ''' PerformLanguageChanged, by contrast, always raises with the current value, which may be
        ''' Nothing.
        ''' </summary>
        Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
            If _Language Is value Then Return

            _Language = value
            OnLanguageChanged(New LanguageChangedEventArgs(value))
        End Sub

        <DebuggerNonUserCode()> Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub
        Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged
        <DebuggerNonUserCode()> Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
            Get
                Return _Language
            End Get
        End Property

#End Region

    End Class

End Namespace
