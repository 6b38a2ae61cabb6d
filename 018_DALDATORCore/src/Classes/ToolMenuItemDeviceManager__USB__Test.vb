' Provides the USB device menu item that opens the device's test program. It is enabled only when
' a USB object and its TestProgram are present, and a click calls ShowDialog on that program.
Option Strict On

Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__USB__Test
        Inherits ToolMenuItemDeviceManager__USB__core

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb)
        Me.Image = Common.DeviceManager.Images.DeviceManger.Image_phone_16
    End Sub


#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' Default values
        Dim txt As String = "Test"
        Dim toolTipText As String = "Starts a test program to check the USB device (connectivity and parameterization)"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_Test, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_Test_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            ' Both checks guard FunctionMethod, which dereferences USB.TestProgram without
            ' checking it again.
            If Me.USB Is Nothing Then Return False
            If Me.USB.TestProgram Is Nothing Then Return False
            Return True
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        Me.USB.TestProgram.ShowDialog()
        ' False is returned once ShowDialog returns, whatever the test showed.
        Return False
    End Function

End Class


End Namespace
