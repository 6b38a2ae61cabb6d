' Concrete notices for setup driver packages, built on the generic chain from the DriverPackage
' module. Three classes bind that chain to setup packages with fixed type, owner and notify codes
' and localized texts. The others extend DriverPackageUsingDifferentInfFiles through
' DriverPackageNotInstalled, then EquivalentDriverPackageInUse, then two ReadyToInstall variants.
' Each NotifyEnabled calls its base first, so the result depends on every level below it.
' _bGenericNotifyEnabled carries state between levels within one call. Message reads fields that
' only OnLanguageChanged fills. FindSolution hands work either to the device manager's DPInst
' helper or to package deletion.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager.Notify.DriverPackage
Imports System.IO

Namespace Common.DeviceManager.Notify.DriverPackage__setup

    Public Module DriverPackage__setup

        ''' <summary>
        ''' Abstract level that reports a setup package as not installed, but only when none of the
        ''' inherited not-found, missing-part or mismatch conditions held.
        ''' </summary>
        MustInherit Class DriverPackageNotInstalled : Inherits DriverPackageUsingDifferentInfFiles

            Sub New()
                MyBase.New()

                ' Overwrites the fields set by the base constructor. _notify is -1 here, and each
                ' derived class replaces it with its own code.
                _type = TNotifyType.Info
                _owner = TNotifyOwner.DRV__setup
                _notify = -1
                _canFindSolution = False
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean

                MyBase.NotifyEnabled(sender)

                If _bGenericNotifyEnabled Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    If drv.Installed = False Then
                        Return True
                    End If
                    Return False
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function

            ''' <summary>
            ''' Passes the package and its DPInstInstallDriverPackage value to the device manager's
            ''' DPInst helper, then marks the event handled. Classes below that do not override this
            ''' method inherit it, including ReadyToInstall__coreInstall.
            ''' </summary>
            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)

                If sender Is Nothing Then Exit Sub
                If TypeOf sender Is IDriverPackage = False Then Exit Sub

                Dim drv As IDriverPackage = sender
                drv.DeviceManager.DPInst.TryShowMessage(drv, drv.DPInstInstallDriverPackage)
                e.MessageHandled = True

            End Sub
            Overrides ReadOnly Property Message As String
                Get
                    Return "Ready to install"
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Reports a package as ready for core installation when no error-level condition held, it
        ''' is not installed, and no equivalent package is in use. Trace: for an uninstalled package
        ''' with no equivalent in use, EquivalentDriverPackageInUse returns False after its Finally
        ''' clears the flag, so the flag test passes and Installed = False yields True.
        ''' </summary>
        Class ReadyToInstall__coreInstall : Inherits EquivalentDriverPackageInUse
            Sub New()
                MyBase.New()

                _type = TNotifyType.Info
                _owner = TNotifyOwner.DRV__setup
                _notify = TNotify.Setup_DriverPackage_ReadyToInstall
                _canFindSolution = True
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean

                ' Inverts the base result: when an equivalent package is in use, this notice stays
                ' silent.
                If MyBase.NotifyEnabled(sender) Then
                    Return False
                End If

                ' True here only when an error level claimed the package, because that path exits
                ' before any Finally clears the flag.
                If _bGenericNotifyEnabled Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    If drv.Installed = False Then
                        Return True
                    End If
                    Return False
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function

            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            Protected _message As String
            ''' <summary>
            ''' Sets the English default, then replaces it with the translation for the key, using
            ''' the default as the fallback.
            ''' </summary>
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Setup driver package ready to core installation"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_Ready2CoreInst, _message)
            End Sub

            ''' <summary>
            ''' Tells callers that this notice's solution is core installation. The actual action
            ''' comes from the inherited FindSolution.
            ''' </summary>
            Overrides ReadOnly Property FindSolutionUses__coreInstallation As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reports an uninstalled, error-free package whose equivalent package is installed and
        ''' actively used by USB devices. It also records each such device for the message.
        ''' </summary>
        Class EquivalentDriverPackageInUse : Inherits DriverPackageNotInstalled

            Sub New()
                MyBase.New()

                _type = TNotifyType.Info
                _owner = TNotifyOwner.DRV__setup
                _notify = TNotify.Setup_EquivalentDriverPackageInUse
                _canFindSolution = False
            End Sub

            ''' <summary>
            ''' Until NotifyEnabled first runs, _s holds this placeholder, and Message shows it if
            ''' read earlier.
            ''' </summary>
            Dim _s As String = "<NotifyEnabled(Object) required>"
            Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' Unlike the error levels, this level needs the base to return True, meaning the
                ' package is not installed and no error level held.
                If MyBase.NotifyEnabled(sender) = False Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    Dim b As Boolean = False
                    ' _s restarts on each evaluation. In VB, &= treats Nothing as an empty string,
                    ' so the first append works.
                    _s = Nothing
                    ' An equivalent package counts only if it is installed and at least one of its
                    ' installed USB devices refers to that same package object as its installed
                    ' driver package.
                    For Each i As IDriverPackage In drv.EquivalentDriverPackages
                        If i.Installed Then
                            For Each u As IUsb In i.InstalledUsbDevicesByThisDriverPackage
                                If u.Installed Then
                                    If i Is u.InstalledDriverPackage Then
                                        b = True
                                        ' Each match appends a new line made of the device text,
                                        ' the marker xxx=, and the package text. Message later
                                        ' replaces the marker.
                                        _s &= vbCrLf & String.Format("{0}, xxx={1}", DirectCast(u, Object).ToString, DirectCast(u.InstalledDriverPackage, Object).ToString)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    Return b
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function
            Overrides ReadOnly Property Message As String
                Get
                    ' Example: for device text D1 and package text P1, _s is a line break followed
                    ' by "D1, xxx=P1", so Message yields the heading, a colon, then "D1, driver
                    ' package=P1" on the next line.
                    Return String.Format("{0}: {1}", _message, _s.Replace("xxx", _message_drv))
                End Get
            End Property
            Protected _message As String
            Protected _message_drv As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Equivalent installed driver package is in use with USB device(s)"
                _message_drv = "Driver package"
                If Language IsNot Nothing Then
                    _message = Language.[Get](TranslateDeviceManager.notify_EquivalentDrvFound, _message)
                    _message_drv = Language.[Get](TranslateDeviceManager.DriverPackage, _message_drv)
                End If
                ' Lowercased after translation so the word reads naturally inside each device
                ' line.
                _message_drv = _message_drv.ToLower
            End Sub

        End Class

        ''' <summary>
        ''' Reports readiness for a single installation when the package is not installed, an
        ''' equivalent package is in use, and a USB device listed for this package is not installed.
        ''' </summary>
        Class ReadyToInstall__singleInstall : Inherits EquivalentDriverPackageInUse
            Sub New()
                MyBase.New()

                _type = TNotifyType.Info
                _owner = TNotifyOwner.DRV__setup
                _notify = TNotify.Setup_DriverPackage_ReadyToInstall
                _canFindSolution = False
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                If MyBase.NotifyEnabled(sender) = False Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    ' An empty device list yields False, even when an equivalent package is in
                    ' use.
                    For Each u As IUsb In drv.InstalledUsbDevicesByThisDriverPackage
                        If u.Installed = False Then
                            Return True
                        End If
                    Next

                    Return False
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function
            Overrides ReadOnly Property Message As String
                Get
                    Return _message
                End Get
            End Property
            Protected _message As String
            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Setup driver package ready to single installation"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_Ready2SingleInst, _message)
            End Sub
        End Class

        ''' <summary>
        ''' Binds the generic not-found check to setup packages: setup True, OEM False, error type,
        ''' no influenced nodes, no solution offered.
        ''' </summary>
        Class DriverPackageNotFound : Inherits DriverPackage.DriverPackageNotFound

            Sub New()
                MyBase.New(True, False, TNotifyType.Error, TNotifyOwner.DRV__setup, TNotify.Setup_DriverPackage_PackageMissing, {}, False)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                Return MyBase.NotifyEnabled(sender)
            End Function

            ''' <summary>
            ''' Empty override: it takes no action and leaves MessageHandled unchanged.
            ''' </summary>
            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
            End Sub

            Overrides ReadOnly Property Message As String
                Get
                    ' The {0} placeholder becomes a line break, so the restart advice appears on
                    ' its own line.
                    Return String.Format(_message, vbCrLf)
                End Get
            End Property

            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Setup driver package not found. {0}To fix this Problem restart the application"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_DriverPackageNotFound, _message)
            End Sub
        End Class

        ''' <summary>
        ''' Binds the generic missing-driver-file check to setup packages, with deletion offered as
        ''' the solution.
        ''' </summary>
        Class DriverPackageMissingInfFilePart : Inherits DriverPackage.DriverPackageMissingInfFilePart

            Sub New()
                MyBase.New(True, False, TNotifyType.Error, TNotifyOwner.DRV__setup, TNotify.Setup_DriverPackageMissingInfFilePart, {}, False)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                Return MyBase.NotifyEnabled(sender)
            End Function

            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If sender Is Nothing Then Exit Sub
                If TypeOf sender Is IDriverPackage = False Then Exit Sub
                Dim drv As IDriverPackage = sender
                ' findSolution__showMessage returns None in this class, so deletion happens only
                ' in a subclass that overrides it to return Yes. The event is marked handled
                ' either way.
                If findSolution__showMessage(drv) = DialogResult.Yes Then
                    Try
                        drv.DeviceManager.DriverPackages__setup.DeleteDriverPackage(drv)
                    Catch ex As Exception
                        ' A failed deletion is shown to the user as a critical message rather than
                        ' thrown further.
                        drv.DeviceManager.ShowMessage(ex.Message, MsgBoxStyle.Critical)
                    End Try
                End If
                e.MessageHandled = True
            End Sub
            Protected Overridable Function findSolution__showMessage(DRV__setup As IDriverPackage) As DialogResult
                Return DialogResult.None
            End Function

            Overrides ReadOnly Property Message As String
                Get
                    Return String.Format(_message)
                End Get
            End Property

            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "*.INF file Is missing"
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_InfFileMissing, _message)
            End Sub
        End Class

        ''' <summary>
        ''' Binds the generic provider, version or date mismatch check to setup packages, again with
        ''' deletion as the solution.
        ''' </summary>
        Class DriverPackageUsingDifferentInfFiles : Inherits DriverPackage.DriverPackageUsingDifferentInfFiles

            Sub New()
                MyBase.New(True, False, TNotifyType.Error, TNotifyOwner.DRV__setup, TNotify.DriverPackage_DriverPackageUsingDifferentInfFiles, {}, False)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean
                Return MyBase.NotifyEnabled(sender)
            End Function

            Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If sender Is Nothing Then Exit Sub
                If TypeOf sender Is IDriverPackage = False Then Exit Sub
                Dim drv As IDriverPackage = sender
                ' As in the missing-part class, deletion needs an override of
                ' findSolution__showMessage that returns Yes, and a failure is reported as a
                ' critical message.
                If findSolution__showMessage(drv) = DialogResult.Yes Then
                    Try
                        drv.DeviceManager.DriverPackages__setup.DeleteDriverPackage(drv)
                    Catch ex As Exception
                        drv.DeviceManager.ShowMessage(ex.Message, MsgBoxStyle.Critical)
                    End Try
                End If
                e.MessageHandled = True
            End Sub
            Protected Overridable Function findSolution__showMessage(DRV__setup As IDriverPackage) As DialogResult
                Return DialogResult.None
            End Function

            Overrides ReadOnly Property Message As String
                Get
                    Return String.Format(_message)
                End Get
            End Property

            Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Different *.INF files are in use with the driver package."
                ' The English default serves as the fallback when no translation exists for the
                ' key.
                If Language IsNot Nothing Then _message = Language.[Get](TranslateDeviceManager.notify_DiffDriversInUse, _message)
            End Sub
        End Class

    End Module

End Namespace
