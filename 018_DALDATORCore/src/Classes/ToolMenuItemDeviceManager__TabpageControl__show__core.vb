' Base for show-only items. Unlike the toggle base, its FunctionMethod can only add a pane's flag
' to ShownWindows, and FunctionChecked is always False.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManager__TabpageControl__show__core
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    ''' <summary>
    ''' The base runs first and puts the raw ItemText into both Text and tooltip. This method then
    ''' replaces only Text with the translation keyed on ItemText itself.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)
        If e.Language Is Nothing Then
            Me.Text = ItemText
        Else
            Me.Text = e.Language.Get(ItemText, ItemText)
        End If
    End Sub
    Protected Overrides Sub SetState()
        MyBase.SetState()
    End Sub
    ''' <summary>
    ''' Stores the chosen window on the tab control before the base click handling runs
    ''' FunctionMethod.
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        TabPageControl._userWantedWindow = ItemWindow()
        MyBase.Clicked(sender, e)
    End Sub
    Public Overrides Function FunctionMethod() As Boolean
        TabPageControl.ShownWindows = TabPageControl.ShownWindows Or ItemWindow()
        Return True
    End Function
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
