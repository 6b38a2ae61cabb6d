' Lists the operations a UI object offers: GUI refresh with an optional causer and argument,
' switches for GUI updating, the error message box, a GUI update timer and element events, element
' binding and release, wait cursors and a critical-state check. Most switches come in three forms:
' a Set method taking a Boolean, plus Enable and Disable shorthands.
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms

Namespace INTERFACEs
    Public Interface IBaseUIFunction

#Region "Bind-ReleaseElements"

        Sub UpgradeBindingEvents()

#End Region


#Region "UpdateGui"

        Sub SetGuiEnabled(ByVal value As Boolean)

        Sub BeginUpdateGui(ByVal vCauser As Object, ByVal e As Object)
        Sub BeginUpdateGui(ByVal vCauser As Object)
        Sub BeginUpdateGui()

        Sub UpdateGui()
        Sub UpdateGui(ByVal vCauser As Object, ByVal e As Object)
        Sub UpdateGui(ByVal vCauser As Object)

        Sub IgnoreNextGuiUpdate()


        Sub SetGuiUpdateEnabled(ByVal value As Boolean)
        Sub EnableGuiUpdate()
        Sub DisableGuiUpdate()

#End Region

#Region "WaitCursor"

        Sub ShowWaitCursor(ByVal value As Cursor)
        Sub ShowAppStarting(ByVal value As Boolean)

#End Region


#Region "ErrorMessageBox"

        Sub SetErrorMessageBoxEnabled(ByVal value As Boolean)
        Sub EnableErrorMessageBox()
        Sub DisableErrorMessageBox()

#End Region


#Region "GuiUpdateTimer"

        ''' <summary>
        ''' vInterval defaults to 100 in both timer methods; Visual Basic compiles optional defaults
        ''' into each call site, so a changed default only reaches callers once they are recompiled.
        ''' </summary>
        Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100)
        Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100)
        Sub DisableGuiUpdateTimer()

        ReadOnly Property GuiUpdateTimerEnabled() As Boolean

        Event _EGuiUpdateTimerEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs)
        Delegate Sub OnGuiUpdateTimerEnabledChangedDelegate(ByVal e As System.EventArgs)

#End Region

#Region "Bind-ReleaseElements"

        ''' <summary>
        ''' Any IEnumerable(Of Object) is accepted, so an array or a List can be passed as it is;
        ''' the parameterless overload takes no collection.
        ''' </summary>
        Sub BindElements(ByVal vArray As IEnumerable(Of Object))
        Sub BindElements()
        Sub ReleaseElements()

#Region "ElementEvents"

        Sub SetElementsEventsEnabled(ByVal value As Boolean)

        Sub EnableElementsEvents()

        Sub DisableElementsEvents()

        Sub PerformEvent(ByVal vElement As Object, ByVal e As Object)

#End Region

#End Region

        Sub CheckIfCritical()
        Function IsCritical() As Boolean

    End Interface

End Namespace
