' Defines the notices shown for a driver package that is already installed. Each class derives
' from the matching general DriverPackage notice, and its constructor fixes the owner to DRV__inst
' and sets its own TNotify id. NotifyEnabled only passes through to the base, so the base decides
' when each notice fires. FindSolution differs by class: the not-found notice only sets a flag on
' the event args, while the other two pass the sender's package to DPInst with its removal action
' and mark the message handled. Each class rebuilds its Message text in OnLanguageChanged.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager.Notify.DriverPackage

Namespace Common.DeviceManager.Notify.DriverPackage__installed

    Public Module DriverPackage__installed

        ''' <summary>
        ''' Installed (OEM) variant: the base skips the setup-file check, so this fires only when
        ''' the package is empty.
        ''' </summary>
        Class DriverPackageNotFound : Inherits DriverPackage.DriverPackageNotFound

            Sub New()
                ' The base receives the Error type, the DRV__inst owner and the installed-specific
                ' not-found id; the empty array and the flags are passed unchanged.
                MyBase.New(False, True, TNotifyType.Error, TNotifyOwner.DRV__inst, TNotify.Installed_DriverPackageNotFound, {}, True)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' Delegates only, so this override leaves the base's firing rule exactly as it is.
                Return MyBase.NotifyEnabled(sender)
            End Function
            ''' <summary>
            ''' Only requests a device manager refresh; MessageHandled is left unset.
            ''' </summary>
            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                ' Only e is changed here, and no device manager call is made, so the refresh
                ' happens only if the code that raised FindSolution reads this flag.
                e.RefreshDeviceManagerRequired = True
            End Sub

            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            ''' <summary>
            ''' Message returns this field as it stands, so it holds whatever OnLanguageChanged last
            ''' assigned.
            ''' </summary>
            Protected _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                ' The base runs first, and then this class assigns its own text, so this text wins
                ' over anything the base sets.
                MyBase.OnLanguageChanged(e)
                _message = "Installed driver package not found"
                ' The English text is also passed to Get, presumably as the fallback, and it stays
                ' in use when no Language is set.
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_InstalledDrvNotFound, _message)
            End Sub
        End Class

        ''' <summary>
        ''' Fires on a provider, version or date mismatch of an installed package that exists and
        ''' has all its files. The solution offers removal through DPInst rather than deletion.
        ''' </summary>
        Class DriverPackageUsingDifferentInfFiles : Inherits DriverPackage.DriverPackageUsingDifferentInfFiles
            Sub New()
                ' Unlike its siblings, this class reuses the general DriverPackage id rather than
                ' an Installed_ one.
                MyBase.New(False, True, TNotifyType.Error, TNotifyOwner.DRV__inst, TNotify.DriverPackage_DriverPackageUsingDifferentInfFiles, {}, True)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                Return MyBase.NotifyEnabled(sender)
            End Function
            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                ' These guards exit without touching e, so a null or non-package sender leaves
                ' MessageHandled as it was.
                If sender Is Nothing Then Exit Sub
                If TypeOf sender Is IDriverPackage = False Then Exit Sub

                ' The TypeOf check above ensures that this conversion from Object succeeds.
                Dim drv As IDriverPackage = sender
                ' The package, together with its DPInstRemoveDriverPackage value, is handed to its
                ' own manager's DPInst, which decides whether a message is shown.
                drv.DeviceManager.DPInst.TryShowMessage(drv, drv.DPInstRemoveDriverPackage)
                ' This is set after the call whatever TryShowMessage returned, so the notice
                ' counts as handled even if nothing was shown.
                e.MessageHandled = True
            End Sub

            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            Protected _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Different *.INF files are in use with the driver package"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_DiffDriversInUse, _message)
            End Sub
        End Class

        ''' <summary>
        ''' Fires when an installed package's file count differs from the expected count or a listed
        ''' file no longer exists. Removal through DPInst is offered.
        ''' </summary>
        Class DriverPackageInfFilePartNotInstalled : Inherits DriverPackage.DriverPackageMissingInfFilePart
            Sub New()
                MyBase.New(False, True, TNotifyType.Error, TNotifyOwner.DRV__inst, TNotify.Installed_DriverPackageInfFilePartNotInstalled, {}, True)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                Return MyBase.NotifyEnabled(sender)
            End Function
            ''' <summary>
            ''' This follows the same guards and DPInst removal path as the different-INF notice
            ''' above.
            ''' </summary>
            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If sender Is Nothing Then Exit Sub
                If TypeOf sender Is IDriverPackage = False Then Exit Sub

                Dim drv As IDriverPackage = sender
                drv.DeviceManager.DPInst.TryShowMessage(drv, drv.DPInstRemoveDriverPackage)
                e.MessageHandled = True
            End Sub

            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            Protected _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                ' This is the English default, replaced below when a Language is set.
                _message = "*.INF driver is uninstalled, deleted, moved or not properly installed"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_InfFilePartNotInstalled, _message)
            End Sub
        End Class

    End Module

End Namespace
