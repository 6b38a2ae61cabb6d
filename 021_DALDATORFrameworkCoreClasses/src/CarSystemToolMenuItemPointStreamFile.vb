' Defines menu items for the car-system file menu on top of an abstract base that hands the file
' manager and either an explorer or an offline viewer to ToolMenuItemCarSystemcore. The base
' Supported and FunctionEnabled gate each item on both collaborators being present, and on the
' viewer being idle with a successful load. The history item reads the viewer's open mode inside
' FunctionEnabled, caches it, and SetState uses that cache to pick the "view" or "refresh"
' caption. When run, it reloads history through the explorer if there is one, and otherwise
' through the viewer. The demo-open item is always enabled and asks the file manager to open a
' demo file.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums


Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemFileViewHistory
    Inherits ToolMenuItemCarSystemFilecore


    ''' <summary>
    ''' These captions are filled by the language handler below, with English defaults whenever no
    ''' translation is found.
    ''' </summary>
    Protected _msgViewHistory As String
    Protected _msgRefreshHistory As String
    ''' <summary>
    ''' Written only by FunctionEnabled and read by SetState, so the caption follows the open mode
    ''' seen at the last FunctionEnabled query.
    ''' </summary>
    Protected _openMode As OsiOpenMode

    Sub New()
        ' Each constructor calls this last, after any base constructor has stored its
        ' collaborators.
        PerformLanguageChanged()
    End Sub

    Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
        PerformLanguageChanged()
    End Sub

    Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)
        PerformLanguageChanged()
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.History_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.F5
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            ' This is empty because the visible caption is set by SetState from the localized
            ' messages.
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return CType(-1, Enums.Translate)
        End Get
    End Property

    Protected Overrides Sub SetState()
        MyBase.SetState()
        ' Pointstream and Strip get the refresh caption, and every other mode, None included, gets
        ' the view caption. The equality checks skip the Text assignment when the caption has not
        ' changed.
        Select Case _openMode
            Case OsiOpenMode.Pointstream,
                 OsiOpenMode.Strip
                If Not Me.Text = _msgRefreshHistory Then
                    Me.Text = _msgRefreshHistory
                End If
            Case Else
                If Not Me.Text = _msgViewHistory Then
                    Me.Text = _msgViewHistory
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The English defaults are reset on every language change, so a language without these entries
    ''' falls back to them; each Get receives the default as its fallback. SetState then pushes the
    ''' chosen caption into Text.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileViewHistory__LanguageChanged(sender As Object, e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        _msgViewHistory = "View history" ' #Language  "_msg0"
        _msgRefreshHistory = "Refresh history" ' #Language  "_msg5"
        If Not e.Language Is Nothing Then
            _msgViewHistory = e.Language.Get(Translate.menuHistory, _msgViewHistory)
            _msgRefreshHistory = e.Language.Get(Translate.menuRefreshHistory, _msgRefreshHistory)
        End If
        SetState()
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Besides answering, this getter stores the mode for SetState.
            _openMode = Viewer.OpenMode
            Select Case _openMode
                Case OsiOpenMode.Pointstream,
                     OsiOpenMode.Strip
                    ' Worked cases: in Pointstream with the base enabled, the result is True. With
                    ' the base disabled while loading or saving, it is False. With the base
                    ' disabled only because the load failed, it is still True. None gives False,
                    ' and any other mode gives True without consulting the base.
                    If Not MyBase.FunctionEnabled Then

                        If Viewer.IsLoading OrElse _
                           Viewer.IsSaving Then
                            Return False
                        End If
                    End If
                Case OsiOpenMode.None
                    Return False
            End Select
            Return True
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' The explorer takes precedence when present. SetState afterwards re-applies the caption
        ' from the cached mode.
        If Explorer IsNot Nothing Then
            Explorer.ReLoadHistory()
        Else
            Viewer.RefreshHistory()
        End If
        SetState()
    End Sub

End Class
Public Class ToolMenuItemCarSystemFileDemoOpen
    Inherits ToolMenuItemCarSystemFilecore

    Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)
        SetState()
    End Sub

    Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
        SetState()
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Open_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            ' Adding distinct Keys flags gives the same value as Or-ing them, here Ctrl+Shift+O.
            Return Keys.Control + Keys.Shift + Keys.O
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Open (Demo)"   ' #Language  "msg0"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return CType(-1, Enums.Translate)
        End Get
    End Property

    Public Overrides ReadOnly Property Supported() As Boolean
        Get

            ' The file manager must implement IPointStreamViewerFileManager. After that, a present
            ' explorer decides the answer; otherwise the viewer must implement
            ' IPointStreamViewerDemo, and having neither gives False.
            If Not TypeOf FileManager Is IPointStreamViewerFileManager Then
                Return False

            ElseIf Not Explorer Is Nothing Then

                If TypeOf Explorer Is IPointStreamViewerExplorer Then
                    Return True
                Else
                    Return False
                End If

            ElseIf Not Viewer Is Nothing Then

                If TypeOf Viewer Is IPointStreamViewerDemo Then

                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overrides Sub FunctionMethod()
        ' The dialog title is set before the demo file is opened. The DirectCast matches the
        ' interface check in Supported.
        FileManager.FileManagerData.SetOpenDialogTitle(Me.Text)
        DirectCast(FileManager, IPointStreamViewerFileManager).OpenDemoFile()
    End Sub

End Class
Public MustInherit Class ToolMenuItemCarSystemFilecore
    Inherits ToolMenuItemCarSystemcore

    Public Overrides MustOverride ReadOnly Property ItemImage() As System.Drawing.Bitmap
    Public Overrides MustOverride ReadOnly Property ItemShortCutKeys() As Keys
    Public Overrides MustOverride ReadOnly Property ItemText() As String
    Public Overrides MustOverride ReadOnly Property ItemTranslate() As Enums.Translate


    Sub New()

    End Sub

    Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        ' The base constructor takes its arguments in the opposite order, with the explorer or
        ' viewer first.
        MyBase.New(explorer, fileManager)

    End Sub

    Sub New(fileManager As IFileManager, viewer As IPointStreamViewerOffline)
        MyBase.New(viewer, fileManager)
    End Sub

    Public Overrides ReadOnly Property Supported() As Boolean
        Get

            ' Both FileManager and Viewer must be present; if either is Nothing, the item is
            ' unsupported.
            If FileManager Is Nothing Then
                Return False

            ElseIf Viewer Is Nothing Then

                Return False
            Else

                Return True
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get

            ' Loading or saving disables the item. Otherwise it is enabled only when the last load
            ' succeeded.
            If Viewer.IsLoading Then
                Return False
            ElseIf Viewer.IsSaving Then
                Return False

            Else

                Return Viewer.IsLoadSuccess
            End If
        End Get
    End Property


End Class

End Namespace
