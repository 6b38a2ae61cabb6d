' Describes a vendor's driver package, and each constructor only forwards to DriverPackage. The
' parameterless one passes a fixed vendor name, the code 199E (also the VID in the M00 and M01
' registry paths) and 1.
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Namespace Classes
Public Class TisDriverPackage
    Inherits DriverPackage

#Region " Constuctors "

    Public Sub New()
        MyBase.New("The Imaging Source Europe GmbH", "199E", 1)
    End Sub
    Public Sub New(ByVal driverPackage As DriverPackage)
        MyBase.New(DirectCast(driverPackage, IDriverPackage))
    End Sub
    Public Sub New(ByVal driverPackage As IDriverPackage, ByVal templateDriverPackage As IDriverPackage)
        MyBase.New(driverPackage, templateDriverPackage)
    End Sub
    Public Sub New(ByVal deviceManager As IDeviceManager, ByVal driverFileArray As IDriverFile(), ByVal disposeDriverFilesOnDispose As Boolean)
        MyBase.New(deviceManager, driverFileArray, disposeDriverFilesOnDispose)
    End Sub

#End Region

End Class
End Namespace
