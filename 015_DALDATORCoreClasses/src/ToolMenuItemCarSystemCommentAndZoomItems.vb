' Builds the toolbar and menu items that control comment drawing and zoom on a car-system view.
' There are six drawing-tool items, two delete items, four move-selection items under a shared
' abstract base, a zoom caption label, and three zoom items under a second abstract base. Each
' concrete item supplies an image, a shortcut, an English caption and a translation key, and
' overrides FunctionChecked, FunctionEnabled, FunctionMethod or CommentType where its behaviour
' differs from its base. The two delete items keep their bare caption in _msgText and rebuild Text
' in SetState with a live count prefix, so a language change must update _msgText before SetState
' runs. The zoom base holds the attached car system as a WithEvents IZoomControl and re-runs
' SetState whenever that control raises a zoom-range or zoom-enabled change.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.FUNCTIONs
Imports DALDATOR.Core.EventArgs
Imports System.Drawing
''' <summary>
''' Menu item that selects the InputField drawing tool for comments; its caption reads "Label", but
''' the tool type it checks and reports is InputField.
''' </summary>
Public Class ToolMenuItemCarSystemCommentLabel
    Inherits ToolMenuItemCarSystemCommentcore
#Region " Constructors (2) "

    ''' <summary>
    ''' The three constructors match those of ToolMenuItemCarSystemCommentcore (parameterless, bound
    ''' to an ICarSystem, or bound to an IPointStreamViewerExplorer) and only forward their
    ''' argument; every item class below repeats this pattern.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.InputField16x16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+L. The drawing and delete items all use Ctrl+Shift plus one letter, and
            ' Zoom off also uses Ctrl+Shift+Z, so a new item needs a letter not already taken by
            ' L, P, N, R, E, G, D or Z.
            Return Keys.L Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Label"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            ' Translation key that belongs with the English caption in ItemText; the delete and
            ' move items in this file pass both to Language.Get when the language changes.
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Label
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Checked only when both tests pass: the draw area's active tool is InputField and the zoom is
    ''' frozen. For example, with InputField active but the zoom not frozen, the second test returns
    ''' False and the item shows unchecked.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.InputField Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The tool type this item stands for; it is the same value that FunctionChecked compares
    ''' against ActiveTool, so the two must be changed together.
    ''' </summary>
    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.InputField
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that selects the Point drawing tool for comments.
''' </summary>
Public Class ToolMenuItemCarSystemCommentPoint
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Point
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+P. This letter is why Polygon uses G instead.
            Return Keys.P Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Point"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Point
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Same two-step test as the Label item, with Point as the required active tool and a frozen
    ''' zoom as the second condition.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.Point Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Must stay equal to the tool type tested in FunctionChecked above.
    ''' </summary>
    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.Point
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that selects the Line drawing tool for comments.
''' </summary>
Public Class ToolMenuItemCarSystemCommentLine
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Line
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+N rather than L, because Ctrl+Shift+L already belongs to the Label item
            ' in this file.
            Return Keys.N Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Line (+slope calc.)"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Line
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Checked only when Line is the active tool and the zoom is frozen; either condition failing
    ''' gives False.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.Line Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.Line
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that selects the Rectangle drawing tool for comments.
''' </summary>
Public Class ToolMenuItemCarSystemCommentRectangle
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Rectangle
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.R Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Rectangle"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Rectangle
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Checked only when Rectangle is the active tool and the zoom is frozen.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.Rectangle Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.Rectangle
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that selects the Ellipse drawing tool for comments.
''' </summary>
Public Class ToolMenuItemCarSystemCommentEllipse
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Ellipse
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.E Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Ellipse"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Ellipse
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Checked only when Ellipse is the active tool and the zoom is frozen.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.Ellipse Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.Ellipse
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that selects the Polygon drawing tool for comments.
''' </summary>
Public Class ToolMenuItemCarSystemCommentPolygon
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Polygon
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+G, since P is already used by the Point item.
            Return Keys.G Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Polygon"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Polygon
        End Get
    End Property

#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Checked only when Polygon is the active tool and the zoom is frozen.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not DrawArea.ActiveTool = DrawToolType.Polygon Then Return False
            If Not ZoomControl.ZoomFreezed Then Return False
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.Polygon
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that removes every drawing from the draw area and shows, while supported, how many
''' drawings there are as a prefix on its caption.
''' </summary>
Public Class ToolMenuItemCarSystemCommentDeleteAll
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
        ' Seeds _msgText with the English caption after the base constructor has run, so SetState
        ' has a bare caption to format before any language change arrives. The other two
        ' constructors do the same.
        _msgText = ItemText
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
        _msgText = ItemText
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
        _msgText = ItemText
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Delete
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.D Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Delete all"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Delete_all
        End Get
    End Property

#End Region

#Region "  Language "

    ''' <summary>
    ''' Holds the bare caption, English or translated, without the count. It is kept apart from Text
    ''' because SetState overwrites Text with "(n) " in front, and rebuilding from Text would stack
    ''' prefixes such as "(3) (3) Delete all".
    ''' </summary>
    Private _msgText As String
    ''' <summary>
    ''' When a language is given, takes the text from Language.Get for this item's key; with no
    ''' language it keeps the English ItemText. It stores the result in _msgText and then re-runs
    ''' SetState, so the count prefix is rebuilt around the new caption rather than lost.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim new_Text As String = ItemText
        If Not e.Language Is Nothing Then new_Text = Language.Get(ItemTranslate, new_Text)
        _msgText = new_Text
        SetState()
    End Sub
#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Lets the base update state first, then overwrites Text. An unsupported item shows the bare
    ''' caption; a supported one puts the count first. For example, 3 drawings and the caption
    ''' "Delete all" give "(3) Delete all", because format slot {1} (the count) is written before
    ''' {0} (the caption).
    ''' </summary>
    Protected Overrides Sub SetState()
        MyBase.SetState()
        If Not Supported Then
            Text = _msgText
        Else
            Me.Text = String.Format("({1}) {0}", _msgText, DrawArea.DrawList.Count)
        End If
    End Sub

    ''' <summary>
    ''' Enabled only while the draw list holds at least one drawing; with zero drawings this returns
    ''' False.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return DrawArea.DrawList.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' DrawToolType.All: this item is not tied to any single drawing tool.
    ''' </summary>
    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.All
        End Get
    End Property

    ''' <summary>
    ''' Removes the whole draw list through the draw area in one call.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        DrawArea.EditDeleteAll()
    End Sub

#End Region

End Class
''' <summary>
''' Menu item that removes only the selected drawings. It follows the same caption and count scheme
''' as Delete all, but counts the selection instead of the whole list.
''' </summary>
Public Class ToolMenuItemCarSystemCommentDeleteSelected
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
        _msgText = ItemText
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
        _msgText = ItemText
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
        _msgText = ItemText
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Delete
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' The bare Delete key with no modifier, unlike every other comment item in this file.
            Return Keys.Delete
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Delete selected"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_Delete_selected
        End Get
    End Property

#End Region

#Region "  Language "

    ''' <summary>
    ''' Same role as in Delete all: the caption without its "(n) " prefix, so SetState can rebuild
    ''' Text safely.
    ''' </summary>
    Private _msgText As String
    ''' <summary>
    ''' Updates the stored caption on a language change and re-runs SetState, so the selection count
    ''' is put back in front of the new text.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim new_Text As String = ItemText
        If Not e.Language Is Nothing Then new_Text = Language.Get(ItemTranslate, new_Text)
        _msgText = new_Text
        SetState()
    End Sub
#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Same formatting as Delete all, but with the selection count; for example, 2 selected
    ''' drawings give "(2) Delete selected".
    ''' </summary>
    Protected Overrides Sub SetState()
        MyBase.SetState()
        If Not Supported Then
            Text = _msgText
        Else
            Me.Text = String.Format("({1}) {0}", _msgText, DrawArea.DrawList.SelectionCount)
        End If
    End Sub

    ''' <summary>
    ''' Enabled only when at least one drawing is selected; zero selected returns False.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return DrawArea.DrawList.SelectionCount > 0
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.All
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Removes only the selected drawings through the draw area.
        DrawArea.EditDeleteSelection()
    End Sub

#End Region

End Class
''' <summary>
''' Abstract base for the four items that move the selected comment drawings one step in a
''' direction. It re-declares the four item properties as MustOverride so each direction class must
''' supply its own image, shortcut, caption and key. It also provides Supported, FunctionEnabled,
''' CommentType and the language handling shared by all four directions.
''' </summary>
Public MustInherit Class ToolMenuItemCarSystemCommentMoveSelectioncore
    Inherits ToolMenuItemCarSystemCommentcore

#Region " Properties (4) "

    Public MustOverride Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap

    Public MustOverride Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys

    Public MustOverride Overrides ReadOnly Property ItemText() As String

    Public MustOverride Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate

#End Region

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region "  Language "

    ''' <summary>
    ''' The caption here carries no count, so unlike the delete items the translated or English text
    ''' is written straight into Text and no SetState call is needed.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim new_Text As String = ItemText
        If Not e.Language Is Nothing Then new_Text = Language.Get(ItemTranslate, new_Text)
        Text = new_Text
    End Sub
#End Region

#Region " Overrides (4) "

    ''' <summary>
    ''' Tightens the base test: the item counts as supported only if the base agrees and a
    ''' ViewerComment exists. FunctionEnabled and each direction's FunctionMethod call ViewerComment
    ''' without their own Nothing check.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            If Not MyBase.Supported Then Return False
            If ViewerComment Is Nothing Then Return False
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Defers entirely to the viewer; ViewerComment is dereferenced here without a check,
            ' which is why Supported tests it for Nothing.
            Return ViewerComment.MoveCommentSelectionPossible
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DALDATOR.Core.Enums.DrawToolType
        Get
            Return DrawToolType.All
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Moves the selected comment drawings down.
''' </summary>
Public Class ToolMenuItemCarSystemCommentMoveSelectionDown
    Inherits ToolMenuItemCarSystemCommentMoveSelectioncore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Down_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Down. The four move items use Ctrl with an arrow key and no Shift, so they do
            ' not clash with the Ctrl+Shift letter shortcuts.
            Return Keys.Down Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Move selection down"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_MoveSelectionDown
        End Get
    End Property

#End Region

#Region " Overrides (1) "

    ''' <summary>
    ''' Moves the selection down by one step and repaints the viewer only when the move call returns
    ''' True; a False result leaves the view unrefreshed.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ViewerComment.MoveCommentSelectionDown(1) Then
            ViewerComment.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Moves the selected comment drawings left.
''' </summary>
Public Class ToolMenuItemCarSystemCommentMoveSelectionLeft
    Inherits ToolMenuItemCarSystemCommentMoveSelectioncore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Backward_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Left.
            Return Keys.Left Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Move selection Left"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_MoveSelectionLeft
        End Get
    End Property

#End Region

#Region " Overrides (1) "

    ''' <summary>
    ''' Moves the selection left by one step and repaints only if MoveCommentSelectionLeft returns
    ''' True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ViewerComment.MoveCommentSelectionLeft(1) Then
            ViewerComment.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Moves the selected comment drawings right.
''' </summary>
Public Class ToolMenuItemCarSystemCommentMoveSelectionRight
    Inherits ToolMenuItemCarSystemCommentMoveSelectioncore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Forward_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Right.
            Return Keys.Right Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Move selection Right"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_MoveSelectionRight
        End Get
    End Property

#End Region

#Region " Overrides (1) "

    ''' <summary>
    ''' Moves the selection right by one step and repaints only if MoveCommentSelectionRight returns
    ''' True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ViewerComment.MoveCommentSelectionRight(1) Then
            ViewerComment.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Moves the selected comment drawings up.
''' </summary>
Public Class ToolMenuItemCarSystemCommentMoveSelectionUp
    Inherits ToolMenuItemCarSystemCommentMoveSelectioncore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Up_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Up.
            Return Keys.Up Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Move selection up"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemComment_MoveSelectionUp
        End Get
    End Property

#End Region

#Region " Overrides (1) "

    ''' <summary>
    ''' Moves the selection up by one step and repaints only if MoveCommentSelectionUp returns True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ViewerComment.MoveCommentSelectionUp(1) Then
            ViewerComment.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Blue toolbar label whose only behaviour is showing a "Zoom" caption, translated when a language
''' is set.
''' </summary>
Public Class ToolStripLabelCarSystemZoom
    Inherits ToolMenuLabelBase

    Public Sub New()
        MyBase.New()
        ' Sets the blue text colour before the caption is applied.
        Me.ForeColor = Color.Blue
        PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' Left empty: the label has no checked or enabled state to refresh, and its caption changes
    ''' only in the language handler below.
    ''' </summary>
    Public Overrides Sub SetState()
    End Sub

#Region "  Language "

    ''' <summary>
    ''' With no language the caption stays the literal "Zoom"; otherwise Language.Get receives the
    ''' ToolMenuItemCarSystemZoom key together with "Zoom".
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        If e.Language Is Nothing Then
            Text = "Zoom"
        Else
            Text = Language.Get(Translate.ToolMenuItemCarSystemZoom, "Zoom")
        End If
    End Sub
#End Region

End Class
''' <summary>
''' Abstract base for the zoom items. It keeps a typed, event-wired reference to the car system's
''' zoom control, treats any IZoomControl car system as supported, and re-evaluates item state
''' whenever that control reports a zoom change.
''' </summary>
Public MustInherit Class ToolMenuItemCarSystemZoomcore
    Inherits ToolMenuItemCarSystemcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        ' Passes Nothing as the base's second constructor argument; the zoom items are built from
        ' a car system or an explorer only.
        MyBase.New(carSystem, Nothing)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer, Nothing)
    End Sub

#End Region

#Region "  Threading "
    ''' <summary>
    ''' Only forwards to the base. ShowWaitSignalbase below also calls ToolMenuItemCarSystemcore's
    ''' version, so a subclass that overrides ShowWaitSignal can still reach the base behaviour
    ''' through it.
    ''' </summary>
    Protected Overrides Sub ShowWaitSignal()
        MyBase.ShowWaitSignal()
    End Sub
    Protected Sub ShowWaitSignalbase()
        MyBase.ShowWaitSignal()
    End Sub
#End Region

#Region " CarSystem "

    ''' <summary>
    ''' After the base has taken the control, keeps a typed IZoomControl reference for event
    ''' handling. A control that is not an IZoomControl, or Nothing, clears the field, and because
    ''' the field is WithEvents this also unhooks the handlers from the previous zoom control.
    ''' </summary>
    Public Overrides Sub SetCarSystem(ByVal value As DALDATOR.Core.INTERFACEs.ICarSystemControl)
        MyBase.SetCarSystem(value)
        If TypeOf value Is IZoomControl Then _ZoomControl = CType(value, IZoomControl) Else _ZoomControl = Nothing
    End Sub

#End Region

#Region " ZoomControl "

    ''' <summary>
    ''' Assigning this WithEvents field attaches the two handlers below to the new control and
    ''' detaches them from the old one.
    ''' </summary>
    Private WithEvents _ZoomControl As IZoomControl

#Region "  ZoomControl_indirectVisualisation "

    ''' <summary>
    ''' Re-runs SetState whenever the zoom range changes, so the item's state is re-evaluated
    ''' against the current control.
    ''' </summary>
    Private Sub _ZoomControl__ZoomRangeChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _ZoomControl._ZoomRangeChanged
        SetState()
    End Sub
    ''' <summary>
    ''' Re-runs SetState when zoom is switched on or off, so state that depends on ZoomEnabled, such
    ''' as Zoom off's checked mark, is recomputed.
    ''' </summary>
    Private Sub _ZoomControl__ZoomEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ZoomControl._ZoomEnabledChanged
        SetState()
    End Sub

#End Region

    ''' <summary>
    ''' Clears the WithEvents field before base disposal so the zoom control's events are unhooked
    ''' and can no longer call SetState on a disposed item.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _ZoomControl = Nothing
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Overrides (3) "

    ''' <summary>
    ''' Supported exactly when the current car system implements IZoomControl; a Nothing car system
    ''' fails the TypeOf test and gives False.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            If TypeOf CarSystem Is IZoomControl Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns False only when the car system is an offline point-stream viewer with zero OSI
    ''' channels; any other car system, or an offline viewer with at least one channel, returns
    ''' True.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If TypeOf CarSystem Is IPointStreamViewerOffline Then
                If CType(CarSystem, IPointStreamViewerOffline).OsiChannelCount = 0 Then Return False
                If CType(CarSystem, IPointStreamViewerOffline).OsiChannel(0).PointCount = 0 Then
                End If
            End If
            Return True
        End Get
    End Property

#End Region

End Class
''' <summary>
''' Menu item that switches zoom off on the attached zoom control.
''' </summary>
Public Class ToolMenuItemCarSystemZoomOff
    Inherits ToolMenuItemCarSystemZoomcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomX_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+Z, the Shift variant of Zoom area's Ctrl+Z.
            Return Keys.Z Or Keys.Control Or Keys.Shift
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom off"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemZoomOff
        End Get
    End Property

#End Region

#Region " Overrides (2) "

    ''' <summary>
    ''' The inverse of ZoomEnabled: checked exactly when zoom is disabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If ZoomControl.ZoomEnabled Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Asks the control to disable zoom and repaints only if SetZoomEnabled returns True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetZoomEnabled(False) Then
            ZoomControl.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Menu item, captioned "Zoom area", that switches zoom on for the attached zoom control.
''' </summary>
Public Class ToolMenuItemCarSystemZoomOn
    Inherits ToolMenuItemCarSystemZoomcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomAll_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.Z Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom area"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemZoomOn
        End Get
    End Property

#End Region

#Region " Overrides (2) "

    ''' <summary>
    ''' Checked only when range zoom is enabled on both axes; if either the X or the Y range zoom is
    ''' off, it shows unchecked.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            If Not ZoomControl.RangeXzoomEnabled Then Return False
            If Not ZoomControl.RangeYzoomEnabled Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Asks the control to enable zoom and repaints only if SetZoomEnabled returns True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetZoomEnabled(True) Then
            ZoomControl.Refresh()
        End If
    End Sub

#End Region

End Class
''' <summary>
''' Menu item, captioned "Zoom horizontal", that turns on zoom through SetZoomXenabled.
''' </summary>
Public Class ToolMenuItemCarSystemZoomX
    Inherits ToolMenuItemCarSystemZoomcore

#Region " Constructors (2) "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

#End Region

#Region " Properties (4) "

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomV_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+X, with no Shift.
            Return Keys.X Or Keys.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom horizontal"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.ToolMenuItemCarSystemZoomX
        End Get
    End Property

#End Region

#Region " Overrides (2) "

    ''' <summary>
    ''' Mirrors the control's ZoomXenabled flag directly, with no additional condition.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return ZoomControl.ZoomXenabled
        End Get
    End Property

    ''' <summary>
    ''' SetZoomXenabled takes no argument here; the viewer is repainted only when the call returns
    ''' True.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetZoomXenabled() Then
            ZoomControl.Refresh()
        End If
    End Sub

#End Region

End Class
