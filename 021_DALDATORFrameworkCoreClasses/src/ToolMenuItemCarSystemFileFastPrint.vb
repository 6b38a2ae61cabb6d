' Adds a fast-print menu item, bound to Ctrl+Q, built on the print item
' ToolMenuItemCarSystemFilePrint. It replaces the image, shortcut, text and translation key, and
' its action calls FileManager.FastPrint instead of the inherited one. Everything else, including
' the enable state, is inherited from the print item.
Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemFileFastPrint
    Inherits ToolMenuItemCarSystemFilePrint

#Region "Construction"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal fileManager As INTERFACEs.IFileManager, ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
    End Sub

    Public Sub New(ByVal fileManager As INTERFACEs.IFileManager, ByVal viewer As INTERFACEs.IPointStreamViewerOffline)
        MyBase.new(fileManager, viewer)
    End Sub

#End Region

#Region "Methods"

    Public Overrides ReadOnly Property ItemImage As System.Drawing.Bitmap
        Get
            Return My.Resources.Resources.FastPrint_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys
        Get
            Return Keys.Control Or Keys.Q
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "FastPrint"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemFileFastPrintText
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Goes straight to the file manager's FastPrint; any enable rules are those inherited from
        ' the print item.
        FileManager.FastPrint()
    End Sub

#End Region

End Class
End Namespace
