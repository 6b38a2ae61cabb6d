' Context menu that holds only a refresh item, bound to the given device manager through the
' shared base.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Class ToolContextMenuDeviceManager__Fazit
    Inherits ToolContextDeviceManager__core
    Sub New(deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Items.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager))
    End Sub
End Class
End Namespace
