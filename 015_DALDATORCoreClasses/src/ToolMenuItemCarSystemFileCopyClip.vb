Imports DALDATOR.Core.Classes.ToolMenuItem

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for copy to clip </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileCopyClip
    Inherits ToolMenuItemCarSystemFilecore


    ''' <summary>
    ''' Uses the file core rules, so copying needs an open, loaded file that is not busy.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As INTERFACEs.IFileManager, explorer As INTERFACEs.IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As INTERFACEs.IFileManager, viewer As INTERFACEs.IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)
    End Sub


#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return My.Resources.CopyClip_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            ' Ctrl+C, the usual copy shortcut.
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Copy clip"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Copy_clip
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The file manager does the copying; this item only triggers it.
        Me.FileManager.CopyClip()
    End Sub

#End Region

End Class
