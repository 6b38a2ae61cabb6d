' Supplies a tree view with four fixed top-level nodes: the PC, setup driver packages, installed
' driver packages and USB devices. It answers the base class's questions about each node's text,
' image, backing object and children. The main-node index 0–3 is the shared key across
' getMainNodeText, getMainNodeImageIndex, getMainNodeT and getSubNodes, so the four Select Case
' blocks must keep the same order. Child nodes are driver packages or USB devices. A child's image
' depends on its type and, for USB, on whether the device is presented.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Friend Class DeviceManagerNotifyTreeView__Fazit
        Inherits DeviceManagerNotifyTreeView__base

#Region "New / Dispose"

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            ' The reference is dropped after base disposal; from then on getMainNodeCount reports
            ' zero.
            DeviceManager = Nothing
        End Sub

#End Region

#Region "mainnodes"
        Public Overrides Function getMainNodeCount() As Integer
            If DeviceManager Is Nothing Then Return 0
            ' Fixed count that must match cases 0–3 in the methods below; the inline tally is 1 PC
            ' + 2 driver lists + 1 USB = 4.
            Return 4 '1PC, 2drivers, 1usb
        End Function
        Public Overrides Function getMainNodeText(ByVal index As Integer) As String
            ' English defaults stay in use when there is no manager or language; otherwise each
            ' text is looked up with its default passed as the fallback.
            Dim translate__PC As String = "PC"
            Dim translate__Driver__setup As String = "Driver packages (setup)"
            Dim translate__Driver__installed As String = "Driver packages (installed)"
            Dim translate__Usb As String = "USB devices"
            If DeviceManager Is Nothing = False AndAlso DeviceManager.Language Is Nothing = False Then
                With DeviceManager.Language
                    translate__PC = .Get(Enums.TranslateDeviceManager.PC, translate__PC)
                    translate__Driver__setup = .Get(Enums.TranslateDeviceManager.FazitDRVs__setup, translate__Driver__setup)
                    translate__Driver__installed = .Get(Enums.TranslateDeviceManager.FazitDRVs__installed, translate__Driver__installed)
                    translate__Usb = .Get(Enums.TranslateDeviceManager.UsbDevices, translate__Usb)
                End With
            End If
            ' An index outside 0–3 yields an empty string.
            Select Case index
                Case 0
                    Return translate__PC
                Case 1
                    Return translate__Driver__setup
                Case 2
                    Return translate__Driver__installed
                Case 3
                    Return translate__Usb
            End Select
            Return String.Empty
        End Function
        ''' <summary>
        ''' Both driver nodes share one image, and only the USB node varies with presented; any
        ''' other index gives -1.
        ''' </summary>
        Public Overrides Function getMainNodeImageIndex(ByVal iMain As Integer, ByVal presented As Boolean) As Integer
            Select Case iMain
                Case 0 'PC
                    Return _imageIndex_pc
                Case 1, 2 ' driver
                    Return _imageIndex_drv
                Case 3 'usb
                    If presented = True Then
                        Return _imageIndex_usb_presented
                    Else
                        Return _imageIndex_usb_notPresented
                    End If

            End Select
            Return -1
        End Function
        ''' <summary>
        ''' Index 0 returns the manager itself as the node object. Cases 1–3 dereference
        ''' DeviceManager without a null check, so a manager must be set here.
        ''' </summary>
        Public Overrides Function getMainNodeT(ByVal iMain As Integer) As IT
            Select Case iMain
                Case 0
                    Return DeviceManager
                Case 1
                    Return DeviceManager.DriverPackages__setup.NotificationsObject
                Case 2
                    Return DeviceManager.DriverPackages__installed.NotificationsObject
                Case 3
                    Return DeviceManager.USBs.NotificationsObject
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' The PC node has no children and returns Nothing, as an unknown index does.
        ''' </summary>
        Public Overrides Function getSubNodes(ByVal iMain As Integer) As System.Collections.IEnumerable
            Select Case iMain
                Case 0
                    Return Nothing
                Case 1
                    Return DeviceManager.DriverPackages__setup
                Case 2
                    Return DeviceManager.DriverPackages__installed
                Case 3
                    Return DeviceManager.USBs
            End Select
            Return Nothing
        End Function
#End Region

#Region "subnodes"
        ''' <summary>
        ''' A child node's text is the object's own ToString.
        ''' </summary>
        Public Overrides Function getSubNodeText(ByVal T As IT) As String
            Return T.ToString
        End Function
        Public Overrides Function getSubNodeImageIndex(ByVal T As IT, ByVal Presented As Boolean) As Integer
            ' USB is tested before driver package, so an object implementing both gets a USB
            ' image; any other type gives -1.
            If TypeOf T Is IUSB Then
                If Presented = True Then
                    Return _imageIndex_usb_presented
                Else
                    Return _imageIndex_usb_notPresented
                End If
            ElseIf TypeOf T Is IDriverPackage Then
                Return _imageIndex_drv
            End If
            Return -1
        End Function
#End Region

    End Class
End Namespace
