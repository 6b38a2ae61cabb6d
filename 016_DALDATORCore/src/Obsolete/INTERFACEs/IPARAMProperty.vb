' Read-only side of a parameter. ParamName and ParamGroup have setters on IPARAM, TargetFunc has
' none there.
Namespace Obsolete.INTERFACEs
    Public Interface IPARAMProperty
        ReadOnly Property DeviceImpl() As DALDATOR.Core.Obsolete.INTERFACEs.IDevice
        ReadOnly Property Available() As Boolean

        ReadOnly Property ParamName() As DALDATOR.Core.Obsolete.Enums.ParamName
        ReadOnly Property ParamGroup() As DALDATOR.Core.Obsolete.Enums.ParamGroup
        ReadOnly Property TargetFunc() As DALDATOR.Core.Obsolete.Enums.TargetFunc
    End Interface
End Namespace
