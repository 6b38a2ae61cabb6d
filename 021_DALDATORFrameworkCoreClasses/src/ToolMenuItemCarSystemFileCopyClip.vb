' Menu item, bound to Ctrl+C, that copies a clip by calling FileManager.CopyClip. Its enable state
' and Supported come from ToolMenuItemCarSystemFilecore. Both parameterised constructors pass the
' file manager along with either an explorer or an offline viewer to that base.
Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemFileCopyClip
    Inherits ToolMenuItemCarSystemFilecore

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
            Return My.Resources.Resources.CopyClip_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys
        Get
            Return Keys.Control Or Keys.C
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Copy clip"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemFileCopyClipToClipboardText
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' The whole action is handed to the file manager; the item keeps no state of its own.
        FileManager.CopyClip()
    End Sub

#End Region

End Class
End Namespace
