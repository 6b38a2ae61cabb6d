' Declares the contracts for collections of driver packages and for the single driver files inside
' them. The general package collection adds a package count, an installed flag and the driver
' files of installed packages. One specialisation removes installed packages through DPInst. The
' other installs setup packages, adds new ones chosen in a folder dialog and deletes them.
Namespace INTERFACEs
    Public Interface IDriverPackageCollection : Inherits IList(Of IDriverPackage), ITCollection(Of IDriverPackage)

        ''' <summary>
        ''' Count is redeclared because it reaches this interface twice, through IList(Of
        ''' IDriverPackage) and through the non-generic IList under ITCollection; without it, a call
        ''' to Count on this interface would be ambiguous.
        ''' </summary>
        Overloads ReadOnly Property Count As Integer
        Overloads ReadOnly Property Installed As Boolean

        ReadOnly Property InstDriversFiles As List(Of IDriverFile)

    End Interface

    Public Interface IDriverPackageCollection__installed : Inherits IDriverPackageCollection

        Overloads Function DPInstRemoveDriverPackages() As DALDATOR.Core.Structures.ExeResponse

    End Interface

    ' DRV__SETUP
    Public Interface IDriverPackageCollection__setup : Inherits IDriverPackageCollection

        Overloads Function DPInstInstallDriverPackages() As DALDATOR.Core.Structures.ExeResponse
        Overloads Function DPInstInstallDriverPackages(ByVal overrideExisting As Boolean) As DALDATOR.Core.Structures.ExeResponse
        Function DPInstInstallDriverPackageByFolderBrowserDialog() As DALDATOR.Core.Structures.ExeResponse

        Function AddNewDriverPackageByFolderBrowserDialog() As Boolean
        Function DeleteDriverPackage(ByVal driverPackage As IDriverPackage) As Boolean
    End Interface


    Public Interface IDriverFile : Inherits IDriverbase


        Function DPInstRemoveDriverFile() As DALDATOR.Core.Structures.ExeResponse

        ReadOnly Property ClassGUID() As String
        ReadOnly Property ClassNode() As String
        ReadOnly Property VID() As String
        ReadOnly Property SopportedDevices() As List(Of String)
        ReadOnly Property SopportedDevicesPIDs() As List(Of String)
        ReadOnly Property PIDs() As List(Of String)
        ''' <summary>
        ''' Gives the DPInst argument text for a command; the ParamArray takes any extra parameters
        ''' and may be left empty.
        ''' </summary>
        ReadOnly Property Argument(ByVal command As Enums.ExeDPInstCommand, ByVal ParamArray commandParam() As String) As String
        ReadOnly Property IsOemAndCanBeFoundInSetupDrivers() As Boolean
        ReadOnly Property Installed() As Boolean
        ReadOnly Property DriverDateText() As String
        ReadOnly Property DriverVersionText() As String
        ReadOnly Property Exists() As Boolean
        ReadOnly Property IsSetupFile() As Boolean
        ReadOnly Property IsOemFile() As Boolean
        ReadOnly Property InstalledUsbDevicesByThisDriverFile() As List(Of IUSB)

    End Interface
End Namespace
