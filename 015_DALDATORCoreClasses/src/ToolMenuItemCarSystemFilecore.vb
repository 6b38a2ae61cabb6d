Imports System.Windows.Forms
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemcore"/> for FileManager </para>
''' </summary>
''' <remarks>This class make it possible to set the corresponding System.Windows.Forms.ToolStripMenuItem to the desired category. It also implement <see cref="ILanguageProperty"/>.</remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public MustInherit Class ToolMenuItemCarSystemFilecore
    Inherits ToolMenuItemCarSystemcore


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Initializes a new instance of the <see cref="ToolMenuItemCarSystemFilecore" /> class.</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)

        ' The arguments are swapped to match the base constructor's order of explorer first, then
        ' file manager.
        MyBase.New(explorer, fileManager)
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Initializes a new instance of the <see cref="ToolMenuItemCarSystemFilecore" /> class.</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)

        ' The same swap applies for the viewer overload.
        MyBase.New(viewer, fileManager)
    End Sub


#Region "Properties"

    Public MustOverride Overrides ReadOnly Property ItemImage As Drawing.Bitmap

    Public MustOverride Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys

    Public MustOverride Overrides ReadOnly Property ItemText As String

    Public MustOverride Overrides ReadOnly Property ItemTranslate As Enums.Translate


    Public Overrides ReadOnly Property Supported As Boolean
        Get
            If Me.FileManager Is Nothing Then Return False
            ' The viewer must implement IIOFile. A Nothing viewer also fails this test.
            If Not (TypeOf Me.Viewer Is IIOFile) Then Return False

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Checks whether the function is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            ' The busy checks come first. The item is enabled only when the viewer is neither
            ' loading nor saving and holds an open, successfully loaded file.
            If Me.Viewer.IsLoading Then Return False

            If Me.Viewer.IsSaving Then Return False

            If Me.Viewer.IsOpen = False Then Return False
            If Me.Viewer.IsLoadSuccess = False Then Return False
            Return True
        End Get
    End Property

#End Region

End Class
