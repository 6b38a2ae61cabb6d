' Defines the Save menu item, with Ctrl+S, a save icon and translated text. It is available only
' when the base allows it and the viewer supports saving. When run, it asks before overwriting the
' viewer's current file: Yes saves in place, and No opens Save As instead.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFileSave
        Inherits ToolMenuItemCarSystemFilecore

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Passes no file manager or viewer to the base, unlike the other two constructors.
        ''' </summary>
        Public Sub New()
            'no visible when designing, cause NOTHING to bind to ...
        End Sub

        Public Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
            MyBase.New(fileManager, explorer)
        End Sub

        Public Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
            MyBase.New(fileManager, viewer)
        End Sub
#End Region

#Region "PROPERTIES"
        Public Overrides ReadOnly Property ItemImage As Bitmap
            Get
                Return My.Resources.Save_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys As Keys
            Get
                ' The modifier and the key code are OR-ed into one Keys value, which gives the
                ' single shortcut Ctrl+S.
                Return Keys.S Or Keys.Control 'ONLY ONE KEY !!!!
            End Get
        End Property

        Public Overrides ReadOnly Property ItemText As String
            Get
                Return "Save"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate As Translate
            Get
                Return Translate.Translate_SAuvegarderToolStripMenuItem_affichage
            End Get
        End Property

        Public Overrides ReadOnly Property Supported As Boolean
            Get
                ' The base check runs first, so Viewer.SaveSupported is consulted only once the
                ' base reports support.
                If Not MyBase.Supported Then
                    Return False
                End If

                Return Viewer.SaveSupported
            End Get
        End Property

#End Region

#Region "METHODS"
        Public Overrides Sub FunctionMethod()
            With Viewer
                ' With YesNo buttons the result is either Yes or No, so this branch runs on Yes.
                If Not MessageBox.Show(.FullFilename & " will be replaced. Continue ?",
                                       "Save",
                                       MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Exclamation) = DialogResult.No Then
                    .SaveToFileAsync((.FullFilename))

                Else
                    ' Save As proposes the configured default short filename and a filter built
                    ' from the reader's extension and its description.
                    FileManager.SaveFileAs(FileManager.FileManagerData.DefaultSaveShortFilename, New Structures.FileExtention(.Reader.FileExtention, .Reader.FileExtentionDescription).Filter, 0UI, Nothing)

                End If
            End With
        End Sub
#End Region

#Region "HELPERS"

#End Region

#Region "HANDLES"
#End Region

    End Class


End Namespace
