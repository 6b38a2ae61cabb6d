' Defines the notices raised for the collection of setup driver packages that ship with the
' application. Both classes build directly on Classes.TNotifyData with owner DRVs__setup.
' NotifyEnabled returns False for any sender that does not implement the expected collection
' interface, and otherwise decides from package and device counts. ReadyToInstall's solution
' installs through the setup collection, and the class reports that this solution uses the core
' installation. NoneFound offers no solution and puts a line break into its message when it is
' read.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Namespace Common.DeviceManager.Notify.DriverPackages__setup

    Public Module DriverPackages__setup

        ''' <summary>
        ''' Collection-level notice for a first-time install: setup packages exist while no USB
        ''' devices and no installed packages are known. Either one being present suppresses it.
        ''' </summary>
        Class DriverPackages_ReadyToInstall : Inherits Classes.TNotifyData
            Sub New()
                ' This notice is an Info, unlike NoneFound's Error, and its last constructor
                ' argument is True where NoneFound passes False.
                MyBase.New(TNotifyType.Info, TNotifyOwner.DRVs__setup, TNotify.USBs_DriverPackages_ReadyToInstall, {}, True)
            End Sub
            Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' TypeOf on Nothing yields False, so a null sender also disables the notice.
                If TypeOf sender Is IDriverPackageCollectionNotification = False Then Return False
                ' Without setup packages there is nothing to install.
                If DirectCast(sender, IDriverPackageCollectionNotification).DeviceManager.DriverPackages__setup.Count = 0 Then Return False
                ' For example, 3 setup packages, 0 USBs and 0 installed gives True, while 3 setup
                ' packages, 0 USBs and 1 installed gives False.
                If DirectCast(sender, IDriverPackageCollectionNotification).DeviceManager.USBs.Count = 0 Then
                    If DirectCast(sender, IDriverPackageCollectionNotification).DeviceManager.DriverPackages__installed.Count = 0 Then
                        Return True
                    End If
                End If
                Return False
            End Function
            Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)
                ' A sender of any other type leaves e untouched.
                If TypeOf sender Is IDriverPackageCollectionNotification = False Then Exit Sub
                ' Installs every setup package in one call; MessageHandled is not set here.
                DirectCast(sender, IDriverPackageCollectionNotification).DeviceManager.DriverPackages__setup.DPInstInstallDriverPackages()
            End Sub
            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            ''' <summary>
            ''' Dim here declares a Private field, so derived classes cannot set it, unlike the
            ''' Protected fields of the installed notices.
            ''' </summary>
            Dim _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                _message = "Ready to install"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_Ready2install, _message)
            End Sub
            ''' <summary>
            ''' This is a constant True, which marks this notice's solution as one that depends on
            ''' the core installation.
            ''' </summary>
            Overrides ReadOnly Property FindSolutionUses__coreInstallation As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class

        Class DriverPackages_NoneFound : Inherits Classes.TNotifyData
            Sub New()
                ' The last argument is False here, where ReadyToInstall passes True.
                MyBase.New(TNotifyType.Error, TNotifyOwner.DRVs__setup, TNotify.Setup_DriverPackages_NoneFound, {}, False)
            End Sub
            ''' <summary>
            ''' Counts the sender's own DriverPackages, so only senders implementing the __setup
            ''' interface can trigger it.
            ''' </summary>
            Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' The check uses the __setup interface, so a sender that implements only the
                ' general collection interface returns False.
                If TypeOf sender Is IDriverPackageCollectionNotification__setup = False Then Return False
                ' For example, an empty DriverPackages collection gives True, while one or more
                ' packages give False.
                If DirectCast(sender, IDriverPackageCollectionNotification__setup).DriverPackages.Count = 0 Then Return True
                Return False
            End Function
            ''' <summary>
            ''' The body is empty, so no fix is attempted and e is left unchanged.
            ''' </summary>
            Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)
            End Sub
            Overrides ReadOnly Property Message As String
                Get
                    ' {0} puts the fix on its own line.
                    Return String.Format(_message, vbCrLf)
                End Get
            End Property
            Dim _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' A translation should keep {0} for the line break, and any literal braces must be
                ' doubled, because Message passes this text to String.Format.
                _message = "No setup driver package(s) Is/are found In application folder. {0}To fix this problem reinstall the application"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_NoneDrvFound, _message)
            End Sub
        End Class

    End Module

End Namespace
