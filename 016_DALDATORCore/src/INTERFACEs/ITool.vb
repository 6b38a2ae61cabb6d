' Tool contract with state and language members that adds tooltip text and shortcut keys.
Imports System.Windows.Forms

Namespace INTERFACEs

    Public Interface ITool
        Inherits IToolStateFunction, ILanguageProperty

        Sub SetToolTipText(ByVal value As String)

        Sub SetShortCutKeys(ByVal value As Keys)


    End Interface
End Namespace
