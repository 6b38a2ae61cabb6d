' Defines a driver package type that adds nothing of its own to FtdiDriverPackage. Each of its
' four constructors forwards its arguments unchanged to the matching base constructor, so all
' behaviour comes from the base class.
Namespace Classes
Public Class BelrilorDriverPackage
    Inherits FtdiDriverPackage

    ''' <summary>
    ''' The default constructor passes the fixed name "Belrilor" to the base.
    ''' </summary>
    Public Sub New()
        MyBase.New("Belrilor")
    End Sub

    ''' <summary>
    ''' Wraps an existing DriverPackage by handing it straight to the base constructor.
    ''' </summary>
    Public Sub New(ByVal driverPackage As DALDATOR.Core.Classes.DriverPackage)
        MyBase.New(driverPackage)
    End Sub

    Public Sub New( _
    ByVal driverPackage As INTERFACEs.IDriverPackage, _
    ByVal templateDriverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage, templateDriverPackage)
    End Sub

    Public Sub New( _
    ByVal deviceManager As INTERFACEs.IDeviceManager, _
    ByVal driverFileArray() As DALDATOR.Core.INTERFACEs.IDriverFile, _
    ByVal disposeDriverFilesOnDispose As Boolean)
        MyBase.New(deviceManager, driverFileArray, disposeDriverFilesOnDispose)
    End Sub

End Class
End Namespace
