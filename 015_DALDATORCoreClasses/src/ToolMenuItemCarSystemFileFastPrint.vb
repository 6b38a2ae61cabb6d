Imports DALDATOR.Core.Classes.ToolMenuItem
''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilePrint"/> to fast Print </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileFastPrint
    Inherits ToolMenuItemCarSystemFilePrint


    ''' <summary>
    ''' Supported and FunctionEnabled come unchanged from the print item and the file core. Only the
    ''' icon, shortcut, caption and action differ.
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
            Return My.Resources.FastPrint_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            ' Ctrl+Q, distinct from Print's Ctrl+P.
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "FastPrint"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._FastPrint
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' Calls FastPrint instead of PrintFile. Everything else is inherited from Print.
        Me.FileManager.FastPrint()
    End Sub

#End Region

End Class
