' Abstract button that, on construction, starts a ToolTimer which calls SetState on every tick,
' with an interval of 100 by default. It also sets up a tooltip and names itself after its runtime
' type. Clicks go to the subclass's Clicked, and exceptions from ticks or clicks go to
' Basics.HandleException. It also stores shortcut keys, tooltip text and an ILanguage, raising
' _LanguageChanged when the language is set or refreshed.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs

Namespace Classes
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
<DebuggerDisplay("{ToString}")> _
Partial Public MustInherit Class ToolButtonBase
	Inherits Button
	Implements ITool

#Region " DECLARATIONS "

    Friend WithEvents _Timer As ToolTimer
    Friend WithEvents _ToolTip As ToolTip

    Friend _ShortCutKeys As Keys
    Friend _ToolTipText As String
#End Region

#Region " CONSTRUCTOR "

	Public Sub New()
		MyBase.New()
		Me.CreateInstance(100)
	End Sub
	Public Sub New(ByVal vInterval As Integer)
		MyBase.New()
		Me.CreateInstance(vInterval)
	End Sub

	''' <summary>
	''' The tooltip must exist before SetToolTipText, which calls _ToolTip.SetToolTip.
	''' PerformLanguageChanged here raises the event with Language still Nothing, because _Language
	''' is only assigned through SetLanguage.
	''' </summary>
	Friend Sub CreateInstance(ByVal vInterval As Integer)
		Me._Timer = New ToolTimer(Me)
		Me._Timer.Interval = vInterval
		Me._Timer.Enabled = True

        Me._ToolTip = Basics.InitToolTip(Me._ToolTip)

        Me.Name = Me.GetType.Name
		Me.Text = Me.GetType.Name
		Me.SetToolTipText(Me.GetType.Name)
		Me.SetShortCutKeys(Keys.None)

		Me.PerformLanguageChanged()

		Me.SetState()
	End Sub

	Protected Overrides Sub Dispose(disposing As Boolean)
		' To detect redundant calls
		If Me.IsDisposed Then Exit Sub

		' Timer stoppen
		Me._Timer.Enabled = False

		' The timer is stopped and disposed before the base dispose, so no tick calls SetState
		' during teardown.
		Me._Timer.Dispose()

		MyBase.Dispose(disposing)
	End Sub

#End Region 'Init

#Region "TIMER"

	Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed

    End Sub

	Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
		Select Case True
			Case Else
				Try

					' An exception from SetState goes to Basics.HandleException instead of leaving
					' the Tick handler.
					Me.SetState()

				Catch ex As Exception
                    Basics.HandleException(Me, ex)
                End Try
		End Select
    End Sub

#End Region 'TIMER

#Region "ButtonEvent"

    Protected MustOverride Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Sub ToolButtonBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Try
            ' Exceptions from the subclass's Clicked are routed the same way as timer exceptions.
            Me.Clicked(sender, e)
        Catch ex As Exception
            Basics.HandleException(Me, ex)
        End Try
    End Sub

#End Region 'Button Click

#Region "SET"

	Public Sub SetShortCutKeys(ByVal value As Keys) Implements ITool.SetShortCutKeys
		If Me._ShortCutKeys = value Then Exit Sub
		Me._ShortCutKeys = value

    End Sub

    Public Overloads Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
		' An unchanged value returns early, so the tooltip is not reset.
		If Me._ToolTipText = value Then Exit Sub
		Me._ToolTipText = value
		Me._ToolTip.SetToolTip(Me, value)
	End Sub

#End Region 'SET

#Region "GET"

	Public ReadOnly Property ShortCutKeys As System.Windows.Forms.Keys
		<System.Diagnostics.DebuggerNonUserCode()> _
		Get
			Return Me._ShortCutKeys
		End Get
	End Property

    Public Overloads ReadOnly Property ToolTipText As String
        Get
            ' The value is read back from the ToolTip component, not from _ToolTipText.
            Return Me._ToolTip.GetToolTip(Me)
        End Get
    End Property
#End Region 'GET 

#Region "LANGUAGE"

    <System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
		' Raises the event on every call, even when the language has not changed.
		Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
	End Sub

    Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
        ' The check compares references, so only a different instance, or a switch to or from
        ' Nothing, raises _LanguageChanged.
        If Me._Language Is value Then Exit Sub
        Me._Language = value
        Me.OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub
    Private _Language As ILanguage
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged
    Public ReadOnly Property Language As ILanguage Implements ILanguageProperty.Language
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return Me._Language
        End Get
    End Property
#End Region 'Language
End Class
End Namespace
