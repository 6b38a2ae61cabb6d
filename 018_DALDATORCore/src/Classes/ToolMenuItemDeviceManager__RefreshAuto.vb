' Provides a checkable menu item that switches automatic refresh on and off. Its checked state
' mirrors DeviceManager.Monitored, and it is enabled whenever a device manager exists. Each click
' flips Monitored.
Option Strict On

Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__RefreshAuto
        Inherits ToolMenuItemDeviceManagercore

    Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = Nothing
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' Default values
        Dim txt As String = "Refresh auto."
        Dim toolTipText As String = "Refreshs device manager, when the status of USB devices or driver packages (setup/installed) changed"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_RefreshAuto, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_RefreshAuto_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Monitored is read on every access, so this value follows changes made elsewhere as well as
    ''' through this item.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False
            End If
            Return DeviceManager.Monitored
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' This toggles rather than sets: a Monitored value of True becomes False and the other way
        ' round. False is returned afterwards.
        DeviceManager.Monitored = Not DeviceManager.Monitored
        Return False
    End Function

End Class
End Namespace
