' Menu item that opens the file explorer on one driver package's folder. FunctionEnabled is True
' when either Folder or SetupPackageFolder exists as a directory. FunctionMethod opens the first
' one that exists, trying Folder before SetupPackageFolder.
Imports System.IO
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__setup__ShowInExplorer
    Inherits ToolMenuItemDeviceManagercore

    Private _driverPackage As INTERFACEs.IDriverPackage

    Sub New(driverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage.DeviceManager)
        Image = Common.DeviceManager.Images.DeviceManger.Image_open_16
        _driverPackage = driverPackage
    End Sub

    ''' <summary>
    ''' The package reference is released after base disposal, so FunctionEnabled reports False from
    ''' then on.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _driverPackage = Nothing
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Show this driver package in explorer"
        Dim defaultToolTipText As String = "Shows this driver package in explorer"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_ShowInExplorer, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_ShowInExplorer_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get

            ' Directory.Exists returns False for Nothing or empty paths, so a package with neither
            ' folder set disables the item without an exception.
            If _driverPackage Is Nothing Then
                Return False

            ElseIf Directory.Exists(_driverPackage.Folder) OrElse Directory.Exists(_driverPackage.SetupPackageFolder) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' If both folders are gone between enabling and clicking, neither branch runs and True is
    ''' still returned.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        If Directory.Exists(_driverPackage.Folder) Then
            DirectoryEx.StartExplorerByDir(_driverPackage.Folder)
        ElseIf Directory.Exists(_driverPackage.SetupPackageFolder) Then
            DirectoryEx.StartExplorerByDir(_driverPackage.SetupPackageFolder)
        End If
        Return True
    End Function
End Class
End Namespace
