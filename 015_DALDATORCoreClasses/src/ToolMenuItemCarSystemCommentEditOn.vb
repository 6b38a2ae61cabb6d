Imports DALDATOR.Core.Classes.ToolMenuItem

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemCommentcore"/> to corresponding Menuitem </para>
''' </summary>
''' <remarks>This class make it possible to set the corresponding System.Windows.Forms.ToolStripMenuItem to the desired category</remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
Public Class ToolMenuItemCarSystemCommentEditOn
    Inherits ToolMenuItemCarSystemCommentcore


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="CarSystem">The car system.</param>
    Public Sub New(CarSystem As INTERFACEs.ICarSystem)
        MyBase.New(CarSystem)
    End Sub


    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="Explorer">The explorer.</param>
    Public Sub New(explorer As INTERFACEs.IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Bitmap
        Get
            ' Edit on has the pointer icon, while Edit off has none.
            Return My.Resources.Pointer
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Which shortcut-keys</para>
    ''' </summary>
    Public Overrides ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys
        Get
            ' No shortcut, so the item runs only when clicked.
            Return Keys.None
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>The text to edit</para>
    ''' </summary>
    Public Overrides ReadOnly Property ItemText As String
        Get
            Return "Edit on"
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Translate ID for get text translated</para>
    ''' </summary>
    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Edit_on
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Function checked</para>
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked As Boolean
        Get
            ' Checked only while the active tool is Pointer and the zoom is frozen. If either
            ' condition fails, the item shows unchecked.
            If Me.DrawArea.ActiveTool <> Enums.DrawToolType.Pointer _
                OrElse (ZoomControl.ZoomFreezed = False) Then
                Return False
            End If

            Return True
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Comment type</para>
    ''' </summary>
    Protected Overrides ReadOnly Property CommentType As Enums.DrawToolType
        Get
            ' The base FunctionMethod hands this Pointer tool to the viewer comment, or to the
            ' draw area when there is none.
            Return Enums.DrawToolType.Pointer
        End Get
    End Property

#End Region
End Class
