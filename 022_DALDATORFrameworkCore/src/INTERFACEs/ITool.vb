' Tool contract that adds setters for tooltip text and shortcut Keys to the tool state functions
' and language properties.
Imports System.Windows.Forms

Namespace INTERFACEs

    Public Interface ITool : Inherits IToolStateFunction, ILanguageProperty

        Sub SetToolTipText(ByVal value As String)
        Sub SetShortCutKeys(ByVal value As Keys)

    End Interface

End Namespace
