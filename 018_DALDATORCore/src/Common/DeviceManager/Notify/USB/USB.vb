' Decides, for a device exposed through IUSB, whether a particular USB problem applies, builds a
' localized message for it, and can attempt a repair through the device's Devcon operations. The
' generic classes form one inheritance chain: not found on system, then parts not installed, then
' a part not installed. Below that the chain branches into driver update, missing INF,
' registry/file mismatch, differing INF drivers, deactivated and connection problem. Each level's
' NotifyEnabled first runs its base and stays silent when the shared _bGenericNotifyEnabled flag
' shows that a base level already reported, so at most one generic level of a chain reports per
' evaluation. Nested Error and Warning classes narrow a level by presence: Error only for a
' present device, Warning only for an absent one. DevconErrorCode stands outside the chain and
' also serves as a follow-up check after a driver update.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR
Namespace Common.DeviceManager.Notify.USB

    Partial Public Module USB

        Partial Public MustInherit Class UsbPartsNotInstalled : Inherits UsbNotFoundOnSystem
            ''' <summary>
            ''' Copied from the device during NotifyEnabled, so Message shows the code seen at the
            ''' last evaluation, not the current one.
            ''' </summary>
            Protected _devconErrorCode As Integer
            ''' <summary>
            ''' Both texts are filled by OnLanguageChanged; the no-driver text is a format string
            ''' whose {0} receives the device's ToString.
            ''' </summary>
            Protected _message_UsbNotInstalled As String
            Protected _message_NoSupportedDriverFound As String
            ''' <summary>
            ''' The parameterless UsbNotFoundOnSystem constructor runs first, then these assignments
            ''' overwrite its values. Derived constructors run after this one and may overwrite
            ''' _notify and _influencedNodeArray again, so the most derived class decides them.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                Me._type = type
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbPartsNotInstalled
                ' Nine device nodes are marked as influenced, the same set UsbNotFoundOnSystem
                ' passes to its base.
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc, DALDATOR.Core.Enums.TNotifyOwner.USB_HARDWARE, DALDATOR.Core.Enums.TNotifyOwner.USB_hwProvider, _
                                           DALDATOR.Core.Enums.TNotifyOwner.USB_ID, _
                                           DALDATOR.Core.Enums.TNotifyOwner.USB_Param1, DALDATOR.Core.Enums.TNotifyOwner.USB_Param2, DALDATOR.Core.Enums.TNotifyOwner.USB_Param3, _
                                           DALDATOR.Core.Enums.TNotifyOwner.USB_DRIVER, _
                                           DALDATOR.Core.Enums.TNotifyOwner.USB_infx}
                Me._canFindSolution = canFindSolution
            End Sub


            ''' <summary>
            ''' Reports a device that carries code 28, or whose parts are all uninstalled, unless
            ''' the not-found level already reported. Example: parts {A, B} with only A installed
            ''' gives False; with neither installed it gives True.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' The base return value is ignored; only the flag the base leaves behind is used.
                MyBase.NotifyEnabled(sender)

                ' A True flag here means the not-found level claimed the device, so this level
                ' reports nothing and leaves the flag True for derived levels.
                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        ' Exit Function inside Try still runs the Finally, so a non-USB sender
                        ' records False in the flag.
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                            Me._devconErrorCode = .DevconErrorCode
                            ' Code 28 reports at once without looking at parts; DevconErrorCode
                            ' deliberately skips 28, so the two classes never report the same
                            ' code.
                            If Me._devconErrorCode = 28 Then
                                NotifyEnabled = True
                                Exit Function
                            End If

                            ' Set to True as soon as any single part is installed; one installed
                            ' part is enough to silence this level.
                            Dim bPartInstalled As Boolean = False

                            ' An empty PartArray leaves the flag False, so a device with no parts
                            ' reports here.
                            For Each strPart As String In .PartArray
                                If .PartInstalled(strPart) Then
                                    bPartInstalled = True
                                End If
                            Next

                            If bPartInstalled Then
                                NotifyEnabled = False
                                Exit Function
                            End If

                            NotifyEnabled = True

                        End With
                    Finally
                        ' Recording the result lets every derived level see that this level
                        ' claimed the device.
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

#Region "Find solution"

            ''' <summary>
            ''' Picks the repair by presence: a present device is updated with the best driver
            ''' package, an absent one is removed.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                Dim bUpdate As Boolean = True

                If TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB Then
                    With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                        Select Case .Presented
                            Case True
                                Select Case bUpdate
                                    Case True : Me.findSolution__presented(DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB), e)
                                End Select

                            Case False
                                Me.findSolution__notPresented(DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB), e)

                        End Select
                    End With
                End If


            End Sub

            ''' <summary>
            ''' Returns without setting MessageHandled when the device was disposed or no longer
            ''' matches; the no-package path still sets it through the label.
            ''' </summary>
            Protected Sub findSolution__presented(ByVal usb As INTERFACEs.IUSB, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                ' Without a best package there is nothing to install, so the user is told and
                ' control jumps straight to the label.
                If usb.BestSupportedDriverPackage Is Nothing Then
                    usb.DeviceManager.ShowMessage(String.Format(_message_NoSupportedDriverFound, usb.ToString), MsgBoxStyle.Exclamation)
                    GoTo EndFunction
                Else
                    Dim obj As DALDATOR.Core.INTERFACEs.IDriverPackage = usb.InstalledDriverPackage
                End If

                ' Checked again after the package lookup; calling NotifyEnabled here also
                ' refreshes the cached error code and the flag.
                If usb.IsDisposed Then Exit Sub
                If Not Me.NotifyEnabled(usb) Then Exit Sub

                ' The first update attempt is retried once with the re-update call; response keeps
                ' whichever attempt ran last.
                Dim response As DALDATOR.Core.Structures.ExeResponse = usb.DevconUpdateByBestDriverPackage
                If Not response.IsSuccess Then
                    response = usb.DevconReUpdateByBestDriverPackage
                End If

                Dim notify As USB.DevconErrorCode = Nothing

                ' Only a device that is installed after the update is refreshed and checked for a
                ' remaining Devcon error code.
                If usb.Installed Then
                    usb.Refresh()

                    notify = New USB.DevconErrorCode
                End If

                ' If a remaining error code reports and has a solution, that solution runs instead
                ' of showing the update result. Otherwise, including when the device is not
                ' installed, the update response is shown.
                If notify IsNot Nothing AndAlso notify.NotifyEnabled(usb) AndAlso notify.CanFindSolution Then
                    notify.FindSolution(usb, e)
                Else
                    usb.DeviceManager.Devcon.TryShowMessage(usb, response)
                End If


' Both the normal path and the no-package path end here, so MessageHandled is set in either case.
EndFunction:
                e.MessageHandled = MSG_HANDLED.MH_ALL_INSTALLATIONS

            End Sub

            ''' <summary>
            ''' An absent device is removed, and the removal result is shown through Devcon.
            ''' </summary>
            Protected Sub findSolution__notPresented(ByVal usb As INTERFACEs.IUSB, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                usb.DeviceManager.Devcon.TryShowMessage(usb.DevconRemove)
                e.MessageHandled = MSG_HANDLED.MH_ALL_INSTALLATIONS
            End Sub

#End Region

            ''' <summary>
            ''' Code 28 yields the Devcon text followed by the code, for example "&lt;text&gt; (Code
            ''' 28)"; every other code gives the not-installed text.
            ''' </summary>
            Public Overrides ReadOnly Property Message As String
                Get
                    Select Case Me._devconErrorCode
                        Case 28 : Return String.Format("{1} (Code {0})", Me._devconErrorCode, DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.GetDevconMessageFromErrorCode(Me._devconErrorCode))
                    End Select

                    Return Me._message_UsbNotInstalled
                End Get
            End Property

#Region "I18n"
            ''' <summary>
            ''' The base runs first, then the English defaults are set and replaced by translations
            ''' when a language is loaded. Each default doubles as the fallback for a missing key.
            ''' </summary>
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                Me._message_UsbNotInstalled = "USB device is not installed"
                Me._message_NoSupportedDriverFound = "No soppurted driver package for {0} found"

                If Me.Language IsNot Nothing Then
                    Me._message_UsbNotInstalled = Me.Language.Get(TranslateDeviceManager.notify_UsbNotInstalled, Me._message_UsbNotInstalled)
                    Me._message_NoSupportedDriverFound = Me.Language.Get(TranslateDeviceManager.notify_NoSupportedDriverFound, Me._message_NoSupportedDriverFound)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Error variant: reports only for a present device and can find a solution.
            ''' </summary>
            Public Class [Error] : Inherits UsbPartsNotInstalled

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Adds a presence requirement on top of the generic check; an absent device never
                ''' reports here even when the generic check would.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True here, as on several other Error variants.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            Partial Public Class Warning : Inherits UsbPartsNotInstalled
                ''' <summary>
                ''' Hint appended below the base message; set in OnLanguageChanged.
                ''' </summary>
                Private _text As String

                ''' <summary>
                ''' Passes canFindSolution True, so the inherited FindSolution runs; for an absent
                ''' device that takes the removal path.
                ''' </summary>
                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, True)
                End Sub

                ''' <summary>
                ''' Mirror of Error: reports only when the generic check holds and the device is
                ''' absent.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                Public Overrides ReadOnly Property Message As String
                    Get
                        ' Produces the base message, a blank line, then the hint; for example "USB
                        ' device is not installed", two line breaks, then the troubleshooting
                        ' text.
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._text)
                    End Get
                End Property

                ''' <summary>
                ''' The base fills the shared texts first; only the hint is added here.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._text = "Start troubleshooting to uninstall this USB device"

                    If Me.Language IsNot Nothing Then
                        Me._text = Me.Language.Get(TranslateDeviceManager.notify_Connect2Uninstall, Me._text)
                    End If
                End Sub

            End Class
        End Class

        Partial Public Class UsbConnectionProblem : Inherits UsbDeactivated.Error
            ''' <summary>
            ''' Holds the exception message from the last connection test; until NotifyEnabled runs
            ''' it holds a placeholder text.
            ''' </summary>
            Private _sReason As String

            ''' <summary>
            ''' The inherited constructors of UsbDeactivated.Error run first; these assignments then
            ''' override their type, notify id, nodes and solution flag. The result is a Warning
            ''' with no solution.
            ''' </summary>
            Public Sub New()
                Me._sReason = "<NotifyEnabled(Object) required>"
                Me._type = DALDATOR.Core.Enums.TNotifyType.Warning
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbConnectionProblem
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc}
                Me._canFindSolution = False
            End Sub

            ''' <summary>
            ''' Reports an installed, present device whose test program fails its connection check.
            ''' Any failure in the deactivated level or above suppresses this level.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                ' The flag reflects the deactivated level and its bases; the Error presence filter
                ' between them only changes return values, not the flag.
                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)


                            ' Both install and presence are required, because the connection test
                            ' is meaningful only for a present, installed device.
                            If Not .Installed Then NotifyEnabled = False : Exit Function
                            If Not .Presented Then NotifyEnabled = False : Exit Function

                            ' The reason is cleared first so a stale exception text cannot survive
                            ' a passing test. A device without a test program never reports here.
                            Try
                                Me._sReason = Nothing
                                If .TestProgram IsNot Nothing Then
                                    .TestProgram.CheckConnection()
                                End If

                                NotifyEnabled = False
                                Exit Function
                            Catch ex As Exception
                                ' Any exception from CheckConnection counts as a connection
                                ' problem, and its message becomes the reason shown to the user.
                                Me._sReason = ex.Message
                                NotifyEnabled = True
                                Exit Function
                            End Try


                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Left empty: this notification offers no repair, in line with _canFindSolution being
            ''' False.
            ''' </summary>
            Public Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)

            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' Format is the reason, a space and a line break, then the refresh hint. For
                    ' example, a reason "Timeout" yields "Timeout " with the hint on the next
                    ' line.
                    Return String.Format("{1} {0}{2}", vbNewLine, Me._sReason, Me._message)
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Overwrites the deactivated text that the base OnLanguageChanged set in _message.
                Me._message = "Refresh to update this message"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_Refresh2Update, Me._message)
                End If
            End Sub
#End Region


        End Class


        Partial Public MustInherit Class UsbPartNotInstalled : Inherits UsbPartsNotInstalled
            ''' <summary>
            ''' Names of the missing parts joined with " + "; a placeholder until NotifyEnabled
            ''' runs.
            ''' </summary>
            Protected _sPart As String

            ''' <summary>
            ''' Changes only the id and the node list; the owner assignment repeats what the base
            ''' constructor already set.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._sPart = "<NotifyEnabled(Object) required>"
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbPartNotInstalled
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc}
            End Sub


            ''' <summary>
            ''' Reached only when some part is installed or the code is not 28, because otherwise
            ''' the parts level reports. Reports when at least one part is missing.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                ' True when the not-found or all-parts level claimed the device, for example on
                ' code 28.
                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)

                            Dim bPartInstalled As Boolean = False

                            ' Cleared so the list holds only the parts missing at this evaluation.
                            Me._sPart = Nothing
                            For Each strPart As String In .PartArray
                                ' Example: parts A, B, C with B and C missing gives _sPart "B + C"
                                ' and reports True.
                                If Not .PartInstalled(strPart) Then
                                    If Me._sPart Is Nothing Then
                                        Me._sPart = strPart
                                    Else
                                        Me._sPart &= " + " & strPart
                                    End If

                                    ' Despite its name, the flag here means a missing part was
                                    ' found.
                                    bPartInstalled = True
                                End If
                            Next

                            ' No missing part leaves the flag False; _sPart then stays Nothing.
                            NotifyEnabled = bPartInstalled

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Uses the parts-level repair: update when present, remove when absent.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                MyBase.FindSolution(sender, e)
            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' Example: "USB device part not installed: B + C".
                    Return String.Format("{0}: {1}", Me._message, Me._sPart)
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Replaces _message after the base has set its own texts, so the part text wins.
                Me._message = "USB device part not installed"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_UsbPartNotInstalled, Me._message)
                End If
            End Sub
#End Region

            Public Class [Error] : Inherits UsbPartNotInstalled

                ''' <summary>
                ''' Error variant with a solution; reports only for a present device.
                ''' </summary>
                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Narrows the part check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True for this Error variant.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Warning variant built with canFindSolution False; reports only for an absent device.
            ''' </summary>
            Public Class Warning : Inherits UsbPartNotInstalled

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, False)
                End Sub

                ''' <summary>
                ''' Narrows the part check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Troubleshooting hint shown under the part message.
                ''' </summary>
                Private _hint As String

                Public Overrides ReadOnly Property Message As String
                    Get
                        ' Base message, a blank line, then the hint.
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._hint)
                    End Get
                End Property

                ''' <summary>
                ''' Only the hint is set here; the part text comes from the base.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._hint = "Start troubleshooting to uninstall this USB device"

                    If Me.Language IsNot Nothing Then
                        Me._hint = Me.Language.Get(TranslateDeviceManager.notify_Connect2Uninstall, Me._hint)
                    End If
                End Sub

            End Class
        End Class

        Partial Public MustInherit Class UsbDriverUpdateAvailable : Inherits UsbPartNotInstalled
            ''' <summary>
            ''' _sUpdate carries the composed current/new package text; the two message fields are
            ''' format strings with {0} for a package's ToString.
            ''' </summary>
            Protected _sUpdate As String
            Protected _message_cur As String
            Protected _message_new As String

            ''' <summary>
            ''' Sets a placeholder for _sUpdate and this level's id and nodes after the base
            ''' constructors have run.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._sUpdate = "<NotifyEnabled(Object) required>"
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbDriverUpdateAvailable
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc}
            End Sub

            ''' <summary>
            ''' Reports an installed device whose best supported package is newer than its installed
            ''' package. Every base level must stay silent for this level to report.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                ' Cleared before the base call, so a level above that claims the device leaves no
                ' old update text behind.
                Me._sUpdate = Nothing
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                            ' An uninstalled device has no installed package to compare, so it
                            ' never reports here.
                            If Not .Installed Then NotifyEnabled = False : Exit Function

                            Dim installed As DALDATOR.Core.INTERFACEs.IDriverPackage = .InstalledDriverPackage
                            Dim supported As DALDATOR.Core.INTERFACEs.IDriverPackage = .BestSupportedDriverPackage

                            ' Either package missing means no comparison, and the level stays
                            ' silent.
                            If installed Is Nothing Then NotifyEnabled = False : Exit Function
                            If supported Is Nothing Then NotifyEnabled = False : Exit Function

                            ' Both the date and the version must be strictly newer. Example:
                            ' installed 1.0 from an older date against supported 1.2 from a later
                            ' date reports. The same version with a later date does not.
                            If installed.DriverDate < supported.DriverDate AndAlso
                                installed.DriverVersion < supported.DriverVersion Then
                                Dim sCur As String = String.Format(Me._message_cur, installed.ToString)
                                Dim sNew As String = String.Format(Me._message_new, supported.ToString)

                                ' Layout: a line break, the new-package sentence, ". ", another
                                ' line break, then the current-package sentence.
                                Me._sUpdate = String.Format("{0}{1}. {0}{2}", vbNewLine, sNew, sCur)
                                NotifyEnabled = True
                                Exit Function
                            End If


                            NotifyEnabled = False

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Uses the inherited parts-level repair, which installs the best driver package for a
            ''' present device.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                MyBase.FindSolution(sender, e)
            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' The update text already starts with a line break, so it begins on a new line
                    ' after the colon.
                    Return String.Format("{0}: {1}", Me._message, Me._sUpdate)
                End Get
            End Property

#Region "I18n"
            ''' <summary>
            ''' The base texts are set first; all three texts here replace or add to them.
            ''' </summary>
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                Me._message = "New driver update is available"
                Me._message_cur = "{0} is the current used package"
                Me._message_new = "{0} is the update package"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_UpdateAvailable, Me._message)
                    Me._message_cur = Me.Language.Get(TranslateDeviceManager.notify_UpdateAvailable_cur, Me._message_cur)
                    Me._message_new = Me.Language.Get(TranslateDeviceManager.notify_UpdateAvailable_new, Me._message_new)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Despite its name, this variant is built with the Info type and a solution; it
            ''' reports only for a present device.
            ''' </summary>
            Public Class Warning : Inherits UsbDriverUpdateAvailable

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Info, True)
                End Sub

                ''' <summary>
                ''' Narrows the update check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True for this variant.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Must be subclassed; built as Info without a solution, and reports only for an absent
            ''' device.
            ''' </summary>
            Public MustInherit Class INFO : Inherits UsbDriverUpdateAvailable

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Info, False)
                End Sub

                ''' <summary>
                ''' Narrows the update check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                Private _hint As String

                ''' <summary>
                ''' Base message, a blank line, then the connect hint.
                ''' </summary>
                Public Overrides ReadOnly Property Message As String
                    Get
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._hint)
                    End Get
                End Property

                ''' <summary>
                ''' Only the hint is set here; the update texts come from the base.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._hint = "Connect USB device to start troubleshooting"

                    If Me.Language IsNot Nothing Then
                        Me._hint = Me.Language.Get(TranslateDeviceManager.notify_Connect2TroubleShoot, Me._hint)
                    End If
                End Sub

            End Class
        End Class

        ''' <summary>
        ''' Reports when a registry driver entry of the device is missing or points to an INF file
        ''' that does not exist. It is not MustInherit, unlike its siblings.
        ''' </summary>
        Public Class UsbDriverInfxNotFound : Inherits UsbPartNotInstalled

            ''' <summary>
            ''' Sets this level's id and a node list that includes the driver, INF and parameter
            ''' nodes.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbDriverInfxNotFound
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc, DALDATOR.Core.Enums.TNotifyOwner.USB_DRIVER, DALDATOR.Core.Enums.TNotifyOwner.USB_infx, DALDATOR.Core.Enums.TNotifyOwner.USB_Param1, DALDATOR.Core.Enums.TNotifyOwner.USB_Param2, DALDATOR.Core.Enums.TNotifyOwner.USB_Param3}
            End Sub


            ''' <summary>
            ''' Runs after the part levels have had their say, so it reports only when none of them
            ''' claimed the device.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)

                            ' The first null entry or missing file reports at once. An empty
                            ' registry array never reports.
                            For Each driver As Classes.DriverRegistry In .InstalledDriverRegistryArray
                                If driver Is Nothing Then NotifyEnabled = True : Exit Function
                                ' File.Exists also returns False for an empty or invalid path, so
                                ' such an entry counts as missing.
                                If Not IO.File.Exists(driver.infFilefullname) Then NotifyEnabled = True : Exit Function
                            Next


                            NotifyEnabled = False

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                MyBase.FindSolution(sender, e)
            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' Fills {0} with a fixed, quoted Windows INF folder path; the file names
                    ' checked in NotifyEnabled are not shown.
                    Return String.Format(Me._message, """C:\Windows\INF\""")
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Replaces the part text set by the base with the driver-not-found format string.
                Me._message = "Driver not found in {0} directory"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_DriverNotFoundInFolder, Me._message)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Error variant with a solution; reports only for a present device.
            ''' </summary>
            Public Class [Error] : Inherits UsbDriverInfxNotFound

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Narrows the INF check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True for this Error variant.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Warning variant without a solution; reports only for an absent device.
            ''' </summary>
            Public Class Warning : Inherits UsbDriverInfxNotFound

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, False)
                End Sub

                ''' <summary>
                ''' Narrows the INF check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Left empty, so triggering a solution for this variant does nothing.
                ''' </summary>
                Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)

                End Sub

                ''' <summary>
                ''' Connect hint shown under the INF message.
                ''' </summary>
                Private _hint As String

                ''' <summary>
                ''' Base message, a blank line, then the hint.
                ''' </summary>
                Public Overrides ReadOnly Property Message As String
                    Get
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._hint)
                    End Get
                End Property

                ''' <summary>
                ''' Only the hint is set here.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._hint = "Connect USB device to start troubleshooting"

                    If Me.Language IsNot Nothing Then
                        Me._hint = Me.Language.Get(TranslateDeviceManager.notify_Connect2TroubleShoot, Me._hint)
                    End If
                End Sub

            End Class
        End Class

        Partial Public MustInherit Class UsbDriverRegAndOemFileXHasDiffContent : Inherits UsbDriverInfxNotFound
            ''' <summary>
            ''' Accumulated per-driver difference report; a placeholder until NotifyEnabled runs.
            ''' </summary>
            Protected _sDiffContents As String

            ''' <summary>
            ''' Sets this level's id, and nodes limited to description, driver and INF.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._sDiffContents = "<NotifyEnabled(Object) required>"
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbDriverRegAndOemFileXHasDiffContent
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc, DALDATOR.Core.Enums.TNotifyOwner.USB_DRIVER, DALDATOR.Core.Enums.TNotifyOwner.USB_infx}
            End Sub

            ''' <summary>
            ''' Compares each registry driver entry with the INF file entry at the same index and
            ''' reports if any pair differs. Each difference adds a numbered block to
            ''' _sDiffContents.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)

                            ' The arrays are paired by index, so unequal lengths throw. The
                            ' Finally still records the current result, False, before the
                            ' exception leaves.
                            If .InstalledDriverFileArray.Length <> .InstalledDriverRegistryArray.Length Then
                                Throw New ArgumentException("USB.DriverFile.Length <> USB.DriverRegistry.Length")

                            End If

                            Dim lstNotify As New List(Of INTERFACEs.ITNotifyData)
                            Dim lstEnabled As New List(Of Boolean)
                            Dim iEnabled As Boolean = False
                            Dim i As Integer = 0
                            ' Cleared so only differences from this evaluation are listed.
                            Me._sDiffContents = Nothing

                            ' i indexes the file array in step with the registry loop; every skip
                            ' jumps to iExit so i still advances.
                            For Each drvReg As DALDATOR.Core.INTERFACEs.IDriverRegistry In .InstalledDriverRegistryArray
                                Dim drvFile As DALDATOR.Core.INTERFACEs.IDriverFile = .InstalledDriverFileArray(i)
                                ' A missing file, a missing registry entry or an absent registry
                                ' key skips the pair without reporting.
                                If drvFile Is Nothing Then GoTo iExit
                                If drvReg Is Nothing Then GoTo iExit
                                If Not drvReg.RegUsbDriverInfo.HKeyExists Then GoTo iExit

                                Dim sDriverText As String = Nothing

                                ' base1 is a provider difference; base2 is a version difference
                                ' that counts only together with a provider difference; base3 is a
                                ' date difference. A version difference with an equal provider is
                                ' therefore ignored.
                                Dim base1 As Boolean = drvReg.Provider <> drvFile.Provider
                                Dim base2 As Boolean = base1 AndAlso drvReg.DriverVersion <> drvFile.DriverVersion

                                Dim base3 As Boolean = (drvReg.DriverDate <> drvFile.DriverDate)

                                ' When only the providers differ, a case-insensitive containment
                                ' match clears it. Example: "Prov" against "PROV Ltd" is treated
                                ' as equal, while "Prov" against "Other" still reports.
                                If base1 AndAlso Not base3 AndAlso Not base2 Then
                                    If drvReg.Provider.ToUpper.Contains(drvFile.Provider.ToUpper) OrElse drvFile.Provider.ToUpper.Contains(drvReg.Provider.ToUpper) Then
                                        base1 = False
                                    End If
                                End If

                                If base1 OrElse base2 OrElse base3 Then
                                    iEnabled = True
                                    sDriverText = Nothing
                                    ' Each block shows the file side (INF name, provider, version,
                                    ' date) and then the registry side under the label "Registry".
                                    sDriverText &= vbNewLine & vbNewLine & String.Format("__{0}{4}{1},{2},{3}", drvFile.infFilename, drvFile.Provider, drvFile.DriverVersionText, drvFile.DriverDateText, vbNewLine)
                                    sDriverText &= vbNewLine & vbNewLine & String.Format("__{0}{4}{1},{2},{3}", "Registry", drvReg.Provider, DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverVersionToText(drvReg.DriverVersion), DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverDateToText(drvReg.DriverDate), vbNewLine)
                                End If

                                If sDriverText IsNot Nothing Then
                                    ' Numbering is i + 1 and counts skipped pairs too; a
                                    ' difference in the second pair is labelled "Driver 2)".
                                    Me._sDiffContents &= vbNewLine & vbNewLine & String.Format("Driver {0}) {1}", i + 1, sDriverText)
                                End If

' Skip target; the increment keeps i aligned with the registry loop.
iExit:
                                i += 1

                            Next


                            ' True once any pair differed.
                            NotifyEnabled = iEnabled

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Uses the inherited parts-level repair.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                MyBase.FindSolution(sender, e)
            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' The report begins with blank lines, so the blocks start below the heading.
                    Return String.Format("{0}: {1}", Me._message, Me._sDiffContents)
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Replaces the inherited INF text with the content-difference text.
                Me._message = "*.INF driver and registry have different content(s)"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_DiffContentFound, Me._message)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Error variant with a solution; reports only for a present device.
            ''' </summary>
            Public Class [Error] : Inherits UsbDriverRegAndOemFileXHasDiffContent

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Narrows the mismatch check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True for this Error variant.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Warning variant without a solution; reports only for an absent device.
            ''' </summary>
            Public Class Warning : Inherits UsbDriverRegAndOemFileXHasDiffContent

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, False)
                End Sub

                ''' <summary>
                ''' Narrows the mismatch check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                Private _hint As String

                ''' <summary>
                ''' Base message, a blank line, then the hint.
                ''' </summary>
                Public Overrides ReadOnly Property Message As String
                    Get
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._hint)
                    End Get
                End Property

                ''' <summary>
                ''' Only the hint is set here.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._hint = "Connect USB device to start troubleshooting"

                    If Me.Language IsNot Nothing Then
                        Me._hint = Me.Language.Get(TranslateDeviceManager.notify_Connect2TroubleShoot, Me._hint)
                    End If
                End Sub

            End Class
        End Class

        ''' <summary>
        ''' Reports when an installed device's registry driver entries disagree among themselves in
        ''' provider, version or date.
        ''' </summary>
        Public MustInherit Class UsbUsingDifferentInfDrivers : Inherits UsbDriverRegAndOemFileXHasDiffContent

            ''' <summary>
            ''' Reuses the inherited _sDiffContents field for its own report and sets this level's
            ''' id.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._sDiffContents = "<NotifyEnabled(Object) required>"
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.usb_UsbUsingDifferentInfDrivers
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc, DALDATOR.Core.Enums.TNotifyOwner.USB_DRIVER, DALDATOR.Core.Enums.TNotifyOwner.USB_infx}
            End Sub

            ''' <summary>
            ''' Cleared before the base call, because the base level writes into the same field;
            ''' this keeps the base's report out of this one.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                Me._sDiffContents = Nothing

                MyBase.NotifyEnabled(sender)
                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)

                            ' Only installed devices are compared.
                            If Not .Installed Then NotifyEnabled = False : Exit Function
                            ' One entry has nothing to compare with. An empty array also reports
                            ' nothing, because the loop below does not run.
                            If .InstalledDriverRegistryArray.Length = 1 Then NotifyEnabled = False : Exit Function

                            Dim bEnabled As Boolean = False

                            ' Compares neighbours only. Example: entries A, A, B produce one
                            ' block, for the pair at indices 1 and 2.
                            For i As Integer = 0 To .InstalledDriverRegistryArray.Length - 2
                                Dim regDrv1 As Classes.DriverRegistry = .InstalledDriverRegistryArray(i)
                                Dim regDrv2 As Classes.DriverRegistry = .InstalledDriverRegistryArray(i + 1)

                                ' A null entry throws ArgumentNullException with the class, method
                                ' and index as the parameter name; the Finally records the current
                                ' result first.
                                If regDrv1 Is Nothing Then Throw New ArgumentNullException(String.Format("DriverRegistry({2}) @{0}.{1}", Me.GetType().Name, Reflection.MethodBase.GetCurrentMethod.Name, i))
                                If regDrv2 Is Nothing Then Throw New ArgumentNullException(String.Format("DriverRegistry({2}) @{0}.{1}", Me.GetType().Name, Reflection.MethodBase.GetCurrentMethod.Name, i + 1))

                                If regDrv1 Is Nothing OrElse regDrv2 Is Nothing Then
                                    bEnabled = True
                                Else


                                    Dim s As String = Nothing

                                    ' Any single difference in provider, version or date marks the
                                    ' pair.
                                    If regDrv1.Provider <> regDrv2.Provider OrElse regDrv1.DriverVersion <> regDrv2.DriverVersion OrElse regDrv1.DriverDate <> regDrv2.DriverDate Then
                                        bEnabled = True

                                        s = Nothing
                                        s &= vbNewLine
                                        s &= vbNewLine
                                        s &= String.Format("__{0}: {1},{2},{3}", regDrv1.infFilename, regDrv1.Provider, DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverVersionToText(regDrv1.DriverVersion), DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverDateToText(regDrv1.DriverDate), vbNewLine)
                                        s &= vbNewLine
                                        s &= String.Format("__{0}: {1},{2},{3}", regDrv2.infFilename, regDrv2.Provider, DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverVersionToText(regDrv2.DriverVersion), DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.DriverDateToText(regDrv2.DriverDate), vbNewLine)
                                    End If

                                    If s IsNot Nothing Then
                                        ' Each differing pair appends its own block, so several
                                        ' mismatches are all listed.
                                        Me._sDiffContents &= String.Format("{0}", s)
                                    End If

                                End If

                                regDrv1 = Nothing
                                regDrv2 = Nothing
                            Next


                            NotifyEnabled = bEnabled

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Uses the inherited parts-level repair.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                MyBase.FindSolution(sender, e)


            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' Heading text followed by the accumulated pair blocks.
                    Return String.Format("{0}: {1}", Me._message, Me._sDiffContents)
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Replaces the inherited mismatch text.
                Me._message = "Different *.INF files are in use with the driver package."

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_DiffDriversInUse, Me._message)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Error variant with a solution; reports only for a present device.
            ''' </summary>
            Public Class [Error] : Inherits UsbUsingDifferentInfDrivers

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Narrows the differing-INF check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Overridden to True for this Error variant.
                ''' </summary>
                Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                    Get
                        Return True
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Warning variant without a solution; reports only for an absent device.
            ''' </summary>
            Public Class Warning : Inherits UsbUsingDifferentInfDrivers

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, False)
                End Sub

                ''' <summary>
                ''' Narrows the differing-INF check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Left empty, so no repair runs for this variant.
                ''' </summary>
                Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)

                End Sub

                Private _hint As String

                ''' <summary>
                ''' Base message, a blank line, then the hint.
                ''' </summary>
                Public Overrides ReadOnly Property Message As String
                    Get
                        Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbNewLine, Me._hint)
                    End Get
                End Property

                ''' <summary>
                ''' Only the hint is set here.
                ''' </summary>
                Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                    MyBase.OnLanguageChanged(e)

                    Me._hint = "Connect USB device to start troubleshooting"

                    If Me.Language IsNot Nothing Then
                        Me._hint = Me.Language.Get(TranslateDeviceManager.notify_Connect2TroubleShoot, Me._hint)
                    End If
                End Sub

            End Class
        End Class

        ''' <summary>
        ''' Reports a device whose Activated flag is False, provided no part level above claimed it.
        ''' UsbConnectionProblem builds on its Error variant.
        ''' </summary>
        Public MustInherit Class UsbDeactivated : Inherits UsbPartNotInstalled

            ''' <summary>
            ''' Sets this level's id and limits the nodes to the description.
            ''' </summary>
            Public Sub New(ByVal type As DALDATOR.Core.Enums.TNotifyType, ByVal canFindSolution As Boolean)
                MyBase.New(type, canFindSolution)
                Me._owner = DALDATOR.Core.Enums.TNotifyOwner.USB
                Me._notify = DALDATOR.Core.Enums.TNotify.USB_UsbDeactivated
                Me._influencedNodeArray = {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc}
            End Sub


            ''' <summary>
            ''' Only the activation state is checked; presence filtering is left to the Error and
            ''' Warning variants.
            ''' </summary>
            Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)

                            ' A deactivated device reports regardless of install or presence.
                            If Not .Activated Then NotifyEnabled = True : Exit Function

                            NotifyEnabled = False

                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Enables the device and shows the Devcon result; a non-USB sender is ignored without
            ''' setting MessageHandled.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB Then
                    With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                        .DeviceManager.Devcon.TryShowMessage(DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB), .DevconEnable)
                        e.MessageHandled = MSG_HANDLED.MH_ALL_INSTALLATIONS
                    End With
                End If
            End Sub

            Public Overrides ReadOnly Property Message As String
                Get
                    ' Plain localized text with no device-specific detail.
                    Return Me._message
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' Replaces the inherited part text with the deactivated text.
                Me._message = "USB device is deactivated"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_UsbDeactivated, Me._message)
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Error variant with a solution; reports only for a present device.
            ''' UsbConnectionProblem derives from it.
            ''' </summary>
            Public Class [Error] : Inherits UsbDeactivated

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, True)
                End Sub

                ''' <summary>
                ''' Narrows the deactivated check to present devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                Public Overrides ReadOnly Property CanFindSolution As Boolean
                    Get
                        Return MyBase.CanFindSolution
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' The constructor throws ExParamNotSupportedException right after base initialization,
            ''' so instances cannot be created through it.
            ''' </summary>
            Public Class Warning : Inherits UsbDeactivated

                Public Sub New()
                    MyBase.New(DALDATOR.Core.Enums.TNotifyType.Warning, False)
                    Throw New ExParamNotSupportedException("UsbDeactivated.Warning")
                End Sub

                ''' <summary>
                ''' Narrows the deactivated check to absent devices.
                ''' </summary>
                Public Overrides Function NotifyEnabled(sender As Object) As Boolean
                    If Not MyBase.NotifyEnabled(sender) Then
                        Return False
                    ElseIf Not DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB).Presented Then
                        Return True
                    Else
                        Return False
                    End If
                End Function

                ''' <summary>
                ''' Left empty, so no repair runs for this variant.
                ''' </summary>
                Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)

                End Sub

            End Class
        End Class

        ''' <summary>
        ''' Reports any nonzero Devcon error code other than 28, and repairs codes 10 and 14.
        ''' findSolution__presented builds one after a driver update to handle a remaining code.
        ''' </summary>
        Public Class DevconErrorCode : Inherits TNotifyData
            ''' <summary>
            ''' Copied from the device in NotifyEnabled; CanFindSolution and Message read this
            ''' cached value.
            ''' </summary>
            Private _devconErrorCode As Integer
            ''' <summary>
            ''' Built as an Error with no general solution; CanFindSolution raises that for specific
            ''' codes.
            ''' </summary>
            Public Sub New()
                MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, DALDATOR.Core.Enums.TNotifyOwner.USB, DALDATOR.Core.Enums.TNotify.USB_DevconErrorCode, {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc}, False)

            End Sub

#Region "activation"

            ''' <summary>
            ''' Runs on its own base only, so it is independent of the USB parts chain.
            ''' </summary>
            Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                            Me._devconErrorCode = .DevconErrorCode
                            ' Code 0 and code 28 stay silent, because code 28 belongs to
                            ' UsbPartsNotInstalled. Example: code 10 reports.
                            Select Case Me._devconErrorCode
                                Case 28 : NotifyEnabled = False : Exit Function
                                Case 0 : NotifyEnabled = False : Exit Function
                                Case Else : NotifyEnabled = True : Exit Function
                            End Select
                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

#End Region

            ''' <summary>
            ''' Codes 10 and 14 always have a solution; any other code falls back to the
            ''' constructor's False.
            ''' </summary>
            Public Overrides ReadOnly Property CanFindSolution As Boolean
                Get
                    Select Case Me._devconErrorCode
                        Case 10, 14 : Return True
                    End Select
                    Return Me._canFindSolution
                End Get
            End Property

#Region "Find solution"

            ''' <summary>
            ''' Both handlers are called in turn; each reads the device's live code and returns
            ''' unless it matches its own.
            ''' </summary>
            Public Overrides Sub FindSolution(sender As Object, e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                findSolution_errorCode_10(sender, e)
                findSolution_errorCode_14(sender, e)
            End Sub

            ''' <summary>
            ''' Code 14 hands off to the device manager's reboot notification.
            ''' </summary>
            Protected Sub findSolution_errorCode_14(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB Then
                    With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                        If .DevconErrorCode <> 14 Then Exit Sub

                        ' The reboot solution receives the DeviceManager, not the USB device, as
                        ' its sender.
                        Dim rebootNotify As New DALDATOR.Core.Common.DeviceManager.Notify.DeviceManager.DeviceManager.RebootRequired
                        rebootNotify.FindSolution(.DeviceManager, e)

                        Exit Sub
                    End With
                End If
            End Sub

            ''' <summary>
            ''' Code 10 undoes the last driver update through Devcon and shows the result.
            ''' </summary>
            Protected Sub findSolution_errorCode_10(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB Then
                    With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                        If .DevconErrorCode <> 10 Then Exit Sub

                        .DeviceManager.Devcon.TryShowMessage(DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB), .DevconUndoUpdate)
                        e.MessageHandled = MSG_HANDLED.MH_ALL_INSTALLATIONS

                        Exit Sub
                    End With
                End If
            End Sub

#End Region

            ''' <summary>
            ''' Culture names are compared via ToUpper, so any casing of de-DE selects the
            ''' German-language page; every other culture gets the English page.
            ''' </summary>
            Public ReadOnly Property HelpLink As String
                Get
                    If System.Threading.Thread.CurrentThread.CurrentCulture.Name.ToUpper = "de-DE".ToUpper Then
                        Return "https://support.microsoft.com/de-de/help/310123/error-codes-in-device-manager-in-windows"
                    Else
                        Return "https://support.microsoft.com/en-en/help/310123/error-codes-in-device-manager-in-windows"
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Example: code 10 with lookup text T gives "T (Code 10)". An empty lookup falls back
            ''' to the base message instead.
            ''' </summary>
            Public Overrides ReadOnly Property Message As String
                Get
                    Dim msg As String = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.GetDevconMessageFromErrorCode(Me._devconErrorCode)

                    If String.IsNullOrEmpty(msg) Then
                        Return String.Format("{1} (Code {0})", Me._devconErrorCode, MyBase.Message)
                    End If

                    Return String.Format("{1} (Code {0})", Me._devconErrorCode, msg)
                End Get
            End Property

            Public Overrides ReadOnly Property FindSolutionUses__singleInstallation As Boolean
                Get
                    Return True
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Root of the USB chain: reports a device that is neither present nor known to the system.
        ''' Every chained level's NotifyEnabled passes through this check first.
        ''' </summary>
        Public Class UsbNotFoundOnSystem : Inherits TNotifyData
            Public Sub New()
                ' Passes an Error type, the full set of device nodes and canFindSolution True to
                ' the base.
                MyBase.New(DALDATOR.Core.Enums.TNotifyType.Error, DALDATOR.Core.Enums.TNotifyOwner.USB, DALDATOR.Core.Enums.TNotify.USB_UsbNotFoundOnSystem, {DALDATOR.Core.Enums.TNotifyOwner.USB_DeviceDesc, DALDATOR.Core.Enums.TNotifyOwner.USB_HARDWARE, DALDATOR.Core.Enums.TNotifyOwner.USB_hwProvider, DALDATOR.Core.Enums.TNotifyOwner.USB_ID, DALDATOR.Core.Enums.TNotifyOwner.USB_Param1, DALDATOR.Core.Enums.TNotifyOwner.USB_Param2, DALDATOR.Core.Enums.TNotifyOwner.USB_Param3, DALDATOR.Core.Enums.TNotifyOwner.USB_DRIVER, DALDATOR.Core.Enums.TNotifyOwner.USB_infx}, True)

            End Sub

#Region "activation"

            ''' <summary>
            ''' Any level below sees a True flag from here and stays silent, so a missing device
            ''' shows only this notification.
            ''' </summary>
            Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
                MyBase.NotifyEnabled(sender)

                If Me._bGenericNotifyEnabled Then
                    NotifyEnabled = False
                Else
                    Try
                        If Not (TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB) Then NotifyEnabled = False : Exit Function

                        With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                            ' A device that exists or is present is not missing, and the flag
                            ' records False for the levels below.
                            If .Exists Then NotifyEnabled = False : Exit Function
                            If .Presented Then NotifyEnabled = False : Exit Function

                            NotifyEnabled = True
                        End With
                    Finally
                        Me._bGenericNotifyEnabled = NotifyEnabled
                    End Try
                End If
            End Function

#End Region

#Region "Find solution"

            ''' <summary>
            ''' Removes the leftover device entry and shows the Devcon result; a non-USB sender is
            ''' ignored.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If TypeOf sender Is DALDATOR.Core.INTERFACEs.IUSB Then
                    With DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB)
                        .DeviceManager.Devcon.TryShowMessage(DirectCast(sender, DALDATOR.Core.INTERFACEs.IUSB), .DevconRemove)
                        e.MessageHandled = MSG_HANDLED.MH_ALL_INSTALLATIONS

                        Exit Sub
                    End With
                End If
            End Sub

#End Region


            Public Overrides ReadOnly Property Message As String
                Get
                    ' Returns only the localized not-found text.
                    Return Me._message
                End Get
            End Property

#Region "I18n"
            Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)

                ' English default, replaced by a translation when a language is loaded.
                Me._message = "USB device is not found in system"

                If Me.Language IsNot Nothing Then
                    Me._message = Me.Language.Get(TranslateDeviceManager.notify_UsbNotFoundOnSystem, Me._message)
                End If
            End Sub
#End Region
        End Class

    End Module

End Namespace
