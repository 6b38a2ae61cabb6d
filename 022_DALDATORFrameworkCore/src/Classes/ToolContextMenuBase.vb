' Abstract context menu that shows a check margin. Each time the menu opens, it asks every item
' that supports state refreshing to update itself, before the base Opening logic runs. Language
' handling matches the tool combo box: SetLanguage is ignored for the same object, otherwise it
' passes the language to each item that supports it and then raises _LanguageChanged.
' PerformLanguageChanged raises the event again with the current language.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Classes

Public MustInherit Class ToolContextMenuBase : Inherits ContextMenuStrip : Implements INTERFACEs.ILanguageProperty

#Region "Constructor"

    Public Sub New()
        MyBase.New()
        Name = Me.GetType().Name
        ' Reserves the check margin so checkable items line up even before any of them is checked.
        ShowCheckMargin = True
        ' Raises _LanguageChanged with a Nothing language, because none has been assigned yet.
        PerformLanguageChanged()
    End Sub

#End Region
 '##################################################################################################################################################################################################################################################################
#Region "Public Methods"

#End Region
'##################################################################################################################################################################################################################################################################

    Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Refreshes the items before MyBase.OnOpening, so Opening handlers and the displayed menu
        ' already see the updated item states.
        SetState()
        MyBase.OnOpening(e)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)
        MyBase.OnClosed(e)
    End Sub

'##################################################################################################################################################################################################################################################################

    Public Overridable Sub SetState()
        ' Only items that implement IToolStateFunction are refreshed; all other items are left as
        ' they are.
        For Each vItem in Items
            If TypeOf vItem is INTERFACEs.IToolStateFunction Then Call DirectCast(vItem,INTERFACEs.IToolStateFunction).SetState
        Next
    End Sub

   Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function

#Region "Language"

    Private _Language As INTERFACEs.ILanguage

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
        OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
    End Sub

    Public Shadows Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
        ' Uses reference equality, so setting the same language object twice does nothing.
        If _Language Is value Then Exit Sub
        _Language = value
        For Each vObj In Me.Items
            ' Passes the language to each item that implements ILanguageProperty before raising
            ' the menu's own event, so the items are already translated when listeners react.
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
