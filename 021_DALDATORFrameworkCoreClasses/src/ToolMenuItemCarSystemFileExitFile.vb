' Menu item that closes the current file through FileManager.CloseFile, shown with no image and no
' shortcut. It stays disabled while the viewer has no channels open or is saving. Construction and
' the remaining behaviour come from ToolMenuItemCarSystemFilecore.
Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemFileExitFile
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
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys
        Get
            Return Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Close file"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemFileCloseFileText
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            ' Viewer is cast to IOsiControl; with zero channels there is nothing to close, so the
            ' item is disabled.
            If CType(Viewer, INTERFACEs.IOsiControl).OsiChannelCount = 0 Then Return False
            ' Closing is blocked while a save is in progress, so the save is not cut short by the
            ' close.
            If Viewer.IsSaving Then Return False
            Return True
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' The arguments are passed to the file manager's CloseFile as Nothing and True.
        FileManager.CloseFile(Nothing, True)
    End Sub

#End Region

End Class
End Namespace
