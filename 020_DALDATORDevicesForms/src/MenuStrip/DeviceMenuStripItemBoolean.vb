' Base for checkable menu items backed by a single Boolean: the check mark shows BooleanValue and
' each click inverts it, so subclasses only map BooleanValue to a setting.
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.MenuStrip
<ToolboxItem(False)>
Public MustInherit Class DeviceMenuStripItemBoolean(Of T_ToolSettings)
    Inherits DeviceToolStripMenuItemSettingType(Of T_ToolSettings)

    Sub New(ByVal Parent As Control)
        MyBase.New(Parent)
    End Sub
    Public MustOverride Property BooleanValue As Boolean

    Public Overrides Sub RunFunction()
        BooleanValue = Not BooleanValue
    End Sub

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return BooleanValue
        End Get
    End Property
End Class
End Namespace
