Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for open (with PointStreamViewerExplorer.. and PointStreamViewerDemo) </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileDemoOpen
    Inherits ToolMenuItemCarSystemFilecore


    ''' <summary>
    ''' Initializes a new instance of the <see cref="ToolMenuItemCarSystemFileDemoOpen" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        ' There is no parameterless constructor, so a file manager and a viewer or explorer are
        ' always passed in.
        MyBase.New(fileManager, viewer)
        ' Refreshes the state straight away, once the base has stored both arguments.
        Me.SetState()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ToolMenuItemCarSystemFileDemoOpen" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
        Me.SetState()
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return My.Resources.Open_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            Return System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.O
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Open (Demo)"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            ' No translation id is given for this caption.
            Return Enums.Translate._undefined
        End Get
    End Property


    Public Overrides ReadOnly Property Supported As Boolean
        Get
            ' FunctionMethod casts to this interface for OpenDemoFile, so any other file manager
            ' makes the item unsupported.
            If Not (TypeOf Me.FileManager Is IPointStreamViewerFileManager) Then Return False

            ' Without an explorer, only a demo viewer qualifies. With any explorer, the next line
            ' accepts it.
            If (Me.Explorer Is Nothing) AndAlso (TypeOf Me.Viewer Is IPointStreamViewerDemo) Then Return True
            If TypeOf Me.Explorer Is IPointStreamViewerExplorer Then Return True

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Checks whether the function is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            ' Always enabled, whatever the viewer state.
            Return True
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        Me.FileManager.FileManagerData.SetOpenDialogTitle(Me.Text)

        ' This cast cannot fail once Supported is true, because Supported already required the
        ' interface.
        CType(Me.FileManager, IPointStreamViewerFileManager).OpenDemoFile()
    End Sub

#End Region

End Class
