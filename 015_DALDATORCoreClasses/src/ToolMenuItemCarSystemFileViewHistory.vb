' Menu item that reloads the history shown by the explorer or the viewer, bound to F5. Its caption
' switches between view and refresh wording depending on the viewer's open mode. FunctionEnabled
' reads that open mode into a field, and SetState then uses that field. As a result, the caption
' only follows the mode after the enabled state has been queried. The language handler fills both
' caption texts and then calls SetState.
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserInterface

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemCarSystemFilecore"/> for view history </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileViewHistory
    Inherits ToolMenuItemCarSystemFilecore

    Private _msgViewHistory As String
    Private _msgRefreshHistory As String
    ''' <summary>
    ''' Open mode last read by FunctionEnabled. Until that property runs, it holds the enum's
    ''' default value.
    ''' </summary>
    Private _openMode As Enums.OsiOpenMode


    Public Sub New()
        MyBase.New()

        ' Runs after the base constructor has finished, so the caption texts are set on a fully
        ' built item.
        Me.PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="explorer">The explorer.</param>
    Public Sub New(fileManager As INTERFACEs.IFileManager, explorer As INTERFACEs.IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)

        Me.PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' .net-Namespace --> DALDATOR.Core.Classes
    ''' <para>Constructor</para>
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    ''' <param name="viewer">The viewer.</param>
    Public Sub New(fileManager As INTERFACEs.IFileManager, viewer As INTERFACEs.IPointStreamViewerOffline)
        MyBase.New(fileManager, viewer)

        Me.PerformLanguageChanged()
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property ItemImage As Drawing.Bitmap
        Get
            Return My.Resources.History_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys As Windows.Forms.Keys
        Get
            Return Keys.F5
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText As String
        Get
            ' The caption is set by SetState from the language texts, not from this property.
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate As Enums.Translate
        Get
            Return Enums.Translate._undefined
        End Get
    End Property

#End Region

#Region "Property changed"

    Protected Overrides Sub SetState()
        MyBase.SetState()

        Select Case Me._openMode
            ' The BingDBView and BinFileView modes get the refresh wording, and every other mode
            ' gets the view wording. Text is only assigned when it differs from the current
            ' caption.
            Case Enums.OsiOpenMode.BingDBView, Enums.OsiOpenMode.BinFileView
                If Me.Text <> Me._msgRefreshHistory Then
                    Me.Text = Me._msgRefreshHistory
                End If
            Case Else
                If Me.Text <> Me._msgViewHistory Then
                    Me.Text = Me._msgViewHistory
                End If
        End Select

    End Sub

    Private Sub ToolMenuItemCarSystemFileViewHistory__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        Me._msgViewHistory = "View history"
        Me._msgRefreshHistory = "Refresh history"

        If Not (e.Language Is Nothing) Then
            Me._msgViewHistory = e.Language.Get(Enums.Translate._View_history, Me._msgViewHistory)
            Me._msgRefreshHistory = e.Language.Get(Enums.Translate._Refresh_history, Me._msgRefreshHistory)
        End If

        ' The new texts only reach the caption through SetState.
        Me.SetState()
    End Sub

#End Region

#Region "State"

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            Me._openMode = Me.Viewer.OpenMode
            Select Case Me._openMode
                Case Enums.OsiOpenMode.None
                    Return False
                Case Enums.OsiOpenMode.BingDBView, Enums.OsiOpenMode.BinFileView
                    ' In these two modes the item stays enabled even when the base check fails,
                    ' unless a load or save is running. For example, an open view whose load
                    ' failed is still enabled, while one that is saving is not.
                    If MyBase.FunctionEnabled = False Then
                        If Me.Viewer.IsLoading Then Return False
                        If Me.Viewer.IsSaving Then Return False
                    End If
                Case Else
            End Select

            Return True
        End Get
    End Property

#End Region

#Region "Method"

    Public Overrides Sub FunctionMethod()
        ' The explorer, when present, takes precedence over the viewer. SetState afterwards
        ' refreshes the caption.
        If Not (Me.Explorer Is Nothing) Then
            Me.Explorer.ReLoadHistory()
        Else
            Me.Viewer.RefreshHistory()
        End If

        Me.SetState()
    End Sub

#End Region

End Class
