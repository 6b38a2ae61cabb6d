Imports System.Windows
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.UserInterface
Imports System.Drawing

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemZoomcore"/> for comments </para>
''' </summary>
''' <remarks>This class make it possible to set the corresponding System.Windows.Forms.ToolStripMenuItem to the desired category. It also implement <see cref="ILanguageProperty"/>.</remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public MustInherit Class ToolMenuItemCarSystemCommentcore
    Inherits ToolMenuItemCarSystemZoomcore


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="CarSystem">The car system.</param>
    Public Sub New(CarSystem As ICarSystem)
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

    Public MustOverride Overrides ReadOnly Property ItemImage As Bitmap

    Public MustOverride Overrides ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys

    Public MustOverride Overrides ReadOnly Property ItemText As String

    Public MustOverride Overrides ReadOnly Property ItemTranslate As Enums.Translate

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>It represents an additional Base interface <see cref="IPointStreamViewerComment"/>!</para>
    ''' </summary>
    Public ReadOnly Property ViewerComment As IPointStreamViewerComment
        Get
            ' FunctionEnabled and FunctionMethod both test this for Nothing before they use it.
            Return CarSystem
        End Get
    End Property

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Checks if all base interfaces needed to work are available</para>
    ''' </summary>
    Public Overrides ReadOnly Property Supported As Boolean
        Get
            ' Without an IDrawAreaBase draw area, the comment items are not supported at all.
            If Not (TypeOf DrawArea Is IDrawAreaBase) Then Return False

            ' For an IOsiControl viewer, only the BingDBView and BinFileView open modes stay
            ' supported. Viewers that are not IOsiControl skip this test and go straight to the
            ' base check.
            If (TypeOf Viewer Is IOsiControl) Then
                Select Case CType(Viewer, IOsiControl).OpenMode
                    Case Enums.OsiOpenMode.BingDBView, Enums.OsiOpenMode.BinFileView
                    Case Else
                        Return False
                End Select
            End If

            Return MyBase.Supported
        End Get
    End Property

#End Region

#Region "State"

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Checks whether the function is enabled.</para>
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If ViewerComment Is Nothing Then Return False
            ' The same object is read as IPointStreamViewerOffline, so comments can be edited only
            ' after a successful load.
            If (CType(ViewerComment, IPointStreamViewerOffline).IsLoadSuccess = False) Then Return False

            Return True
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The subclass supplies the tool. Edit on gives Pointer and Edit off gives nothing.
        Dim ToolType As Enums.DrawToolType = Me.CommentType

        ' The comment interface is preferred. The draw area is set directly only when that
        ' interface is Nothing.
        If Not (ViewerComment Is Nothing) Then
            ViewerComment.ActiveTool = ToolType
        Else
            DrawArea.ActiveTool = ToolType
        End If
    End Sub

#End Region


    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Which comment type constant</para>
    ''' </summary>
    Protected MustOverride ReadOnly Property CommentType As Enums.DrawToolType


End Class
