' Menu command that prints the current file by handing the request to the file manager. It is
' built with a file manager and either an explorer or an offline viewer. Both go to the
' file-command base, which decides whether the item is offered and enabled. The preview command
' derives from this class and replaces only its icon, text, shortcut and action.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFilePrint
        Inherits ToolMenuItemCarSystemFilecore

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
                Return My.Resources.Print_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' Keys values are bit flags, so Or combines Control and P into Ctrl+P.
                Return Keys.Control Or Keys.P
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Print"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.PrintFile
            End Get
        End Property

        Public Overrides Sub FunctionMethod()
            FileManager.PrintFile()
        End Sub

#End Region

#End Region

    End Class

End Namespace
