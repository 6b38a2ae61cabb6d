Namespace Interop.Windows

    ''' <summary>
    ''' The devcon commands the USB menus ask IsSupported for; the values are the bits of
    ''' ExeDevconCommand.
    ''' </summary>
    Public NotInheritable Class Devcon
        Public Enum ExeCommandType
            Remove = Enums.ExeDevconCommand.Remove
            Disable = Enums.ExeDevconCommand.Disable
            Enable = Enums.ExeDevconCommand.Enable
            Rescan = Enums.ExeDevconCommand.Rescan
            Restart = Enums.ExeDevconCommand.Restart
            UpdateDrv = Enums.ExeDevconCommand.Update
        End Enum
    End Class

End Namespace

Namespace Global.DPInst

    ''' <summary>
    ''' The DPInst command the USB menus ask IsSupported for: selecting the device's package for
    ''' removal (the bit of ExeDPInstCommand.Remove).
    ''' </summary>
    Public Enum ExeCommandType
        [Select] = DALDATOR.Core.Enums.ExeDPInstCommand.Remove
    End Enum

    Public Interface IDPInst
        ''' <summary>
        ''' Installing the setup driver packages (the bit of ExeDPInstCommand.Install).
        ''' </summary>
        Enum DPInstInstallMode
            DPINST_INSTALLMODE_SELECT_DRIVERPACKAGES__SETUP = DALDATOR.Core.Enums.ExeDPInstCommand.Install
        End Enum
    End Interface

End Namespace

Namespace INTERFACEs

    Public Interface IDevcon
        ''' <summary>
        ''' Updating the USB devices with their best driver packages (the bit of
        ''' ExeDevconCommand.Update).
        ''' </summary>
        Enum DevconInstallMode
            DEVCON_INSTALLMODE_UPDATE_BESTMATCH_FROM_DRIVERPACKAGES_NOT__LOADED__AND__SETUP_AND__INF = Enums.ExeDevconCommand.Update
        End Enum
    End Interface

End Namespace
