' Provides the Exit menu command for an ExplorerEx, bound to Alt+F4 and never shown checked.
' FunctionMethod first asks the file manager to close the current file. It closes the hosting form
' only when that request returns Ok, so any other result leaves the window open. The command is
' enabled only while the ExplorerEx is visible.
Imports System.Windows.Forms

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Public Class ToolMenuItemExplorerExExit
    Inherits ToolMenuItemCarSystemcore

    Private _ExplorerEx As ExplorerEx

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
        ' DirectCast throws if FileManager does not implement IFileManager. There is no Case Else,
        ' so every result other than Ok ends the command with no action.
        Select Case DirectCast(ExplorerEx.FileManager, IFileManager).CloseFile(Nothing, True)
            Case FileRequestResult.Ok
                ' Close is called only when the top-level control is a Form that has not yet been
                ' disposed.
                If TypeOf ExplorerEx.TopLevelControl Is Form Then
                    If Not DirectCast(ExplorerEx.TopLevelControl, Form).IsDisposed Then
                        DirectCast(ExplorerEx.TopLevelControl, Form).Close()
                    End If
                End If
        End Select
    End Sub

    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            If ExplorerEx Is Nothing Then
                Return False
            End If
            If Explorer Is Nothing Then
                Return False
            End If
            ' This checks the top level of the inherited Explorer, cast to Control, while
            ' FunctionMethod closes the top level of ExplorerEx. The cast throws if Explorer is
            ' not a Control.
            If DirectCast(Explorer, Control).TopLevelControl Is Nothing Then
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
            Return Keys.Alt Or Keys.F4
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Exit"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return Translate.GlobalExit
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ExplorerEx() As ExplorerEx
        Get
            Return _ExplorerEx
        End Get
    End Property

End Class
