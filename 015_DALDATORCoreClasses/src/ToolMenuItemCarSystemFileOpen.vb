' Menu item that opens a file through the file manager it was given. It is supported whenever a
' file manager is present, and it is always enabled, regardless of any viewer. On click it first
' passes its current caption to the file manager as the open dialog's title, then asks the file
' manager to open a file. That way the dialog shows the same text as the menu entry, including any
' translation.
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemcore"/> for open </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileOpen
    Inherits ToolMenuItemCarSystemcore


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ToolMenuItemCarSystemFileOpen" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    Public Sub New(fileManager As IFileManager)

        ' No car system is given here. The file manager is the one object this item's own members
        ' rely on.
        MyBase.New(CType(Nothing, ICarSystem), fileManager)
    End Sub


#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return My.Resources.Open_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Open"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Open
        End Get
    End Property


    Public Overrides ReadOnly Property Supported As Boolean
        Get
            ' Without a file manager neither the dialog title nor the open call can be made, so
            ' the item reports itself as unsupported.
            If Me.FileManager Is Nothing Then Return False

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Checks whether the function is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The caption is read at click time, so a language change made after construction also
        ' reaches the dialog title.
        Me.FileManager.FileManagerData.SetOpenDialogTitle(Me.Text)
        Me.FileManager.OpenFile()
    End Sub

#End Region

End Class
