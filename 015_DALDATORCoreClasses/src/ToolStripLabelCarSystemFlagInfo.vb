' Builds a "Show info" label and a drop-down menu whose choices control which kinds of flag
' information a viewer shows, stored in the viewer's FlagVisible bitmask. The container menu item
' creates five choice items, passing each the same explorer or viewer it was given. It adds them
' in a fixed order with a separator, and before the drop-down opens it calls SetState on every
' child that implements IToolStateFunction. The shared abstract base turns each choice's FlagParam
' into a checked state and a click action. None and All replace the whole mask, the other choices
' toggle their bits, and the viewer is then refreshed.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Public Class ToolStripLabelCarSystemFlagInfo
    Inherits ToolMenuLabelBase

    Public Sub New()
        Me.ForeColor = Color.Blue
        ' Runs the language step once at construction so the label has its text before any later
        ' language change.
        Me.PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' Left empty because the label holds no checked or enabled state to refresh.
    ''' </summary>
    Public Overrides Sub SetState()
    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        ' The English text is set first so it stays when no language is supplied. It is also
        ' handed to Language.Get together with the Translate key.
        Me.Text = "Show info"
        If e.Language IsNot Nothing Then
            Me.Text = Me.Language.Get(Translate.Car_Show_Info, Me.Text)
        End If
    End Sub
End Class

' conteneur
Partial Public Class ToolMenuItemCarSystemFlagInfo
    Inherits ToolMenuItemCarSystemFlagInfo_core

    ''' <summary>
    ''' Fields for the five choices, filled by ctrMenuItems and placed in the drop-down by
    ''' addMenuItems.
    ''' </summary>
    Friend WithEvents _menuItemNone As ToolStripMenuItem
    Friend WithEvents _menuItemAll As ToolStripMenuItem
    Friend WithEvents _menuItemImage As ToolStripMenuItem
    Friend WithEvents _menuItemText As ToolStripMenuItem
    Friend WithEvents _menuItemEllipse As ToolStripMenuItem

    ''' <summary>
    ''' The three overloads build the same five choices and differ only in the argument passed on,
    ''' so every choice works against the same viewer as the container.
    ''' </summary>
    Public Sub ctrMenuItems()
        Me._menuItemNone = New ToolMenuItemCarSystemFlagInfo_None
        Me._menuItemAll = New ToolMenuItemCarSystemFlagInfo_All
        Me._menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image
        Me._menuItemText = New ToolMenuItemCarSystemFlagInfo_Text
        Me._menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse
    End Sub

    Public Sub ctrMenuItems(ByVal explorer As IPointStreamViewerExplorer)
        Me._menuItemNone = New ToolMenuItemCarSystemFlagInfo_None(explorer)
        Me._menuItemAll = New ToolMenuItemCarSystemFlagInfo_All(explorer)
        Me._menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image(explorer)
        Me._menuItemText = New ToolMenuItemCarSystemFlagInfo_Text(explorer)
        Me._menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse(explorer)
    End Sub

    Public Sub ctrMenuItems(ByVal viewer As IPointStreamViewerOffline)
        Me._menuItemNone = New ToolMenuItemCarSystemFlagInfo_None(viewer)
        Me._menuItemAll = New ToolMenuItemCarSystemFlagInfo_All(viewer)
        Me._menuItemImage = New ToolMenuItemCarSystemFlagInfo_Image(viewer)
        Me._menuItemText = New ToolMenuItemCarSystemFlagInfo_Text(viewer)
        Me._menuItemEllipse = New ToolMenuItemCarSystemFlagInfo_Ellipse(viewer)
    End Sub

    ''' <summary>
    ''' Requires ctrMenuItems to have run first, since it adds the fields. The fixed order is None,
    ''' All, a separator, then Image, Text and Ellipse.
    ''' </summary>
    Private Sub addMenuItems()
        Me.DropDownItems.Add(Me._menuItemNone)
        Me.DropDownItems.Add(Me._menuItemAll)
        Me.DropDownItems.Add(New ToolStripSeparator)
        Me.DropDownItems.Add(Me._menuItemImage)
        Me.DropDownItems.Add(Me._menuItemText)
        Me.DropDownItems.Add(Me._menuItemEllipse)
    End Sub

    ''' <summary>
    ''' Each constructor runs the same order of steps: base setup, build choices, add them, then
    ''' subscribe to DropDownOpening so check marks are refreshed each time the menu opens.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ctrMenuItems()
        addMenuItems()
        AddHandler Me.DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
        ctrMenuItems(explorer)
        addMenuItems()
        AddHandler Me.DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
        ctrMenuItems(viewer)
        addMenuItems()
        AddHandler Me.DropDownOpening, AddressOf ToolMenuItemCarSystemFlagInfo_DropDownOpening
    End Sub

    ''' <summary>
    ''' When the menu opens, each choice updates its check mark from the viewer's current flag
    ''' display.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFlagInfo_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The TypeOf test skips children without IToolStateFunction, such as the separator, which
        ' would otherwise fail the DirectCast.
        For Each item As ToolStripItem In DropDownItems
            If TypeOf item Is IToolStateFunction Then DirectCast(item, IToolStateFunction).SetState()
        Next
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.info_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Show blank info"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.Car_Show_Info
        End Get
    End Property

    ''' <summary>
    ''' Undefined marks the container as a holder of choices rather than a flag choice of its own.
    ''' </summary>
    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.Undefined
        End Get
    End Property

    ''' <summary>
    ''' Overridden as empty, so activating the container itself leaves FlagVisible unchanged.
    ''' </summary>
    Public Overrides Sub FunctionMethod()

    End Sub
End Class

''' <summary>
''' Shared logic for every flag choice. A subclass supplies only ItemText, ItemTranslate and
''' FlagParam, and the base derives checked state, enabled state and the click action from
''' FlagParam.
''' </summary>
Public MustInherit Class ToolMenuItemCarSystemFlagInfo_core
    Inherits ToolMenuItemCarSystemcore

    Public MustOverride Overrides ReadOnly Property ItemText() As String

    Public MustOverride Overrides ReadOnly Property ItemTranslate() As Enums.Translate

    Public MustOverride ReadOnly Property FlagParam() As Enums.OsiFlagParam

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        ' Hands the explorer or viewer to the base with Nothing as the second argument.
        MyBase.New(explorer, Nothing)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer, Nothing)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            ' Supported is True exactly when a viewer is attached.
            Return If(Me.Viewer Is Nothing = True, False, True)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Enabled as soon as any channel has at least one flag, returning on the first match.
            ' With no channels, or no channel holding flags, the result is False.
            For Each channel As IOsiChannel In Viewer.OsiChannels
                If channel.Flags.Count > 0 Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' None is checked only when the mask equals None exactly. Any other choice is checked
            ' when every bit of its FlagParam is set in the mask, so with a mask of Image Or Text
            ' the Image choice is checked and Ellipse is not.
            Select Case FlagParam
                Case Enums.OsiFlagParam.None
                    Return Me.Viewer.FlagVisible = Enums.OsiFlagParam.None
                Case Else
                    Return (Me.Viewer.FlagVisible And FlagParam) = FlagParam
            End Select
        End Get
    End Property

    ''' <summary>
    ''' None and All overwrite the mask outright. Other choices use Xor, which flips only their own
    ''' bits and leaves the rest as they were, so picking Text twice brings back the mask it started
    ''' from.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        Select Case FlagParam
            Case Enums.OsiFlagParam.None
                Me.Viewer.FlagVisible = Enums.OsiFlagParam.None
            Case Enums.OsiFlagParam.All
                Me.Viewer.FlagVisible = Enums.OsiFlagParam.All
            Case Else
                Me.Viewer.FlagVisible = Me.Viewer.FlagVisible Xor FlagParam
        End Select
        ' Redraws so the new mask is shown at once.
        Me.Viewer.Refresh()
    End Sub

End Class

''' <summary>
''' Choice that clears the mask. Through FunctionChecked it is checked only while nothing is shown.
''' </summary>
Public Class ToolMenuItemCarSystemFlagInfo_None
    Inherits ToolMenuItemCarSystemFlagInfo_core

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    ''' <summary>
    ''' Fixed English caption; ItemTranslate returns Translate.None for this choice.
    ''' </summary>
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "None"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.None
        End Get
    End Property

    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.None
        End Get
    End Property

End Class

''' <summary>
''' Choice that sets the whole mask to All. It is checked only while every bit of All is present.
''' </summary>
Public Class ToolMenuItemCarSystemFlagInfo_All
    Inherits ToolMenuItemCarSystemFlagInfo_core

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "All"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.None
        End Get
    End Property

    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.All
        End Get
    End Property

End Class

''' <summary>
''' Choice that toggles the Text bits of the mask.
''' </summary>
Public Class ToolMenuItemCarSystemFlagInfo_Text
    Inherits ToolMenuItemCarSystemFlagInfo_core

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Text"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.None
        End Get
    End Property

    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.Text
        End Get
    End Property

End Class

''' <summary>
''' Choice that toggles the Image bits of the mask.
''' </summary>
Public Class ToolMenuItemCarSystemFlagInfo_Image
    Inherits ToolMenuItemCarSystemFlagInfo_core

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Image"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.None
        End Get
    End Property

    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.Image
        End Get
    End Property

End Class

''' <summary>
''' Choice that toggles the Ellipse bits of the mask. It is listed last in the drop-down by
''' addMenuItems.
''' </summary>
Public Class ToolMenuItemCarSystemFlagInfo_Ellipse
    Inherits ToolMenuItemCarSystemFlagInfo_core

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Ellipse"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.None
        End Get
    End Property

    ''' <summary>
    ''' The value this choice Xors into FlagVisible and tests in FunctionChecked.
    ''' </summary>
    Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
        Get
            Return Enums.OsiFlagParam.Ellipse
        End Get
    End Property

End Class
