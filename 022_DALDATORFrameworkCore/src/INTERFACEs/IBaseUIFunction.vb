' Declares the operations of a UI class: binding and releasing its elements, switching element
' events, GUI updates, the wait cursor, error message boxes and a timer for GUI updates. Updates
' come as BeginUpdateGui and UpdateGui, each optionally naming the object that caused the update
' and an event argument. Each switchable feature has a Set method taking a Boolean plus Enable and
' Disable shortcuts.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
    Public Interface IBaseUIFunction

        Sub UpgradeBindingEvents()
        Sub SetGuiEnabled(ByVal value As Boolean)
        Sub BeginUpdateGui(ByVal vCauser As Object, ByVal e As Object)
        Sub BeginUpdateGui(ByVal vCauser As Object)
        Sub BeginUpdateGui()
        Sub UpdateGui()
        Sub UpdateGui(ByVal vCauser As Object, ByVal e As Object)
        Sub UpdateGui(ByVal vCauser As Object)
        Sub IgnoreNextGuiUpdate()

#Region "GuiUpdateEnabled"
        Sub SetGuiUpdateEnabled(ByVal value As Boolean)
        Sub EnableGuiUpdate()
        Sub DisableGuiUpdate()

#End Region

#Region "ShowWaitCursor"
        Sub ShowWaitCursor(ByVal value As System.Windows.Forms.Cursor)
        Sub ShowAppStarting(ByVal value As Boolean)
#End Region

#Region "ErrorMessageBoxEnabled"
        Sub SetErrorMessageBoxEnabled(ByVal value As Boolean)
        Sub EnableErrorMessageBox()
        Sub DisableErrorMessageBox()

#End Region

#Region "GuiTimer"
        ''' <summary>
        ''' Callers that omit vInterval pass 100 through this declaration, the same default that
        ''' EnableGuiUpdateTimer uses.
        ''' </summary>
        Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100)

        Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100)
        Sub DisableGuiUpdateTimer()
        ReadOnly Property GuiUpdateTimerEnabled() As Boolean
        ''' <summary>
        ''' Unlike the other sections, the timer section also declares its own change event, an On
        ''' method and a matching delegate.
        ''' </summary>
        Event _EGuiUpdateTimerEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs)
        Delegate Sub OnGuiUpdateTimerEnabledChangedDelegate(ByVal e As System.EventArgs)

#End Region

#Region "Elements"
        Sub BindElements(ByVal vArray As System.Collections.Generic.IEnumerable(Of Object))
        Sub BindElements()
        Sub ReleaseElements()
        Sub SetElementsEventsEnabled(ByVal value As Boolean)

        Sub EnableElementsEvents()
        Sub DisableElementsEvents()
        Sub PerformEvent(ByVal vElement As Object, ByVal e As Object)
#End Region

#Region "Property-Dependency"
        Sub CheckIfCritical()
        Function IsCritical() As Boolean
#End Region

    End Interface
End Namespace
