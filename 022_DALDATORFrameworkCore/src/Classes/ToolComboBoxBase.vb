' Abstract ComboBox for tool controls. It keeps a periodic timer, a tooltip, a shortcut key and a
' language. Construction runs CreateInstance, which starts the timer and refreshes state once.
' After that, every timer tick calls SetState again. Selection changes are forwarded to the
' derived class's SelectedIndexChangedMethod. Exceptions from the tick and from selection are
' passed to Basics.HandleException instead of escaping into the message loop. A language set
' through SetLanguage is pushed down to every item that supports languages, and then
' _LanguageChanged is raised.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics

Namespace Classes

''' <summary>
''' Base Class for all UserControls that display a ComboBox.
''' </summary>
<ToolboxBitmapAttribute(GetType(Button)), DebuggerDisplay("{ToString}")> _
Partial Public MustInherit Class ToolComboBoxBase : Inherits System.Windows.Forms.ComboBox : Implements INTERFACEs.ITool

#Region "Constructors --------------------------------------------------------------------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Uses 100 as the default timer interval.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call CreateInstance(100)
    End Sub

    Public Sub New(ByVal vInterval As Integer)
        MyBase.New()
        Call CreateInstance(vInterval)
    End Sub

    ''' <summary>
    ''' Order matters here. The tooltip must be initialized before SetToolTipText, because that
    ''' method calls _ToolTip.SetToolTip. The timer is enabled before the first SetState, so
    ''' periodic refreshing starts right away.
    ''' </summary>
    Friend Sub CreateInstance(ByVal vInterval As Integer)
        _Timer = New ToolTimer(Me)
        _Timer.Interval = vInterval
        _Timer.Enabled = True
        _ToolTip = Basics.InitToolTip(_ToolTip)
        Name = Me.GetType().Name
        Text = Me.GetType().Name
        ' Uses the runtime type name as the initial Name, Text and tooltip, so each subclass shows
        ' its own class name until it sets something else.
        SetToolTipText(Me.GetType().Name)
        ' The field already defaults to Keys.None, so this call hits the equality check and
        ' changes nothing.
        SetShortCutKeys(Keys.None)
        ' Raises _LanguageChanged with a Nothing language, because no language has been set yet.
        PerformLanguageChanged()
        SetState
    End Sub

#End Region
'   '################################################################################################################
#Region "Dispose"

    ''' <summary>
    ''' The IsDisposed check makes a second Dispose call a no-op. The timer is stopped and disposed
    ''' before the base control is torn down, so no tick runs against a disposed control.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If IsDisposed Then Exit Sub
        _Timer.Enabled = False
        _Timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region
    '##################################################################################################################################################################################################################################################################
#Region "Timer"

    ''' <summary>
    ''' Gets or sets the timer.
    ''' </summary>
    ''' <value>
    ''' The timer.
    ''' </value>
    Friend WithEvents _Timer As ToolTimer

    Private Sub _Timer_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Timer.Disposed
    End Sub

    ''' <summary>
    ''' Runs on every timer interval to refresh the control's state. A failure is reported and the
    ''' timer keeps running.
    ''' </summary>
    Private Sub _Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Timer.Tick
        Try
            SetState
        Catch ex as Exception
            Call Basics.HandleException(Me, ex)
        End Try
    End Sub

#End Region
'##################################################################################################################################################################################################################################################################
 Protected MustOverride Sub SelectedIndexChangedMethod(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Wraps the abstract handler so that an exception from a subclass is reported through
    ''' Basics.HandleException and does not propagate.
    ''' </summary>
    Private Sub ToolComboBoxBase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        Try
            Call SelectedIndexChangedMethod(sender,e)
        Catch ex as Exception
            Call Basics.HandleException(Me, ex)
        End Try
    End Sub

#Region "INTERFACEs.ITool"

#Region "ShortCutKeys"

    ''' <summary>
    ''' The shortcut is only stored and exposed here; nothing in this class acts on key presses.
    ''' </summary>
    Friend _ShortCutKeys As Keys

    Public ReadOnly Property ShortCutKeys() As Keys
        <DebuggerNonUserCode()> _
        Get
            Return _ShortCutKeys
        End Get
    End Property

    ''' <summary>
    ''' Assigns only when the value differs; the call has no other effect.
    ''' </summary>
    Public Sub SetShortCutKeys(ByVal value As Keys) Implements INTERFACEs.ITool.SetShortCutKeys
        If _ShortCutKeys = value Then Exit Sub
        _ShortCutKeys = value
    End Sub

#End Region

#Region "ToolTip"

    Friend _ToolTipText As String
    Friend _ToolTip As ToolTip

    Public ReadOnly Property ToolTipText() As String
        Get
            ' Reads the text back from the ToolTip component, not from the cached _ToolTipText
            ' field.
            Return _ToolTip.GetToolTip(Me)
        End Get
    End Property

	Public Sub SetToolTipText(ByVal value As String) Implements INTERFACEs.ITool.SetToolTipText
        ' Skips the call when the text equals the cached value. VB string equality treats Nothing
        ' as "", so setting "" on a fresh instance does nothing.
        If _ToolTipText = value Then Exit Sub
        _ToolTipText = value
        _ToolTip.SetToolTip(Me, value)
    End Sub

#End Region

#End Region

#Region "Language"

    Private _Language As INTERFACEs.ILanguage

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
        ' Re-announces the current language without changing it, so listeners can refresh their
        ' text.
        OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
    End Sub

    ''' <summary>
    ''' Compares by reference, so passing the same language object again neither propagates nor
    ''' raises the event. Items that do not implement ILanguageProperty are skipped.
    ''' </summary>
    Public Shadows Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
        If _Language Is value Then Exit Sub
        _Language = value
        For Each vObj In Items
            If TypeOf vObj Is INTERFACEs.ILanguageProperty Then DirectCast(vObj, INTERFACEs.ILanguageProperty).SetLanguage(value)
        Next
        OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub

    Public Event _LanguageChanged As INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements INTERFACEs.ILanguageProperty._LanguageChanged

    Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
        <DebuggerNonUserCode()> _
        Get
            Return _Language
        End Get
    End Property

#End Region

End Class

End Namespace
