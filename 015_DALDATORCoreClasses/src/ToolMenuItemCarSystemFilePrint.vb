Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for print </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFilePrint
    Inherits ToolMenuItemCarSystemFilecore


    ''' <summary>
    ''' Base for FastPrint and Preview, which override only the icon, shortcut, caption and action.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' 'Initializes a new instance of the <see cref="ToolMenuItemCarSystemFilePrint" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
    End Sub

    ''' <summary>
    ''' 'Initializes a new instance of the <see cref="ToolMenuItemCarSystemFilePrint" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return My.Resources.Print_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            ' Ctrl+P.
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Print"
        End Get
    End Property


    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Print
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' Enabled only under the file core rules: the file is open, loaded successfully, and
        ' neither loading nor saving.
        Me.FileManager.PrintFile()
    End Sub

#End Region

End Class
