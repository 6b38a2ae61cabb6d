' Read-only description of a parameter: its owning device, whether it is available, its name, its
' group and its TargetFunc.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs

Namespace INTERFACEs
    Public Interface IPARAMProperty

        ReadOnly Property DeviceImpl() As IDevice

        ReadOnly Property Available() As Boolean
        ReadOnly Property ParamName() As ParamName
        ReadOnly Property ParamGroup() As ParamGroup

        ReadOnly Property TargetFunc() As TargetFunc

    End Interface
End Namespace
