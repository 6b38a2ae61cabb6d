' Base label for tools that refresh themselves on a timer and carry a tool tip and a language.
' CreateInstance builds a ToolTimer with the given interval (100 by default) and enables it. The
' Tick handler calls the derived SetState each time and routes any exception to
' Basics.HandleException. Name, Text and tool tip start as the concrete type name, and a
' language-changed event is raised once before the first SetState. Dispose stops and releases the
' timer and the tool tip before the Label itself is disposed.
Imports System.Windows.Forms
Imports System.ComponentModel.Component
Imports System.Diagnostics.DebuggerDisplayAttribute
Imports System.Drawing.ToolboxBitmapAttribute
Imports System.Drawing.Design
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Imports DALDATOR.Core.EventArgs
#If netFramework < 4 Then
Imports DALDATOR.Core.ExtensionsFW3
#End If
Namespace Classes
<DebuggerDisplay("{ToString}")> _
<ToolboxBitmap(GetType(Label))> _
Partial Public MustInherit Class ToolLabelBase
    Inherits Label
    Implements ITool

#Region "Fields"
    ''' <summary>
    ''' Owned by this label; the Tick handler drives SetState, and Dispose stops and releases it.
    ''' </summary>
    Private WithEvents _Timer As ToolTimer
    Private WithEvents _ToolTip As ToolTip
    ''' <summary>
    ''' The last text passed to SetToolTipText, compared before the tool tip is touched again.
    ''' </summary>
    Private _ToolTipText As String
    Private _Language As ILanguage
#End Region ' Fields

#Region "Constructors (Hauptkonstruktor)"
    Public Sub New()
        MyBase.New()
        CreateInstance(100)
    End Sub

    Public Sub New(ByVal vInterval As Integer)
        MyBase.New()
        CreateInstance(vInterval)
    End Sub

    Friend Sub CreateInstance(ByVal vInterval As Integer)
        _Timer = New ToolTimer(Me)
        _Timer.Interval = vInterval
        _Timer.Enabled = True
        _ToolTip = InitToolTip(_ToolTip)

        Me.Name = Me.GetType.Name
        Me.Text = Me.GetType.Name
        SetToolTipText(Me.GetType.Name)

        PerformLanguageChanged()
        ' Runs before any derived constructor body, so SetState overrides must cope with derived
        ' fields that are not yet set.
        SetState()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Guards against a second Dispose, when _Timer and _ToolTip are already Nothing and would
        ' throw.
        If (Me.IsDisposed) Then Exit Sub

        ' The timer is disabled first, then released and set to Nothing.
        _Timer.Enabled = False
        _Timer.Dispose()
        _Timer = Nothing

        _ToolTip.RemoveAll()
        _ToolTip.Dispose()
        _ToolTip = Nothing

        MyBase.Dispose(disposing)
    End Sub

#Region "Timer Methods"
    ''' <summary>
    ''' Wird aufgerufen, wenn Sender freigegeben wurde.
    ''' </summary>
    Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed
    End Sub

    Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
        Try
            SetState()
        Catch ex As Exception
            Basics.HandleException(Me, ex)
        End Try
    End Sub
#End Region ' Timer Methods
#End Region ' Constructors (Hauptkonstruktor)

#Region "Interface"
    ''' <summary>
    ''' Refreshes the tool's state; the timer calls it on every tick.
    ''' </summary>
    Protected MustOverride Sub SetState() Implements IToolStateFunction.SetState

#Region "Implements ITool"

    Private Sub SetShortCutKeys(ByVal value As System.Windows.Forms.Keys) Implements ITool.SetShortCutKeys
        'Label can not hold a shortcut key
    End Sub
    Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
        If (_ToolTipText = value) Then
            ' Vermeidung der Endlosschleife, wenn zwei Controls sich gegenseitig abhängig sind
            Exit Sub
        End If
        _ToolTipText = value
        _ToolTip.SetToolTip(Me, value)
    End Sub
    Private ReadOnly Property ShortCutKeys As System.Windows.Forms.Keys Implements ITool.ShortCutKeys
        <DebuggerNonUserCode()> _
        Get
            ' Always None, because a label holds no shortcut; this matches the empty
            ' SetShortCutKeys above.
            Return Keys.None
        End Get
    End Property
	Public Shadows ReadOnly Property ToolTipText() As String Implements IToolTipTextProperty.ToolTipText
		Get
            ' Reads back from the ToolTip component rather than from _ToolTipText, so it returns
            ' what is actually registered for this control.
            Return _ToolTip.GetToolTip(Me)
		End Get
	End Property

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
        ' Raises the event with the language already held, which is still Nothing when the
        ' constructor calls this.
        OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
    End Sub
    Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
        ' Compared by reference, so an equal but distinct language object still replaces the field
        ' and raises the event.
        If (Me._Language Is value) Then
            ' Vermeidung der Endlosschleife, wenn zwei Controls sich gegenseitig abhängig sind
            Exit Sub
        End If
        Me._Language = value
        OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public Event _LanguageChanged(sender As System.Object, e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    <DebuggerNonUserCode()> _
    Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
        Get
            Return Me._Language
        End Get
    End Property
#End Region ' Implements ITool
#End Region ' Interface
End Class
End Namespace
