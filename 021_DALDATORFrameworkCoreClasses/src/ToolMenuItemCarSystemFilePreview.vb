' Menu command that shows a print preview of the current file. It derives from the print command,
' so its constructors pass straight through and its offered and enabled rules come from that
' chain. Only the icon, text, translation key, shortcut and action differ. The action calls the
' file manager's preview instead of printing.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFilePreview
        Inherits ToolMenuItemCarSystemFilePrint

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal fileManager As IFileManager, ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(fileManager, explorer)
        End Sub
        Public Sub New(ByVal fileManager As IFileManager, ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(fileManager, viewer)
        End Sub

#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Preview_16
            End Get
        End Property
        ''' <summary>
        ''' No shortcut, so the usual paste shortcut stays with the text fields.
        ''' </summary>
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' The override is needed because the value inherited from the print item would
                ' otherwise give this entry Ctrl+P as well.
                Return Keys.None
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Preview"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.PreviewFile
            End Get
        End Property

        Public Overrides Sub FunctionMethod()
            FileManager.PreviewFile()
        End Sub

#End Region

#End Region

    End Class

End Namespace
