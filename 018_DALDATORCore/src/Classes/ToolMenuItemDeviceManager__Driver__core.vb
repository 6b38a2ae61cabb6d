' Abstract base for menu items tied to one driver package. It stores the package, exposes it
' read-only, clears it on Dispose and returns True from FunctionAsync for every derived item.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManager__Driver__core
    Inherits ToolMenuItemDeviceManagercore

    Protected _driverPackage As INTERFACEs.IDriverPackage

    Sub New(driverFile As INTERFACEs.IDriverPackage)
        ' The null-conditional call passes Nothing to the base for a Nothing package instead of
        ' throwing.
        MyBase.New(driverFile?.DeviceManager)

        _driverPackage = driverFile
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        _driverPackage = Nothing
    End Sub

    Public ReadOnly Property DriverPackage As INTERFACEs.IDriverPackage
        Get
            Return _driverPackage
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionAsync As Boolean
        Get
            Return True
        End Get
    End Property
End Class
End Namespace
