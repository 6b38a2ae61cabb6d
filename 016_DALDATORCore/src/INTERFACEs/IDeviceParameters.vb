' Parameter side of a device: LoadParameters, the full IPARAM array, and typed Pyrom objects for
' emissivity, unit and temperature.
Imports DALDATOR.Core.Classes.Pyrom
Imports DALDATOR.Core.INTERFACEs

Namespace INTERFACEs
    Public Interface IDeviceParameters

        Sub LoadParameters()

        ReadOnly Property Parameters() As IPARAM()

        ReadOnly Property Emissivity() As Emissivity
        ReadOnly Property Unit() As Unit
        ReadOnly Property Temperature() As Temperature
    End Interface
End Namespace
