' Menu item for the recently used files list, built on ToolMenuItemLastUsedFiles with an optional
' file manager. It sets the English caption at construction and replaces it with the translated
' caption whenever the base raises _LanguageChanged.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemFileLastUsedFiles
        Inherits ToolMenuItemLastUsedFiles

#Region "Constructor"
        Public Sub New()
            ' Passes Nothing as the file manager, so an item built this way starts without one.
            MyBase.New(Nothing)
            createInstance()
        End Sub

        Public Sub New(ByVal fileManager As IFileManager)

            MyBase.New(fileManager)
            createInstance()
        End Sub

#End Region

#Region "Private Method"
        ''' <summary>
        ''' Create instance for all constructors
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
        Private Sub createInstance()
            Me.Text = "Recent used files"

        End Sub
#End Region

#Region "Delegates"
        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
            Dim text As String = "Recent used files"

            ' With no language in the event, the English caption is kept. Otherwise the lookup
            ' receives the English caption as its fallback argument.
            If e.Language IsNot Nothing Then
                text = Me.Language.Get(Enums.Translate.ToolMenuItemRecentUsedFiles, text)
            End If
            Me.Text = text
        End Sub
#End Region

#Region "Overrided"
        Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
            MyBase.Clicked(sender, e)
        End Sub
#End Region
    End Class
End Namespace
