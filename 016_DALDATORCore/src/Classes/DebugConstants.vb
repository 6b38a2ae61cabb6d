' Adds shared switches to Debug as public fields that callers may change at runtime. DebugIdle and
' TopMost combine the debug-mode check with 0 = 1, which is False, so both start False in every
' mode.
Namespace Classes

    Partial Public Class Debug


#Region "_CONSTs"

        Public Shared Enabled_BaseClass_DisplayBaseTYPE As Boolean = False

        Public Shared DebugIdle As Boolean = Basics.IsDebugModeRunning AndAlso 0 = 1
        Public Shared TopMost As Boolean = Basics.IsDebugModeRunning AndAlso 0 = 1

        Public Shared Enabled_BaseClass As Boolean = False
        Public Shared Enabled_BaseSettings As Boolean = True
        Public Shared Enabled_BaseUI As Boolean = False
        Public Shared Enabled_BaseUI_GuiUpdateTimer As Boolean = False
        Public Shared Enabled_DigitalDisplay As Boolean = False
        Public Shared Enabled_TestApp As Boolean = True
        Public Shared Enabled_Threading As Boolean = False

#End Region

    End Class

End Namespace
