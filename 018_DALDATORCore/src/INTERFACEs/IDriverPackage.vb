' Declares what a driver package offers: the files it contains, its provider, version, date and
' folders, install and removal through DPInst, and its relation to the USB devices it is installed
' on and to equivalent packages. It also inherits IComparable, so a list of packages can be sorted
' with List.Sort.
Imports DALDATOR.Core.Classes

Namespace INTERFACEs
    Public Interface IDriverPackage : Inherits IT, IComparable

#Region "DataGridView Support"
#End Region

        Function PIDsupported(ByVal pID As String) As Boolean

#Region "Support Exewrapper"

        Function DPInstInstallDriverPackage() As DALDATOR.Core.Structures.ExeResponse
        Function DPInstRemoveDriverPackage() As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "DriverPackage Properties"


        ReadOnly Property DriverVersion As Version

        ReadOnly Property DriverFiles As List(Of IDriverFile)
        ReadOnly Property Installed As Boolean
        ReadOnly Property Provider As String
        ReadOnly Property Folder As String
        ReadOnly Property SetupPackageFolder As String
        ReadOnly Property SetupPackageFullFilename As String
        ReadOnly Property DriverDate As Date
        ReadOnly Property VID As String
        ReadOnly Property IsSetupPackage As Boolean
        ReadOnly Property InstalledUsbDevicesByThisDriverPackage As List(Of IUSB)
        ReadOnly Property IsOemAndCanBeFoundInSetupDrivers As Boolean
        ReadOnly Property EquivalentDriverPackages As List(Of IDriverPackage)
        ReadOnly Property IsOemPackage As Boolean
        ReadOnly Property ProviderOrVersionOrDateMismatched As Boolean
        ReadOnly Property ExpectedDriverFileCount As Integer
        ReadOnly Property DriverDateText As String
        ReadOnly Property DriverVersionText As String
        ReadOnly Property Argument(ByVal command As Enums.ExeDPInstCommand, ByVal ParamArray commandParam() As String) As String

#End Region

#Region "Comparesupport and Sort"


#End Region

    End Interface
End Namespace
