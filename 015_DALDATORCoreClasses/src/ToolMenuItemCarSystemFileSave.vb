' Menu item that writes the open data back to the file it came from. It is supported only when the
' base checks pass and the viewer reports that saving is possible. On click it warns that the
' current file will be replaced. Yes saves straight to the viewer's full filename. No goes to the
' save-as route, which offers the default short name and a filter built from the reader's own file
' extension and description.
Imports System.IO
Imports System.Windows.Forms
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for simple save </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileSave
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
            Return My.Resources.Save_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Save"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Save
        End Get
    End Property


    Public Overrides ReadOnly Property Supported As Boolean
        Get
            ' The base check needs a file manager and a viewer that is an IIOFile. Only after both
            ' pass is the viewer asked whether it can save.
            If Not MyBase.Supported Then Return False

            Return Me.Viewer.SaveSupported
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        Dim SelViewer As IPointStreamViewerOffline = Me.Viewer

        ' The dialog offers only Yes and No, so every answer ends in a save attempt. No does not
        ' cancel; it lets the user pick another name.
        If Windows.Forms.MessageBox.Show(SelViewer.FullFilename & " will be replaced. Continue ?", "Save", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
            Me.FileManager.SaveFileAs(Me.FileManager.FileManagerData.DefaultSaveShortFilename, (New FileExtention(SelViewer.Reader.FileExtention, SelViewer.Reader.FileExtentionDescription)).Filter)
        Else
            ' Yes keeps the existing name, so the file on disk is overwritten by the asynchronous
            ' save.
            SelViewer.SaveToFileAsync(SelViewer.FullFilename)
        End If
    End Sub

#End Region

End Class
