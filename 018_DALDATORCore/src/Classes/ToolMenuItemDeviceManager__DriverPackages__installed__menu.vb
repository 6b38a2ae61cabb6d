Namespace Classes
''' <summary>
''' Top-level "Drivers" menu whose dropdown holds install, uninstall-all and refresh, in that order.
''' </summary>
Public Class ToolMenuItemDeviceManager__DriverPackages__installed__menu
    Inherits ToolMenuItemDeviceManagercore

    Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)

        ' --------------------------------------------------------------------------------
        ' Install new driver package
        ' --------------------------------------------------------------------------------
        Me.DropDownItems.Add(New ToolMenuItemDeviceManager__DriverPackages__setup__install(deviceManager))

        ' --------------------------------------------------------------------------------
        ' Uninstall all driver
        ' --------------------------------------------------------------------------------
        Me.DropDownItems.Add(New ToolMenuItemDeviceManager__DriverPackages__installed__Remove(deviceManager))

        ' Seperator
        Me.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
        ' --------------------------------------------------------------------------------
        ' Refresh
        ' --------------------------------------------------------------------------------
        Me.DropDownItems.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager))
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim txt As String = "Drivers"
        Dim toolTipText As String = String.Empty

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.Drivers, txt)
            toolTipText = toolTipText
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    ''' <summary>
    ''' Always enabled, regardless of the state of the device manager.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Must be set, cause the USBBus device can not be removed automatically by the system
            ' user should be able to remove USBBus driver packages which are pinsant
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Only opens the dropdown. False means no refresh is requested.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        ' if true -> refresh will be performed
        Return False
    End Function

End Class
End Namespace
