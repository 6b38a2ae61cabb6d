' Progress bar that takes its range and position from three abstract properties and copies them
' onto the control on every tick of its own ToolTimer, which starts running at construction. Tool
' tip text is kept in a ToolTip component. Language handling matches the other tool bases:
' SetLanguage raises _LanguageChanged only for a new reference, while PerformLanguageChanged
' always raises it.
#Region "Imports"

Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel

#End Region

Namespace Classes

    <ToolboxBitmap(GetType(ProgressBar)), DebuggerDisplay("{ToString}")> Public MustInherit Class ToolProgressBarBase
        Inherits System.Windows.Forms.ProgressBar
        Implements ITool
        Implements IToolMaximumProperty
        Implements IToolMinimumProperty
        Implements IToolValueProperty

#Region "Timer"

        Private WithEvents _Timer As ToolTimer
        Private WithEvents _ToolTip As ToolTip

        Private _ToolTipText As String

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
        ''' Runs from the base constructor, so the first SetState reads Maximum, Minimum and Value
        ''' before any derived constructor body. An exception there is not caught and leaves the
        ''' constructor.
        ''' </summary>
        Friend Sub CreateInstance(ByVal vInterval As Integer)
            _Timer = New ToolTimer(Me)
            _Timer.Interval = vInterval
            _Timer.Enabled = True

            _ToolTip = InitToolTip(_ToolTip)
            Name = MyBase.GetType.Name
            SetToolTipText(MyBase.GetType.Name)

            PerformLanguageChanged()
            SetState()
        End Sub

        ''' <summary>
        ''' Stops the timer before disposing it so no tick reaches SetState during disposal, and
        ''' removes all tool tips before disposing the component.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If IsDisposed Then
                Return
            End If

            _Timer.Enabled = False
            _Timer.Dispose()
            _Timer = Nothing
            _ToolTip.RemoveAll()
            _ToolTip.Dispose()
            _ToolTip = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed

        End Sub
        Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
            Try
                SetState()
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End Sub
#End Region

#Region "Properties"

        Public MustOverride ReadOnly Property Maximum() As Integer Implements IToolMaximumProperty.Maximum
        Public MustOverride ReadOnly Property Minimum() As Integer Implements IToolMinimumProperty.Minimum
        Public MustOverride ReadOnly Property Value() As Integer Implements IToolValueProperty.Value

        ''' <summary>
        ''' Maximum is set first, and ProgressBar pulls Minimum down to a new Maximum below it. For
        ''' example, going from 200..300 to 0..50 sets Maximum 50 (Minimum drops to 50), then
        ''' Minimum 0. Value must lie inside the final range or its setter throws, which on a tick
        ''' ends in HandleException.
        ''' </summary>
        Protected Overridable Overloads Sub SetState() Implements IToolStateFunction.SetState
            MyBase.Maximum = Maximum
            MyBase.Minimum = Minimum
            MyBase.Value = Value
        End Sub

        ''' <summary>
        ''' A progress bar has no shortcut keys, so this setter does nothing and ShortCutKeys always
        ''' reports Keys.None.
        ''' </summary>
        Private Sub SetShortCutKeys(ByVal value As System.Windows.Forms.Keys) Implements ITool.SetShortCutKeys

        End Sub

        ''' <summary>
        ''' Skips the ToolTip call when the text is unchanged. ToolTipText reads the text back from
        ''' the ToolTip component, not from this field.
        ''' </summary>
        Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
            If _ToolTipText = value Then Return

            _ToolTipText = value
            _ToolTip.SetToolTip(Me, value)
        End Sub


        <DebuggerNonUserCode()> ReadOnly Property ShortCutKeys() As System.Windows.Forms.Keys Implements IToolShortcutProperty.ShortCutKeys
            Get
                Return Keys.None
            End Get
        End Property

        Overloads ReadOnly Property ToolTipText() As String Implements IToolTipTextProperty.ToolTipText
            Get
                Return _ToolTip.GetToolTip(Me)
            End Get
        End Property

#End Region

#Region "Language"

        <DebuggerNonUserCode()> Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            OnLanguageChanged(New LanguageChangedEventArgs(Language))
        End Sub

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
