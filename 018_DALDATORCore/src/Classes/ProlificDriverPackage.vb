' Describes the Prolific driver package, and each constructor only forwards to DriverPackage. The
' parameterless one passes the vendor name, the code 067B (also the VID in the Prolific registry
' paths) and 1.
Imports DALDATOR.Core.Common.DriverFiles
Imports DALDATOR.Core.Common.Folders
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class ProlificDriverPackage
    Inherits DriverPackage


#Region " Constuctors "

    Public Sub New()
        MyBase.New("Prolific", "067B", 1)
    End Sub
    Public Sub New(ByVal driverPackage As DriverPackage)
        ' DirectCast makes overload resolution pick the base constructor taking IDriverPackage.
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
