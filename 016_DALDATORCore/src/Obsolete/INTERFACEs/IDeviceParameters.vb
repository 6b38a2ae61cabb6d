' Parameter array with a LoadParameters call, plus typed Pyrom emissivity, unit and temperature
' objects.
Namespace Obsolete.INTERFACEs
    Public Interface IDeviceParameters
        ReadOnly Property Parameters() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM()
        Sub LoadParameters()

        ReadOnly Property Emissivity() As DALDATOR.Core.Obsolete.Classes.Pyrom.Emissivity
        ReadOnly Property Unit() As DALDATOR.Core.Obsolete.Classes.Pyrom.Unit
        ReadOnly Property Temperature() As DALDATOR.Core.Obsolete.Classes.Pyrom.Temperature
    End Interface
End Namespace
