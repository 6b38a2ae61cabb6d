Namespace INTERFACEs

    ''' <summary>
    ''' A notify that carries its TNotify value, its language and its own find-solution action.
    ''' </summary>
    Public Interface ITNotifyData : Inherits IUserNotify, INotifyFindSolution, ILanguageProperty
        ReadOnly Property Notify() As Core.Enums.TNotify
    End Interface

    Public Interface INotifyFindSolution
        Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
    End Interface

    ''' <summary>
    ''' An item that stands for a whole collection in the notify lists.
    ''' </summary>
    Public Interface ITCollectionNoitification : Inherits IT
        ReadOnly Property Collection As ITCollection
    End Interface

    Public Interface IDriverPackageCollectionNotification : Inherits IDriverPackage, ITCollectionNoitification
        ReadOnly Property DriverPackages As IDriverPackageCollection
    End Interface

    Public Interface IDriverPackageCollectionNotification__setup : Inherits IDriverPackageCollectionNotification
        ReadOnly Property DriverPackages__setup As IDriverPackageCollection__setup
    End Interface

    Public Interface IDriverPackageCollectionNotification__installed : Inherits IDriverPackageCollectionNotification
        ReadOnly Property DriverPackages__installed As IDriverPackageCollection__installed
    End Interface

    Public Interface IDriverbase : Inherits IT
        ReadOnly Property Provider As String
        ReadOnly Property DriverDate As Date
        ReadOnly Property DriverVersion As Version
        ReadOnly Property infFilename As String
        ReadOnly Property infFilefullname As String
        ReadOnly Property infFileVersion As Version
        ReadOnly Property infFileLastWriteDate As DateTime
    End Interface

    ''' <summary>
    ''' A driver as the registry records it for an installed USB device.
    ''' </summary>
    Public Interface IDriverRegistry : Inherits IDriverbase
        ReadOnly Property RegUsbDriverInfo() As Classes.UsbRegistryDriverInfo
    End Interface

    Public Interface IExeDPInstWrapper : Inherits IExeWrapper
    End Interface

    Public Interface IClientBase : Inherits IDisposable
        ReadOnly Property IsDisposed() As Boolean
    End Interface

    Public Interface ITCacheCollection(Of T) : Inherits IList(Of T), IClientBase
    End Interface

End Namespace

Namespace INTERFACEs

    ''' <summary>
    ''' DPInst commands as the driver package menus ask for them (the bits of ExeDPInstCommand).
    ''' </summary>
    Public Enum TCommand
        Remove = 2
        Add = 4
    End Enum

End Namespace
