' Menu item that deletes one setup driver package after a Yes/No confirmation. It is enabled only
' for a package whose SetupPackageFolder path contains the user driver folder string from
' Strings.DeviceManger, compared case-insensitively, so packages elsewhere cannot be deleted from
' this menu. The package reference is dropped on Dispose.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__setup__DeleteDriverPackage
    Inherits ToolMenuItemDeviceManagercore

    Private _driverPackage As INTERFACEs.IDriverPackage

    Sub New(driverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage.DeviceManager)
        Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
        _driverPackage = driverPackage
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _driverPackage = Nothing
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Delete this driver package"
        Dim defaultToolTipText As String = "Deletes this driver package"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_delete, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_delete_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False

            ElseIf DeviceManager.DriverPackages__setup Is Nothing Then
                Return False

            ElseIf _driverPackage Is Nothing Then
                Return False

            ElseIf _driverPackage.SetupPackageFolder IsNot Nothing _
                AndAlso _driverPackage.SetupPackageFolder.ToUpper.Contains(Common.DeviceManager.Strings.DeviceManger.String_usbDrivers_user.ToUpper) Then

                ' Both sides are upper-cased, so the string matches in any letter case. A Nothing
                ' SetupPackageFolder falls through to the False branch.
                Return True
            Else

                Return False

            End If
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        Dim msg = "{0} will be deleted"
        Dim cnt = "Continue"
        If DeviceManager IsNot Nothing Then
            If DeviceManager.Language IsNot Nothing Then
                msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Delete, msg)
                cnt = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, cnt)
            End If
        End If
        ' The inserted name already ends with two line breaks, so the space after the placeholder
        ' is removed: "{0} will be deleted" becomes the quoted name, a blank line, then "will be
        ' deleted".
        msg = msg.Replace("{0} ", "{0}")
        msg = System.String.Format(msg, """" & _driverPackage.ToString & """" & vbNewLine & vbNewLine)
        cnt &= "?"
        ' AndAlso short-circuits, so DeleteDriverPackage runs only after a Yes. Any other answer
        ' gives False; after a Yes, the result is whatever the delete returns.
        Return DeviceManager.ShowMessage($"{msg}{vbNewLine}{vbNewLine}{cnt}", MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes AndAlso DeviceManager.DriverPackages__setup.DeleteDriverPackage(_driverPackage)
    End Function
End Class
End Namespace
