' Builds the top-level Manager menu: the solution item, the driver installer item, the Advanced
' submenu, a separator and Close. The item only opens its dropdown, so it is always enabled, and
' FunctionMethod runs nothing and returns False.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__menu
    Inherits ToolMenuItemDeviceManagercore
    
    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)

        DropDownItems.Add(New ToolMenuItemDeviceManager__FindSolution(deviceManager))
        ' The installer and Advanced items have their icons removed; the solution and Close items
        ' keep theirs.
        DropDownItems.Add(New ToolMenuItemDeviceManager__drvInstaller(deviceManager) With {.Image = Nothing})
        DropDownItems.Add(New ToolMenuItemDeviceManager__Advanced(deviceManager) With {.Image = Nothing})

        DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

        DropDownItems.Add(New ToolMenuItemDeviceManager__Exit(deviceManager))
    End Sub

    ''' <summary>
    ''' The text and tooltip are set before the base handler runs.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        Dim defaultText As String = "Manager"
        Dim defaultToolTipText As String = "Device manager commands"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_Manager, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_Manager_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
        MyBase.OnLanguageChanged(e)
    End Sub

    ''' <summary>
    ''' Enabled is set from FunctionEnabled alone, bypassing the base update, so the menu stays
    ''' enabled.
    ''' </summary>
    Protected Overrides Sub SetState()
        Enabled = FunctionEnabled
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        Return False
    End Function
End Class
End Namespace
