' Menu item that installs one driver package through the manager's DPInst wrapper and then shows
' the wrapper's message for the result. It is enabled only when every .inf file the package lists
' exists on disk and DPInst supports the InstallDriver_callingProcessesAA mode.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures

Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__setup__install
    Inherits ToolMenuItemDeviceManagercore

    Private _driverPackage As INTERFACEs.IDriverPackage

    Sub New(driverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage.DeviceManager)
        Image = Common.DeviceManager.Images.DeviceManger.Image_setup_16
        _driverPackage = driverPackage
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _driverPackage = Nothing
    End Sub

    ''' <summary>
    ''' Here the text and tooltip are set first, and the base handler runs afterwards.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        Dim defaultText As String = "Install this driver package"
        Dim defaultToolTipText As String = "Installs this driver package"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_install, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_install_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)

        MyBase.OnLanguageChanged(e)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If _driverPackage Is Nothing Then
                Return False

            Else
                ' Any missing .inf file disables the item. A package with no driver files passes
                ' this loop, and the DPInst checks alone decide.
                For Each [file] In _driverPackage.DriverFiles
                    If IO.File.Exists([file].infFilefullname) = False Then Return False
                Next
                If DeviceManager Is Nothing Then
                    Return False

                ElseIf DeviceManager.DPInst Is Nothing Then
                    Return False

                ElseIf DeviceManager.DPInst.IsSupported(Enums.ExeWrapperOperationMode.InstallDriver_callingProcessesAA) = False Then
                    Return False
                Else

                    Return True

                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' DPInstInstallDriverPackage runs first, then TryShowMessage receives the package and the
    ''' install result; True is returned whatever the outcome.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        DeviceManager.DPInst.TryShowMessage(_driverPackage, _driverPackage.DPInstInstallDriverPackage())
        Return True
    End Function
End Class
End Namespace
