Namespace Enums

    ''' <summary>
    ''' Operations asked of either wrapper through IsSupported: the values are the bits of the
    ''' matching devcon and DPInst commands (both remove with 2; DPInst installs with 4).
    ''' </summary>
    Public Enum ExeWrapperOperationMode
        UninstallAll = 2
        InstallDriver_callingProcessesAA = 4
    End Enum

End Namespace
