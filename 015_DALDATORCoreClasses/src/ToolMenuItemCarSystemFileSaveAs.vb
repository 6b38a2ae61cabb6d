' Menu item that saves the view under a name the user chooses, offering image formats alongside
' the data format. Its Supported check replaces the one of the save item it derives from. It only
' needs a file manager, a viewer and at least one channel with actual data. On click it builds a
' list of extensions and picks a default short name. It hands both to the file manager, together
' with the filter index last stored in the save dialog data.
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFileSave"/> for save as (specific name) </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileSaveAs
    Inherits ToolMenuItemCarSystemFileSave

    ''' <summary>
    ''' Description for the history file format. It is filled in by the language handler and used
    ''' only when the viewer holds online data.
    ''' </summary>
    Private _msgHistory As String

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
            Return My.Resources.SaveAs_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.S
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Save as"
        End Get
    End Property


    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Save_as
        End Get
    End Property

    Public Overrides ReadOnly Property Supported As Boolean
        Get
            If Me.FileManager Is Nothing Then Return False
            If Me.Viewer Is Nothing Then Return False

            ' SaveSupported is not checked here. FunctionMethod handles both cases and falls back
            ' to a data logger's format when the viewer cannot save.
            Return (Me.Viewer.OsiChannelCount(Enums.UniqueState.actualData) > 0)
        End Get
    End Property

#End Region

#Region "State"

    Private Sub ToolMenuItemCarSystemFileViewHistory__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        Me._msgHistory = "History"

        If Not (e.Language Is Nothing) Then
            ' The English text is passed to the lookup as the fallback, and it is kept as is when
            ' no language is given.
            Me._msgHistory = e.Language.Get(Enums.Translate._History, Me._msgHistory)
        End If
    End Sub

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The dialog title follows the item's current, possibly translated, caption.
        Me.FileManager.FileManagerData.SetSaveDialogTitle(Me.Text)

        Dim FileExtentions As New List(Of FileExtention)
        Dim StoreInHistory As Boolean
        Dim StorageShortFilename As String

        StorageShortFilename = "Picture"

        ' The three image formats are always added first, in this order. The data format added
        ' below therefore becomes the fourth entry of the filter.
        FileExtentions.Add(New FileExtention(".jpg", "JPEG"))
        FileExtentions.Add(New FileExtention(".bmp", "24-Bit-Bitmap"))
        FileExtentions.Add(New FileExtention(".gif", "GIF"))

        StoreInHistory = True

        If (StoreInHistory) Then
            With CType(Me.Viewer, IPointStreamViewerOffline)
                Dim StorageFileExtention As FileExtention = Nothing

                If .SaveSupported Then
                    ' When the viewer can save, its reader's own format is offered, and the
                    ' default name is taken from the current file.
                    StorageFileExtention = New FileExtention(.Reader.FileExtention, .Reader.FileExtentionDescription)
                    FileExtentions.Add(StorageFileExtention)
                    StorageShortFilename = IO.Path.GetFileName(Me.Viewer.FullFilename)

                    ' Guards against an empty name. Only a trailing extension is removed, in any
                    ' letter case. For example, "run.dat" with ".dat" gives
                    ' "run".
                    If Not (String.IsNullOrEmpty(StorageShortFilename)) Then
                        If StorageShortFilename.EndsWith(.Reader.FileExtention, StringComparison.OrdinalIgnoreCase) Then
                            StorageShortFilename = StorageShortFilename.Substring(0, StorageShortFilename.Length - .Reader.FileExtention.Length)
                        End If
                    End If
                Else
                    Dim AlternatefileExtention As FileExtention = Nothing
                    Dim StorageReader As IPointStreamDataLogger

                    ' Without save support, a data logger is created only to read its extension
                    ' and description. The Finally block disposes it even if building the
                    ' extension throws. With online data the translated history text replaces the
                    ' logger's description. In this branch the default name becomes File.
                    StorageReader = Me.Viewer.CreateDataLogger
                    Try
                        If .OnlineData IsNot Nothing Then
                            AlternatefileExtention = New FileExtention(StorageReader.FileExtention, Me._msgHistory)
                        Else
                            AlternatefileExtention = New FileExtention(StorageReader.FileExtention, StorageReader.FileExtentionDescription)
                        End If
                    Finally
                        If Not (StorageReader Is Nothing) Then StorageReader.Dispose()
                    End Try

                    FileExtentions.Add(AlternatefileExtention)

                    StorageShortFilename = "File"
                End If
            End With
        End If

        ' The stored filter index is passed along, so the dialog can preselect the format chosen
        ' before.
        Me.FileManager.SaveFileAs(StorageShortFilename, (New FileExtentionCollection(FileExtentions.ToArray)).Filter, Me.FileManager.FileManagerData.SaveDialogData.FilterIndex)
    End Sub

#End Region

End Class
