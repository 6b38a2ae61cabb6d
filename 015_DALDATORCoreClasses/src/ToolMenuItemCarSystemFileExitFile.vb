Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for Close (without exit object) </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileExitFile
    Inherits ToolMenuItemCarSystemFilecore


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)
    End Sub


#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            ' Zero equals Keys.None, so there is no shortcut.
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Close file"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Close_file
        End Get
    End Property


    ''' <summary>
    ''' Checks whether the function is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            ' Disabled when the viewer holds no channels, since there is nothing to close.
            If Me.Viewer.OsiChannelCount = 0 Then Return False

            ' This replaces the file core check completely. Only the channel count and saving are
            ' tested here; loading, IsOpen and IsLoadSuccess are not.
            If Me.Viewer.IsSaving Then Return False

            Return True
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The file is closed through the file manager, not the viewer.
        Me.FileManager.CloseFile()
    End Sub

#End Region

End Class
