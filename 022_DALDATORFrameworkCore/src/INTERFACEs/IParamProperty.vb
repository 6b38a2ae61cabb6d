' Exposes read-only parameter state: the attached device, availability, and the parameter's name,
' group and target function enums.
Namespace INTERFACEs
Public Interface IPARAMProperty

  ReadOnly Property DeviceImpl() As IDevice
  ReadOnly Property Available() As Boolean
  ReadOnly Property ParamName() As Core.Enums.ParamName
  ReadOnly Property ParamGroup() As Core.Enums.ParamGroup
  ReadOnly Property TargetFunc() As Core.Enums.TargetFunc
End Interface
End Namespace
