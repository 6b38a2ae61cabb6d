Imports DALDATOR.Core.Classes.ToolMenuItem

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemCommentcore"/> to corresponding Menuitem </para>
''' </summary>
''' <remarks>This class make it possible to set the corresponding System.Windows.Forms.ToolStripMenuItem to the desired category</remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
Public Class ToolMenuItemCarSystemCommentEditOff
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
            ' No image for this item, unlike Edit on.
            Return Nothing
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
            Return "Edit off"
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Translate ID for get text translated</para>
    ''' </summary>
    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._Edit_off
        End Get
    End Property


    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Function checked</para>
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked As Boolean
        Get
            ' Checked only when the active tool's numeric value is below zero and the zoom is not
            ' frozen. Any tool value of zero or above unchecks it.
            If CInt(Me.DrawArea.ActiveTool) >= 0 _
                OrElse (ZoomControl.ZoomFreezed = True) Then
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
            ' Clicking passes DrawToolType.nothing through the base FunctionMethod, which leaves
            ' comment editing.
            Return Enums.DrawToolType.nothing
        End Get
    End Property


#End Region
End Class
