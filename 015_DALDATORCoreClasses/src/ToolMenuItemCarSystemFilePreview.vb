Imports DALDATOR.Core.Classes.ToolMenuItem
''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilePrint"/> to Preview </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFilePreview
    Inherits ToolMenuItemCarSystemFilePrint


    ''' <summary>
    ''' Inherits the support and enable rules from Print and the file core, so preview needs the
    ''' same loaded file as printing.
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
            Return My.Resources.Preview_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            ' No shortcut, so the usual paste shortcut stays with the text fields.
            Return System.Windows.Forms.Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Preview"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Preview
        End Get
    End Property


#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' Calls PreviewFile instead of PrintFile.
        Me.FileManager.PreviewFile()
    End Sub

#End Region

End Class
