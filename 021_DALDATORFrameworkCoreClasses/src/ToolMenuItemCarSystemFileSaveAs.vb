' Menu command that saves the viewer's content under a new name, either as a picture or in a data
' format. It is offered only when a file manager and a viewer exist and the viewer reports at
' least one channel. When run, it builds a filter list of three picture types plus one data type
' and picks a suggested file name. It passes both to the file manager together with the filter
' index from the save dialog data. The data type comes from the viewer's reader when saving is
' supported, otherwise from a short-lived data logger.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFileSaveAs
        Inherits Classes.ToolMenuItemCarSystemFileSave

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal fileManager As IFileManager, ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(fileManager, explorer)
        End Sub
        Public Sub New(ByVal fileManager As IFileManager, ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(fileManager, viewer)
        End Sub
		
#Region " Declarations "

#Region " Private "

        ''' <summary>
        ''' Description for the logger filter entry when online data is present. It is written only
        ''' by the language-changed handler, as "History" or its translation.
        ''' </summary>
        Private _msgHistory As String

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.SaveAs_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Shift Or Keys.S
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Save as"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.SaveFileAs
            End Get
        End Property

        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                If FileManager Is Nothing Then Return False
                If Viewer Is Nothing Then Return False
                ' UniqueState.All counts every channel. A count of zero makes the item
                ' unsupported.
                Return Viewer.OsiChannelCount(Enums.UniqueState.All) > 0
            End Get
        End Property

#End Region

#Region " Subs "

        Private Sub ToolMenuItemCarSystemFileViewHistory__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
            ' Language may be changed
            ' get Text (default in english)
            _msgHistory = "History"
            ' Without a language object the English default stays in place.
            If e.Language Is Nothing Then Exit Sub
            _msgHistory = e.Language.Get(Enums.Translate.ViewHistory, _msgHistory)
        End Sub

        Public Overrides Sub FunctionMethod()
            ' The title is set before the filters are built, so the save dialog carries this
            ' item's current text.
            FileManager.FileManagerData.SetSaveDialogTitle(Me.Text)
            ' File extentions
            Dim _extentions As New List(Of Structures.FileExtention)
            ' Default filename for picture
            Dim _filename As String = "Picture"
            ' add picture extentions
            _extentions.Add(New Structures.FileExtention(".jpg", "JPEG"))
            _extentions.Add(New Structures.FileExtention(".bmp", "24-Bit-Bitmap"))
            _extentions.Add(New Structures.FileExtention(".gif", "GIF"))
            With Viewer
                ' get Data-Extention
                Dim _ext As New Structures.FileExtention
                ' The list order is fixed: JPEG, bitmap and GIF first, then the data type. The
                ' picture types therefore keep their positions in either branch.
                If .SaveSupported Then
                    ' get from reader
                    _ext = New Structures.FileExtention(.Reader.FileExtention, .Reader.FileExtentionDescription)
                    _extentions.Add(_ext)
                    ' get filename from viewers filename
                    _filename = System.IO.Path.GetFileName(Viewer.FullFilename)
                    ' Only a trailing extension is removed, in any letter case. "run.dat" with ".dat"
                    ' gives "run".
                    If Not String.IsNullOrEmpty(_filename) AndAlso _filename.EndsWith(.Reader.FileExtention, StringComparison.OrdinalIgnoreCase) Then _filename = _filename.Substring(0, _filename.Length - .Reader.FileExtention.Length)
                Else
                    Dim _fileext As New Structures.FileExtention
                    ' The logger is created only to read its extension and description, and it is
                    ' disposed when the Using block ends.
                    Using _DL As IPointStreamDataLogger = Viewer.CreateDataLogger
                        ' With online data the entry is labelled with the history text instead of
                        ' the logger's own description.
                        If Viewer.OnlineData IsNot Nothing Then _fileext = New Structures.FileExtention(_DL.FileExtention, _msgHistory) _
                                            Else _fileext = New Structures.FileExtention(_DL.FileExtention, _DL.FileExtentionDescription)
                    End Using
                    _extentions.Add(_fileext)
                    ' This branch never uses the viewer's file name, so the suggestion is always
                    ' "File".
                    _filename = "File"
                End If
            End With
            ' The filter index comes from the file manager's stored save dialog data and is passed
            ' on unchanged.
            Dim _filterIndex As Integer = FileManager.FileManagerData.SaveDialogData.FilterIndex
            FileManager.SaveFileAs(_filename, New FileExtentionCollection(_extentions.ToArray).Filter,
                                      _filterIndex, Nothing)
        End Sub

#End Region

#End Region

    End Class

End Namespace
