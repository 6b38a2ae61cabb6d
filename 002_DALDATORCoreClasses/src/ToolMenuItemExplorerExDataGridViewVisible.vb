' Provides a checkable menu command that shows or hides the data grid of an ExplorerEx.
' FunctionMethod inverts DataGridViewVisible, and FunctionChecked reads the same property back, so
' the check mark always matches the grid's current state. The command is enabled only while the
' ExplorerEx itself is visible.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Public Class ToolMenuItemExplorerExDataGridViewVisible
    Inherits ToolMenuItemCarSystemcore

    Private _ExplorerEx As ExplorerEx

    ''' <summary>
    ''' explorerEx must not be Nothing, because its Explorer property is read for the base
    ''' constructor before the reference is stored.
    ''' </summary>
    Sub New(ByVal explorerEx As ExplorerEx)
        MyBase.New(explorerEx.Explorer, Nothing)
        _ExplorerEx = explorerEx
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return ExplorerEx.Visible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ExplorerEx.DataGridViewVisible = Not ExplorerEx.DataGridViewVisible
    End Sub

    ''' <summary>
    ''' Reports support only when both the stored ExplorerEx and the inherited Explorer are present.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            If ExplorerEx Is Nothing Then
                Return False
            End If
            If Explorer Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.Control Or Keys.I
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Show info table"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return Translate.TableInfoVisible
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return ExplorerEx.DataGridViewVisible
        End Get
    End Property

    Public ReadOnly Property ExplorerEx() As ExplorerEx
        Get
            Return _ExplorerEx
        End Get
    End Property

End Class
