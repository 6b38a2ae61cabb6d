' Adapts the generic USB device to a single-part device identified by "067B" and "2303", whose
' only part is named "PORT". The base class receives a ProlificRegistries instance and a
' SerialPortTest through the factory overrides, and the description and port name are read back
' through that registry object. The notification list comes from the base with both
' driver-update-available notices taken out. For the devcon Update command, two supplied
' parameters are used as they are; otherwise devcon's hwids output is scanned for the hardware ID.
Namespace Classes
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class ProlificUsb
        Inherits USB

#Region "Constructor"

        ''' <summary>
        ''' Passes only the fixed vendor name and the two hex identifiers to the base.
        ''' </summary>
        Public Sub New()
            MyBase.New(
                "Prolific",
                "067B",
                "2303"
            )
        End Sub

        Public Sub New(ByVal devcieManager As INTERFACEs.IDeviceManager, ByVal hwPovider As String, ByVal hkey_usb As String)
            MyBase.New(devcieManager, hwPovider, hkey_usb)
        End Sub


#End Region

#Region "Methods"

#Region "Notify"

        ''' <summary>
        ''' The base array is copied into a list so entries can be removed. A Nothing array is first
        ''' replaced by an empty one, because List.AddRange throws on Nothing.
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As INTERFACEs.IUserNotify()
            Dim usbList As New Generic.List(Of INTERFACEs.IUserNotify)
            Dim usbArray1 As DALDATOR.Core.INTERFACEs.IUserNotify() = MyBase.createSupportedNotifyArray

            If usbArray1 Is Nothing Then
                Array.Resize(Of DALDATOR.Core.INTERFACEs.IUserNotify)(usbArray1, 0)
            End If

            usbList.AddRange(usbArray1)


            ' Both severities of the driver-update-available notice are removed by type, so
            ' neither is ever reported for this device.
            Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbDriverUpdateAvailable.Warning))
            Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbDriverUpdateAvailable.INFO))

            Return usbList.ToArray
        End Function

#End Region

#Region "OVERRIDES"

        ''' <summary>
        ''' Factory used by the base to build this device's registry view; passing Me gives the
        ''' registries a link back to this device.
        ''' </summary>
        Protected Overrides Function createRegistries(ByVal hkey_usb As String, ByVal hkeyExists As Boolean) As UsbRegistries
            Return New ProlificRegistries(hkey_usb, hkeyExists, Me)
        End Function

        Public Overrides Function createTestProgram() As INTERFACEs.IUsbTestProgram
            Return New SerialPortTest(Me)
        End Function

#End Region

#End Region

#Region "Properties"

        ''' <summary>
        ''' Returns the base Registries value as ProlificRegistries, which matches the object
        ''' createRegistries builds.
        ''' </summary>
        Public ReadOnly Property ProlificRegistries As ProlificRegistries
            Get
                Return Me.Registries
            End Get
        End Property

        ''' <summary>
        ''' Update builds `Update "&lt;first&gt;" "&lt;second&gt;"` directly when exactly two
        ''' parameters are given. Otherwise the second value is taken from devcon's hwids output.
        ''' </summary>
        Public Overrides ReadOnly Property Argument(devconCommand As Enums.ExeDevconCommand, ParamArray commandParam() As String) As String
            Get
                Select Case devconCommand
                    Case Enums.ExeDevconCommand.Update

                        If commandParam.Length = 2 Then
                            Return String.Format("{0} ""{1}"" ""{2}""", devconCommand.ToString, commandParam(0), commandParam(1))
                        End If

                        'Get hwId from devcon cli
                        Dim oldSearchString As String = "Hardware ID:"

                        ' Runs devcon's hwids command for this device; a failed run falls through
                        ' to Nothing.
                        Dim exeResponse As Structures.ExeResponse = DeviceManager.Devcon.RunCommand(Me, Enums.ExeDevconCommand.hwids)

                        If exeResponse.IsSuccess Then
                            Dim responseString As String = exeResponse.StandardOutputReadToEnd
                            If String.IsNullOrEmpty(responseString) Then Return Nothing

                            Dim newSearchString As Boolean = False

                            ' CChar(vbCrLf) keeps only the carriage return, so every piece after
                            ' the first still starts with a line feed, which is stripped before
                            ' trimming.
                            For Each sLine As String In responseString.Split(CChar(vbCrLf))
                                ' The flag was set by the previous line, so the line right after
                                ' the first header is returned. For example, "  Hardware IDs:"
                                ' followed by "\n    ABC" gives `Update "<first>" "ABC"`. If no
                                ' header is found, or it is the last line, the loop ends and
                                ' Nothing is returned.
                                If newSearchString Then

                                    responseString = sLine.Replace(vbLf, String.Empty)
                                    responseString = Trim(responseString)


                                    Return String.Format("{0} ""{1}"" ""{2}""", devconCommand.ToString, commandParam(0), responseString)
                                End If

                                sLine = sLine.ToUpper

                                ' Matching is done on the upper-cased line, so "Hardware IDs"
                                ' matches in any letter case.
                                newSearchString = (sLine.Contains("Hardware".ToUpper) AndAlso sLine.Contains("IDs".ToUpper))

                            Next
                        End If

                        Return Nothing
                    Case Else
                        ' Other commands go to the base property without the extra parameters.
                        Return MyBase.Argument(devconCommand)
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the registries or the port entry are missing. Returns the port
        ''' key's friendly name when that key exists, and the base description otherwise.
        ''' </summary>
        Public Overrides ReadOnly Property DeviceDesc As String
            Get
                If Me.ProlificRegistries Is Nothing Then
                    Return Nothing
                End If

                If Me.ProlificRegistries.RegPORT Is Nothing Then
                    Return Nothing
                End If

                If Me.ProlificRegistries.RegPORT.HKeyExists Then
                    Return Me.ProlificRegistries.RegPORT.FriendlyName
                Else
                    Return MyBase.DeviceDesc
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PartArray() As String()
            Get
                Return New String() {"PORT"}
            End Get
        End Property

        Public Overrides ReadOnly Property PortName As String
            Get
                Return Me.ProlificRegistries.RegDeviceParameters.PortName
            End Get
        End Property

        Public Overrides ReadOnly Property PartInstalled(part As String) As Boolean
            Get
                Select Case part
                    Case "PORT"
                        ' Only the first entry of the installed driver registry array is checked
                        ' for the PORT part.
                        Return Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(Me.InstalledDriverRegistryArray(0))
                    Case Else
                        ' Any other part name is handed to the shared not-implemented helper
                        ' together with the running accessor's name, and its result is returned.
                        Return Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(System.Reflection.MethodInfo.GetCurrentMethod.Name)
                End Select
            End Get
        End Property

        Public Overrides ReadOnly Property PartPath(ByVal devconCommand As Enums.ExeDevconCommand, ByVal part As String) As String
            Get
                Return MyBase.PartPath(devconCommand, part)
            End Get
        End Property

#End Region

    End Class
End Namespace
