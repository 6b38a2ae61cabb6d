Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Override class <see cref="ToolMenuItemLastUsedFiles"/> for recent used files </para>
''' </summary>
''' <remarks></remarks>
''' <seelso cref="System.Windows.Forms.ToolStripMenuItem" />
''' <seelso cref="ILanguageProperty"/>
Public Class ToolMenuItemCarSystemFileLastUsedFiles
    Inherits ToolMenuItemLastUsedFiles


    Public Sub New()
        ' The typed Nothing selects the IFileManager overload of the base constructor.
        MyBase.New(CType(Nothing, IFileManager))

        Me.createInstance()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ToolMenuItemCarSystemFileLastUsedFiles" /> class.
    ''' </summary>
    ''' <param name="fileManager">The file manager.</param>
    Public Sub New(fileManager As IFileManager)
        MyBase.New(fileManager)

        Me.createInstance()
    End Sub

    Private Sub createInstance()
        ' English caption that stays until the first language change replaces it.
        Me.Text = "Recent used files"
    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim RecentText As String = "Recent used files"

        ' Without a language, the English default is kept.
        If Not (e.Language Is Nothing) Then
            RecentText = Me.Language.Get(Enums.Translate._Recent_used_files, RecentText)
        End If

        Me.Text = RecentText
    End Sub

    ''' <summary>
    ''' Only forwards to the base handler.
    ''' </summary>
    Protected Overrides Sub Clicked(sender As Object, e As System.EventArgs)
        MyBase.Clicked(sender, e)
    End Sub

End Class
