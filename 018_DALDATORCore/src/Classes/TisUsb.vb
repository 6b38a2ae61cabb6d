' Adapts the generic USB device to a vendor "199E" device made of three parts, "USB", "M00" and
' "M01", each with its own registry key and driver registration. The full constructor wraps each
' part's driver-info registry entry in a DriverRegistry. Driver files for M00 and M01 are rebuilt
' from those registries on each property read and cached, and Dispose releases all five objects.
' Devcon arguments for a part are built from the last three segments of that part's registry key.
' The notification list adds TIS-specific not-installed notices and drops the generic
' driver-update and part-not-installed ones. Three small label data binders tie label data to a
' TisUsb.
Imports DALDATOR.Core.CLASSEs

Namespace Classes
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class TisUsb
        Inherits USB

#Region "Contructors"

        ''' <summary>
        ''' No product identifier is given. This constructor does not build the driver registries,
        ''' so those fields stay Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New( _
                    "The Imaging Source", _
                    "199E", _
                    String.Empty)

        End Sub

        Public Sub New(ByVal deviceManager As DALDATOR.Core.INTERFACEs.IDeviceManager, ByVal hwPovider As String, ByVal hkey_usb As String)
            MyBase.New( _
                    deviceManager, _
                    hwPovider, _
                    hkey_usb)

            ' Only this constructor fills the three driver registry fields that PartInstalled and
            ' the driver file properties read.
            createM00M01RegisteredDriverInfo()
        End Sub

#Region "Initialize_RegisteredDriverInfo"

        ''' <summary>
        ''' Each DriverRegistry wraps one driver-info entry of TisRegistries and shares this
        ''' device's DeviceManager.
        ''' </summary>
        Private Sub createM00M01RegisteredDriverInfo()
            Me._usb__driverRegistry = New DriverRegistry(DeviceManager, Me.TisRegistries.RegUXBDriverInfo)
            Me._m00__driverRegistry = New DriverRegistry(DeviceManager, Me.TisRegistries.RegM00DriverInfo)
            Me._m01__driverRegistry = New DriverRegistry(DeviceManager, Me.TisRegistries.RegM01DriverInfo)
        End Sub

#End Region

#End Region

#Region "Methods"

#Region "USB"

#Region "Notify"

        ''' <summary>
        ''' Starts from the base list, with Nothing treated as empty so AddRange does not throw.
        ''' Both severities of the two TIS notices are added, and both severities of the generic
        ''' driver-update and part-not-installed notices are removed by type.
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As INTERFACEs.IUserNotify()
            Dim usbList As New Generic.List(Of INTERFACEs.IUserNotify)
            Dim usbArray1 As DALDATOR.Core.INTERFACEs.IUserNotify() = MyBase.createSupportedNotifyArray

            If usbArray1 Is Nothing Then
                Array.Resize(Of DALDATOR.Core.INTERFACEs.IUserNotify)(usbArray1, 0)
            End If

            usbList.AddRange(usbArray1)

#Region "DFGµUSBproNotInstalled"

            usbList.Add(New DALDATOR.Core.Common.DeviceManager.Notify.USB.TIS.TIS.DFGµUSBproNotInstalled.Error())
            usbList.Add(New DALDATOR.Core.Common.DeviceManager.Notify.USB.TIS.TIS.DFGµUSBproNotInstalled.Warning())
#End Region

#Region "IrReceiverNotInstalled"

            usbList.Add(New DALDATOR.Core.Common.DeviceManager.Notify.USB.TIS.TIS.IrReceiverNotInstalled.Error())
            usbList.Add(New DALDATOR.Core.Common.DeviceManager.Notify.USB.TIS.TIS.IrReceiverNotInstalled.Warning())
#End Region

            DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbDriverUpdateAvailable.Warning))
            DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbDriverUpdateAvailable.INFO))


            DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbPartNotInstalled.Error))
            DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.RemoveNotifyFromList(usbList, GetType(DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbPartNotInstalled.Warning))

            Return usbList.ToArray
        End Function

#End Region

#Region "OVERRIDES"

        ''' <summary>
        ''' The base is disposed first, then each driver file and registry. Setting each field to
        ''' Nothing makes a repeated Dispose skip objects that are already released.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            If Not Me._m00__driverFile Is Nothing Then
                Me._m00__driverFile.Dispose()

                Me._m00__driverFile = Nothing
            End If

            If Not Me._m00__driverRegistry Is Nothing Then
                Me._m00__driverRegistry.Dispose()
                Me._m00__driverRegistry = Nothing
            End If

            If Not Me._m01__driverFile Is Nothing Then
                Me._m01__driverFile.Dispose()

                Me._m01__driverFile = Nothing
            End If

            If Not Me._m01__driverRegistry Is Nothing Then
                Me._m01__driverRegistry.Dispose()
                Me._m01__driverRegistry = Nothing
            End If

            If Not Me._usb__driverRegistry Is Nothing Then
                Me._usb__driverRegistry.Dispose()
                Me._usb__driverRegistry = Nothing
            End If

        End Sub

        Protected Overrides Function createRegistries(ByVal hkey_usb As String, ByVal hkeyExists As Boolean) As UsbRegistries

            Return New TisRegistries(hkey_usb, hkeyExists)
        End Function

        ''' <summary>
        ''' Supplies the TIS-specific info screen for the object passed in.
        ''' </summary>
        Protected Overrides Function createInfoScreen(ByVal Obj As Object) As TInfoScreen
            Return New TisInfoScreen(Obj)
        End Function

        Public Overrides Function createTestProgram() As INTERFACEs.IUsbTestProgram
            Return New TisTestProgram(Me)
        End Function


        Protected Overrides Function setError(ByVal msg As UserNotify, ByVal addCase As Boolean) As Boolean
            Return MyBase.setError(msg, addCase)
        End Function

#End Region
#End Region

#End Region

#Region "Properties"

        ''' <summary>
        ''' Returns the base Registries value as TisRegistries, the type createRegistries builds.
        ''' </summary>
        Public ReadOnly Property TisRegistries As TisRegistries
            Get
                Return Me.Registries
            End Get
        End Property

        ''' <summary>
        ''' Update needs two non-null parameters and accepts them in either order. The second value
        ''' is placed last when it contains both "VID" and "PID" (any case); otherwise the two are
        ''' swapped. So ("a.inf", "USB\VID_1&amp;PID_2") and ("USB\VID_1&amp;PID_2", "a.inf") both
        ''' give `Update "a.inf" "USB\VID_1&amp;PID_2"`.
        ''' </summary>
        Public Overrides ReadOnly Property Argument(ByVal devconCommand As Enums.ExeDevconCommand, ByVal ParamArray commandParam() As String) As String
            Get
                Select Case devconCommand
                    Case Enums.ExeDevconCommand.Update
                        If commandParam.Length < 2 Then Return Nothing
                        If commandParam(0) Is Nothing Then Return Nothing
                        If commandParam(1) Is Nothing Then Return Nothing

                        Dim hwId As String = Nothing
                        Dim infPath As String = Nothing

                        If commandParam(1).ToUpper.Contains("VID") AndAlso _
                            commandParam(1).ToUpper.Contains("PID") Then
                            hwId = commandParam(0)
                            infPath = commandParam(1)
                        Else
                            hwId = commandParam(1)
                            infPath = commandParam(0)
                        End If

                        Return String.Format("{0} ""{1}"" ""{2}""", devconCommand.ToString, hwId, infPath)

                    Case Else

                        ' For any other command, the first parameter is treated as a part name.
                        Return getPartPath(devconCommand, commandParam)
                End Select
            End Get
        End Property

#Region "DriverRegistry"

        Public ReadOnly Property USB_driverRegistry As DriverRegistry
            Get
                Return Me._usb__driverRegistry
            End Get
        End Property
        ''' <summary>
        ''' Set only by the full constructor and cleared by Dispose; this backs the USB part.
        ''' </summary>
        Private _usb__driverRegistry As DriverRegistry

        Public ReadOnly Property M00_driverRegistry As DriverRegistry
            Get
                Return Me._m00__driverRegistry
            End Get
        End Property
        Private _m00__driverRegistry As DriverRegistry

        Public ReadOnly Property M01_driverRegistry As DriverRegistry
            Get
                Return Me._m01__driverRegistry
            End Get
        End Property
        Private _m01__driverRegistry As DriverRegistry

#End Region

#Region "DriverFile"

        ''' <summary>
        ''' On every read, the registry and the cached file go to TryCreateInfDriverInfo, and its
        ''' result replaces the cache.
        ''' </summary>
        Public ReadOnly Property M00_DriverFile As DriverFile
            Get
                Me._m00__driverFile = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.TryCreateInfDriverInfo(Me._m00__driverRegistry, Me._m00__driverFile)

                Return Me._m00__driverFile
            End Get
        End Property
        Private _m00__driverFile As DriverFile
        Public ReadOnly Property M01_DriverFile As DriverFile
            Get
                Me._m01__driverFile = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.TryCreateInfDriverInfo(Me._m01__driverRegistry, Me._m01__driverFile)

                Return Me._m01__driverFile
            End Get
        End Property
        Private _m01__driverFile As DriverFile

#End Region


        ''' <summary>
        ''' Lists M00 and M01 in that order; the USB part has no driver file here.
        ''' </summary>
        Public Overrides ReadOnly Property InstalledDriverFileArray As DriverFile()
            Get
                Return New DriverFile() {Me.M00_DriverFile, Me.M01_DriverFile}
            End Get
        End Property
        ''' <summary>
        ''' Same order as the driver files. The USB part's registry is reached only through
        ''' USB_driverRegistry.
        ''' </summary>
        Public Overrides ReadOnly Property InstalledDriverRegistryArray As DriverRegistry()
            Get
                Return New DriverRegistry() {Me.M00_driverRegistry, Me.M01_driverRegistry}
            End Get
        End Property

#Region "Part"

        ''' <summary>
        ''' These exact strings are the ones PartInstalled and getPartPath recognise.
        ''' </summary>
        Public Overrides ReadOnly Property PartArray() As String()
            Get
                Return New String() {"USB", "M00", "M01"}
            End Get
        End Property

        Public Overrides ReadOnly Property PartInstalled(ByVal part As String) As Boolean
            Get
                Select Case part
                    Case "USB"
                        Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(Me.USB_driverRegistry)

                    Case "M00"
                        Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(Me.M00_driverRegistry)

                    Case "M01"
                        Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(Me.M01_driverRegistry)

                    Case Else
                        ' Unknown part names go to the shared not-implemented helper with the
                        ' running accessor's name.
                        Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(System.Reflection.MethodInfo.GetCurrentMethod.Name)
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Passes the part as the single parameter, so getPartPath reads it as commandParam(0).
        ''' </summary>
        Public Overrides ReadOnly Property PartPath(ByVal devconCommand As Enums.ExeDevconCommand, ByVal part As String) As String
            Get

                Return getPartPath(devconCommand, part)

            End Get
        End Property

        ''' <summary>
        ''' The first parameter selects the part. With no parameters, the part is Nothing and the
        ''' request goes to the base PartPath.
        ''' </summary>
        Private Function getPartPath(ByVal devconCommand As Enums.ExeDevconCommand, ByVal ParamArray commandParam() As String) As String
            Dim part As String = Nothing

            If commandParam.Length > 0 Then
                part = commandParam(0)
            End If

            Select Case part

                Case "USB", "M00", "M01"

                    If Not Me.TisRegistries Is Nothing Then
                        Dim parentRegistry As UsbRegistry = Nothing


                        Select Case part
                            Case "USB"
                                parentRegistry = Me.TisRegistries.RegUXB

                            Case "M00"
                                parentRegistry = Me.TisRegistries.RegM00

                            Case "M01"
                                parentRegistry = Me.TisRegistries.RegM01

                            Case Else
                                Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(System.Reflection.MethodInfo.GetCurrentMethod.Name)
                        End Select

                        ' A path is built only when the part's registry object exists and its key
                        ' is present.
                        If Not parentRegistry Is Nothing AndAlso _
                            parentRegistry.HKeyExists Then

                            ' The last three key segments become a devcon instance path; for a key
                            ' "A\B\C\D", the result is "<command> @B\C\D". A key with three or
                            ' fewer segments gives Nothing.
                            Dim regsplit() As String = parentRegistry.HKey.Split("\"c)
                            If regsplit.Length > 3 Then
                                Dim path0 As String = regsplit(regsplit.Length - 3)
                                Dim path1 As String = regsplit(regsplit.Length - 2)
                                Dim path2 As String = regsplit(regsplit.Length - 1)

                                Return String.Format("{0} @{1}\{2}\{3}", devconCommand.ToString, path0, path1, path2)
                            End If
                        End If
                    End If

                    Return Nothing

                Case Else
                    ' Parts other than the three TIS parts are resolved by the base with the part
                    ' name alone.
                    Return MyBase.PartPath(devconCommand, part)

            End Select
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Only passes the TisUsb to the base inf1 binder.
    ''' </summary>
    Public Class TisLabelDataBinder_inf1
        Inherits UsbLabelDataBinder_inf1

#Region "Constructors"

        Public Sub New(ByVal tisUsb As TisUsb)
            MyBase.New(tisUsb)

        End Sub

#End Region

    End Class

    Public Class TisLabelDataBinder_inf2
        Inherits UsbLabelDataBinder_inf2

#Region "Constructors"


        Public Sub New(ByVal tisUsb As TisUsb)
            MyBase.New(tisUsb)

        End Sub


#End Region

    End Class

    ''' <summary>
    ''' Binds label data for the USB_Param1 notify owner of a TisUsb.
    ''' </summary>
    Public Class TisLabelDataBinder_param1
        Inherits UsbLabelDataBinder


#Region "Constructors"

        Public Sub New(ByVal tisUsb As TisUsb)
            MyBase.New(tisUsb, DALDATOR.Core.Enums.TNotifyOwner.USB_Param1)

        End Sub

#End Region

#Region "Properties"


        ''' <summary>
        ''' Always returns Nothing, whatever the base would return.
        ''' </summary>
        Public Overrides ReadOnly Property Text As String
            Get
                Return Nothing
            End Get
        End Property

#End Region


    End Class
End Namespace
