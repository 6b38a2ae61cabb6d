' Driver package that passes each constructor to DriverPackage, presetting provider "FTDI" when
' none is given and the fixed values "0403" and 2.
Namespace Classes
Public Class FtdiDriverPackage : Inherits DriverPackage

    Public Sub New(ByVal newProvider As String)
        MyBase.New(newProvider, "0403", 2)
    End Sub
    Public Sub New()
        MyBase.new("FTDI", "0403", 2)
    End Sub
    ''' <summary>
    ''' The cast makes the base constructor that takes IDriverPackage handle the copy.
    ''' </summary>
    Public Sub New(ByVal driverPackage As DriverPackage)
        MyBase.New(CType(driverPackage, INTERFACEs.IDriverPackage))
    End Sub
    Public Sub New(ByVal driverPackage As INTERFACEs.IDriverPackage, ByVal templateDriverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage, templateDriverPackage)
    End Sub
    Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal driverFileArray() As INTERFACEs.IDriverFile, ByVal disposeDriverFilesOnDispose As Boolean)
        MyBase.New(deviceManager, driverFileArray, disposeDriverFilesOnDispose)
    End Sub
End Class
End Namespace
