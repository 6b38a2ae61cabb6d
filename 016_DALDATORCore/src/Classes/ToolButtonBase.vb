' Windows Forms button base class for tools. A ToolTimer owned by each instance keeps calling the
' derived SetState so the button can refresh itself, and clicks are passed on to the derived
' Clicked method. Exceptions from either call go to Basics.HandleException and do not leave the
' event. Tooltip text, shortcut keys and a language object are kept here, and _LanguageChanged is
' raised for listeners when the language is set or performed.
Namespace Classes

  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
  Partial Public MustInherit Class ToolButtonBase
    Inherits System.Windows.Forms.Button
    Implements INTERFACEs.ITool

    ''' <summary>
    ''' Created and started in CreateInstance and stopped before disposal; its Tick is what drives
    ''' SetState.
    ''' </summary>
    Friend WithEvents _Timer As ToolTimer
    Friend WithEvents _ToolTip As System.Windows.Forms.ToolTip
    Friend _ShortCutKeys As Keys
    Friend _ToolTipText As String

    Protected MustOverride Sub Clicked(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' Refreshes the tool's state; the timer calls it on every tick.
    ''' </summary>
    Protected MustOverride Sub SetState() Implements INTERFACEs.IToolStateFunction.SetState

    Public Sub New()
      MyBase.New()
      CreateInstance(100)
    End Sub
    Public Sub New(vInterval As Integer)
      MyBase.New()
      CreateInstance(vInterval)
    End Sub

    ''' <summary>
    ''' Order matters here. The tooltip must exist before SetToolTipText calls SetToolTip on it.
    ''' SetState comes last so the override sees the name, text, tooltip and shortcut already set.
    ''' Because this runs inside the base constructor, the override is called before the derived
    ''' class's field initializers and constructor body, so it must not rely on them.
    ''' </summary>
    Friend Sub CreateInstance(vInterval As Integer)
      _Timer = New ToolTimer(Me)
      _Timer.Interval = vInterval
      _Timer.Enabled = True

      _ToolTip = Basics.InitToolTip(_ToolTip)

      MyBase.Name = Me.GetType.Name
      MyBase.Text = Me.GetType.Name
      SetToolTipText(Me.GetType.Name)
      SetShortCutKeys(Keys.None)

      ' Raises _LanguageChanged with the current language, which is Nothing at construction
      ' because SetLanguage has not run yet.
      PerformLanguageChanged()
      SetState()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      ' A second Dispose call returns here and does not touch the already disposed timer.
      If IsDisposed Then Exit Sub
      ' The timer is stopped first so no Tick calls SetState on a control that is being torn down.
      _Timer.Enabled = False
      _Timer.Dispose()

      MyBase.Dispose(disposing)
    End Sub

    Private Sub _Timer_Disposed(sender As Object, e As System.EventArgs) Handles _Timer.Disposed

    End Sub

    Private Sub _Timer_Tick(sender As Object, e As System.EventArgs) Handles _Timer.Tick
      Try
        SetState()
      Catch ex As Exception
        Basics.HandleException(Me, ex)
      End Try
    End Sub

    Private Sub ToolButtonBase_Click(sender As Object, e As System.EventArgs) Handles Me.Click
      Try
        Clicked(sender, e)
      Catch ex As Exception
        Basics.HandleException(Me, ex)
      End Try
    End Sub

    Public Sub SetShortCutKeys(value As Keys) Implements INTERFACEs.ITool.SetShortCutKeys
      If _ShortCutKeys = value Then Exit Sub
      _ShortCutKeys = value
    End Sub

    Public Sub SetToolTipText(value As String) Implements INTERFACEs.ITool.SetToolTipText
      If _ToolTipText = value Then Exit Sub
      _ToolTipText = value
      _ToolTip.SetToolTip(Me, value)
    End Sub

    Public ReadOnly Property ShortCutKeys() As Keys Implements INTERFACEs.IToolStateFunction.ShortCutKeys
      <DebuggerNonUserCode()> _
      Get
        Return _ShortCutKeys
      End Get
    End Property

    ''' <summary>
    ''' Reads the text back from the ToolTip component rather than from the _ToolTipText field, so
    ''' it reports what the tooltip holds for this control.
    ''' </summary>
    Public ReadOnly Property ToolTipText() As String Implements INTERFACEs.IToolStateFunction.ToolTipText
      Get
        Return _ToolTip.GetToolTip(Me)
      End Get
    End Property

#Region "LANGUAGE"

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
      OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
    End Sub

    Public Sub SetLanguage(value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
      ' The comparison is by reference, so setting the same language object again raises no event;
      ' PerformLanguageChanged, by contrast, raises the event every time it is called.
      If _Language Is value Then Exit Sub
      _Language = value

      OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
      RaiseEvent _LanguageChanged(Me, e)
    End Sub

    Public Event _LanguageChanged As INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements INTERFACEs.ILanguageProperty._LanguageChanged

    Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
      <DebuggerNonUserCode()> _
      Get
        Return _Language
      End Get
    End Property
    Private _Language As INTERFACEs.ILanguage

#End Region

  End Class

End Namespace
