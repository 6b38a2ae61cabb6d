' Declares what one USB device offers. It has devcon actions on the device: disable, enable,
' remove, restart, and several ways to update its driver from a package, a folder, a file list or
' a dialog. It also has lookups of its hardware IDs and registry entries, and read-only state such
' as whether it is present, installed and activated, which driver it uses and which packages
' support it. The devcon argument line for a command comes from the device itself through the
' default Item.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports System.Drawing

Namespace INTERFACEs
    Public Interface IUSB : Inherits IT

#Region "DEVCON COMMANDS"

        Function DevconDisable() As DALDATOR.Core.Structures.ExeResponse
        Function DevconEnable() As DALDATOR.Core.Structures.ExeResponse
        Function DevconRemove() As DALDATOR.Core.Structures.ExeResponse

#Region "Update"
        Function DevconReUpdateByBestDriverPackage() As DALDATOR.Core.Structures.ExeResponse
#Region "DevconRemoveWithDriverPackage"
        Function DevconRemoveWithDriverPackage() As DALDATOR.Core.Structures.ExeResponse
#End Region

        Function DevconUpdateByOpenFileDialog() As DALDATOR.Core.Structures.ExeResponse

        Function DevconUndoUpdate() As DALDATOR.Core.Structures.ExeResponse

        Function DevconUpdateByFolderBrowserDialog() As DALDATOR.Core.Structures.ExeResponse
        ''' <summary>
        ''' DevconUpdate is overloaded for a package folder or an array of inf file paths; passing a
        ''' String() selects the second form.
        ''' </summary>
        Overloads Function DevconUpdate(ByVal driverPackageFolder As String) As DALDATOR.Core.Structures.ExeResponse

        Overloads Function DevconUpdateByDriverFileArray(ByVal driverFileArray() As IDriverFile) As DALDATOR.Core.Structures.ExeResponse
        Overloads Function DevconUpdate(ByVal infFileArray() As String) As DALDATOR.Core.Structures.ExeResponse
        Overloads Function DevconUpdateByBestDriverPackage() As DALDATOR.Core.Structures.ExeResponse
        Function DevconUpdateByDriverPackage(ByVal driverPackage As IDriverPackage) As DALDATOR.Core.Structures.ExeResponse

#End Region

        Function DevconRestart() As DALDATOR.Core.Structures.ExeResponse

        ''' <summary>
        ''' Returns the devcon response and hands the hardware-ID text back through the ByRef
        ''' outHwids, so the caller must pass a variable rather than a value.
        ''' </summary>
        Function DevconHwids(ByVal sPART As String, ByRef outHwids As String) As DALDATOR.Core.Structures.ExeResponse

        ReadOnly Property SNo As String
        Function createRegistries(ByVal hkey_usb As String, ByVal hkeyExists As Boolean) As UsbRegistries

#End Region


        ReadOnly Property PartInstalled(ByVal part As String) As Boolean

        ReadOnly Property Presented As Boolean
        ReadOnly Property Installed As Boolean
        ReadOnly Property Activated As Boolean
        ReadOnly Property InstalledDriverRegistryArray As DriverRegistry()
        ReadOnly Property InstalledDriverFileArray As DriverFile()
        ReadOnly Property InstalledDriverPackage As IDriverPackage
        ReadOnly Property BestSupportedDriverPackage As IDriverPackage
        ReadOnly Property SupportedDriverPackages As List(Of IDriverPackage)
        ReadOnly Property hwPovider As String
        ReadOnly Property VID As String
        ReadOnly Property PID As String
        ReadOnly Property DeviceDesc As String
        ReadOnly Property DevconErrorCode As Integer
        ReadOnly Property TestProgram As IUsbTestProgram
        ReadOnly Property TestProgramShown As Boolean
        ReadOnly Property Registries As UsbRegistries
        ReadOnly Property Exists As Boolean
        ReadOnly Property PartArray As String()
        ReadOnly Property PortName As String
        ReadOnly Property PartPath(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandArray() As String) As String
        ''' <summary>
        ''' When a single string is passed, Visual Basic picks this overload over the ParamArray
        ''' one, because a match without ParamArray expansion wins.
        ''' </summary>
        ReadOnly Property PartPath(ByVal devconCommand As ExeDevconCommand, ByVal part As String) As String

        ''' <summary>
        ''' The devcon argument line for this device; the wrapper reads it as usb(command, params). It
        ''' overloads IT's default Item, so usb(owner) still reads the infos for that owner.
        ''' </summary>
        Default Overloads ReadOnly Property Item(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam() As String) As String

    End Interface
End Namespace
