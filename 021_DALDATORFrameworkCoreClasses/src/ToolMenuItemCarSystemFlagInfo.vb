' Builds the flag-visibility menu for the point-stream viewer. A base menu item keeps an
' OsiFlagParam bit mask, compares it with the viewer's FlagVisible value to decide its check
' state, and rewrites FlagVisible and refreshes the viewer when clicked. A parent item creates
' five sub-items and a separator for its drop-down, a blue label shows a translatable caption, and
' a context menu takes over the drop-down entries of an existing menu item. The parent's
' constructors must create the sub-items before adding them.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes.ToolMenuItemParam
Imports DALDATOR.Framework.Core.Allgemein
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' Subclasses supply only the text, translation group and FlagParam mask; the enabled, checked
    ''' and click behaviour below is shared by all of them.
    ''' </summary>
    Public MustInherit Class ToolMenuItemCarSystemFlagInfo_core
        Inherits ToolMenuItemCarSystemcore


#Region "Construct"

        Sub New()

            MyBase.New()

        End Sub


        Sub New(ByVal explorer As IPointStreamViewerExplorer)

            MyBase.New(explorer, Nothing)

        End Sub

        ''' <summary>
        ''' The offline viewer is cast to ICarSystem and passed with Nothing as the second argument,
        ''' the same shape the explorer overload uses.
        ''' </summary>
        Sub New(ByVal viewer As IPointStreamViewerOffline)

            MyBase.New(CType(viewer, ICarSystem), Nothing)

        End Sub

#End Region

#Region "Properties"

        Public Overrides ReadOnly Property ItemImage As Bitmap
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys As Keys
            Get
                Return Keys.None
            End Get
        End Property

        Public MustOverride Overrides ReadOnly Property ItemText As String

        Public MustOverride Overrides ReadOnly Property ItemTranslate As Translate

        Public MustOverride ReadOnly Property FlagParam As OsiFlagParam

        ''' <summary>
        ''' FunctionEnabled, FunctionChecked and FunctionMethod all dereference Viewer directly, so
        ''' they rely on this being True.
        ''' </summary>
        Public Overrides ReadOnly Property Supported As Boolean
            Get
                Return Not Viewer Is Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled As Boolean
            Get
                With Viewer
                    ' Returns True at the first channel that has any flags, so an empty
                    ' OsiChannels collection leaves the item disabled.
                    For Each osiChannel In .OsiChannels
                        If osiChannel.Flags.Count > 0 Then
                            Return True
                        End If
                    Next

                    Return False
                End With

            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked As Boolean
            Get

                ' A mask of 0 is checked only when no flag is visible at all. Any other mask is
                ' checked only when all of its bits are set, so with FlagVisible 5 and a mask of
                ' 4, 5 And 4 gives 4 and the item is checked.
                Select Case FlagParam

                    Case 0
                        Return Viewer.FlagVisible = 0

                    Case Else
                        Return (Viewer.FlagVisible And FlagParam) = FlagParam

                End Select

            End Get
        End Property

#End Region

#Region "Methods"


        Public Overrides Sub FunctionMethod()

            ' Mask 0 and ShowAll overwrite FlagVisible outright. Other masks toggle only their own
            ' bits, so FlagVisible 5 Xor 4 becomes 1, and a second click restores 5.
            Select Case FlagParam

                Case 0
                    Viewer.FlagVisible = OsiFlagParam.none
                Case OsiFlagParam.ShowAll
                    Viewer.FlagVisible = OsiFlagParam.ShowAll

                Case Else
                    Viewer.FlagVisible = Viewer.FlagVisible Xor FlagParam

            End Select

            ' Runs after every branch, so the viewer redraws with the new flag set.
            Viewer.Refresh()

        End Sub


#End Region

    End Class

    ''' <summary>
    ''' Caption-only label: its text is set by the language-change handler, and it holds no checked
    ''' or enabled state.
    ''' </summary>
    Public Class ToolStripLabelCarSystemFlagInfo
        Inherits Classes.ToolMenuLabelBase

        Sub New()
            MyBase.New

            ForeColor = Color.Blue

            PerformLanguageChanged()

        End Sub

        ''' <summary>
        ''' Left empty because the label has no state to update.
        ''' </summary>
        Public Overrides Sub SetState()

        End Sub


        ''' <summary>
        ''' Resets to the English literal first, so the caption still has text when the event
        ''' carries no language.
        ''' </summary>
        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged

            Me.Text = "Show info"
            If Not e.Language Is Nothing Then
                Me.Text = Language.Get(Enums.Translate.ContextMenu, Me.Text)
            End If

        End Sub
    End Class


    Partial Public Class ToolMenuItemCarSystemFlagInfo
        Inherits ToolMenuItemCarSystemFlagInfo_core

#Region "Create"

        ''' <summary>
        ''' The Image, Text and Ellipse items are added below the separator; None and All sit above
        ''' it.
        ''' </summary>
        Friend WithEvents _menuItemNone As ToolStripMenuItem
        Friend WithEvents _menuItemAll As ToolStripMenuItem
        Friend WithEvents _menuItemImage As ToolStripMenuItem
        Friend WithEvents _menuItemText As ToolStripMenuItem
        Friend WithEvents _menuItemEllipse As ToolStripMenuItem

        Sub ctrMenuItems()

            _menuItemNone = New ToolMenuItemCarSystemFlagInfo_None
            _menuItemAll = New ToolMenuItemCarSystemFlagInfo_All
            _menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image
            _menuItemText = New ToolMenuItemCarSystemFlagInfo_Text
            _menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse

        End Sub

        Sub ctrMenuItems(ByVal explorer As IPointStreamViewerExplorer)

            _menuItemNone = New ToolMenuItemCarSystemFlagInfo_None(explorer)
            _menuItemAll = New ToolMenuItemCarSystemFlagInfo_All(explorer)
            _menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image(explorer)
            _menuItemText = New ToolMenuItemCarSystemFlagInfo_Text(explorer)
            _menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse(explorer)

        End Sub

        Sub ctrMenuItems(ByVal viewer As IPointStreamViewerOffline)

            _menuItemNone = New ToolMenuItemCarSystemFlagInfo_None(viewer)
            _menuItemAll = New ToolMenuItemCarSystemFlagInfo_All(viewer)
            _menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image(viewer)
            _menuItemText = New ToolMenuItemCarSystemFlagInfo_Text(viewer)
            _menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse(viewer)

        End Sub

        ''' <summary>
        ''' Relies on ctrMenuItems having run first, otherwise the fields added here would still be
        ''' Nothing.
        ''' </summary>
        Private Sub addMenuItems()

            MyBase.DropDownItems.Add(_menuItemNone)
            MyBase.DropDownItems.Add(_menuItemAll)
            MyBase.DropDownItems.Add(New ToolStripSeparator)
            MyBase.DropDownItems.Add(_menuItemImage)
            MyBase.DropDownItems.Add(_menuItemText)
            MyBase.DropDownItems.Add(_menuItemEllipse)

        End Sub

        ''' <summary>
        ''' Each constructor follows the same order: base setup, then create the sub-items for the
        ''' same host, then add them, then subscribe to DropDownOpening.
        ''' </summary>
        Sub New()

            MyBase.New()

            ctrMenuItems()

            addMenuItems()

            AddHandler DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening

        End Sub


        Sub New(ByVal explorer As IPointStreamViewerExplorer)

            MyBase.New(explorer)

            ctrMenuItems(explorer)

            addMenuItems()

            AddHandler DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening

        End Sub

        Sub New(ByVal viewer As IPointStreamViewerOffline)

            MyBase.New(viewer)

            ctrMenuItems(viewer)

            addMenuItems()

            AddHandler DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening

        End Sub

#End Region

#Region "Private"


#End Region

#Region "Properties"

        Public Overrides ReadOnly Property ItemImage As Bitmap
            Get
                Return My.Resources.info_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys As Keys
            Get
                Return Keys.None
            End Get
        End Property

        Public Overrides ReadOnly Property ItemText As String
            Get
                Return "Show blank info"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate As Translate
            Get
                Return Enums.Translate.ContextMenu
            End Get
        End Property

        ''' <summary>
        ''' Automatic serves as the parent's mask, so its inherited check mark follows whether those
        ''' bits are set in FlagVisible.
        ''' </summary>
        Public Overrides ReadOnly Property FlagParam As OsiFlagParam
            Get
                Return Enums.OsiFlagParam.Automatic
            End Get
        End Property

#End Region

#Region "Method"

        ''' <summary>
        ''' Clicking the parent leaves FlagVisible unchanged and triggers no Refresh; only the
        ''' sub-items change the flags.
        ''' </summary>
        Public Overrides Sub FunctionMethod()

            'nothing to do
        End Sub

#End Region
    End Class


    ''' <summary>
    ''' ShowCheckMargin is turned off in both constructors, so no check column is drawn.
    ''' </summary>
    Public Class ToolContextMenuCarSystemTools
        Inherits ToolContextMenuBase

        Sub New(ByVal topMenuItem As ToolStripMenuItem)

            ' The top item's drop-down entries are moved into this menu, which leaves the original
            ' drop-down empty.
            moveItems(topMenuItem)
            ShowCheckMargin = False

        End Sub

        Sub New(ByVal menuItemArray() As ToolStripItem)

            Me.Items.AddRange(menuItemArray)
            ShowCheckMargin = False

        End Sub

        Private Sub moveItems(ByVal toolMenuItemBase As ToolMenuItemCarSystemTools)

            Dim me_Item() As ToolStripItem = ItemsFromToolMenuItem(toolMenuItemBase)
            Me.Items.AddRange(me_Item)
            me_Item = Nothing

        End Sub

        ''' <summary>
        ''' Collects every drop-down item into a list, then empties the source collection, so each
        ''' item belongs to one owner only.
        ''' </summary>
        Protected Function ItemsFromToolMenuItem(ByVal toolMenuItem As ToolMenuItemBase) As ToolStripItem()

            Dim me_ToolStripItems As New List(Of ToolStripItem)

            Do

                ' Records the count at the start of each pass; if the count no longer matches
                ' during the loop, the whole pass starts again from position 0.
                Dim me_ItemCount As Integer = toolMenuItem.DropDownItems.Count

                For me_Pos As Integer = 0 To toolMenuItem.DropDownItems.Count - 1

                    With toolMenuItem

                        me_ToolStripItems.Add(.DropDownItems(me_Pos))

                    End With

                    If Not me_ItemCount = toolMenuItem.DropDownItems.Count Then
                        Continue Do
                    End If
                Next

                Exit Do
            Loop
            ' Runs only after a pass finishes with an unchanged count.
            toolMenuItem.DropDownItems.Clear()

            Return me_ToolStripItems.ToArray

        End Function

    End Class

End Namespace
