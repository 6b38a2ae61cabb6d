' Menu command that opens a file through the shared file manager. The item is offered only when a
' file manager was passed in, and once offered it is always enabled. Running it first copies the
' item's own text into the open dialog title and then asks the file manager to open a file, so the
' dialog heading follows the current language of the menu entry.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFileOpen
        Inherits Classes.ToolMenuItemCarSystemcore

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal fileManager As IFileManager)
            MyBase.New(Nothing, fileManager)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Open_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' Keys values are bit flags, so Or joins Control and O into the single Ctrl+O
                ' shortcut.
                Return Keys.Control Or Keys.O
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Open"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.OpenFile
            End Get
        End Property

        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                If FileManager Is Nothing Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            ' titel setzen
            FileManager.FileManagerData.SetOpenDialogTitle(Me.Text)
            FileManager.OpenFile(Nothing, True)
        End Sub

#End Region

#End Region

    End Class

End Namespace
