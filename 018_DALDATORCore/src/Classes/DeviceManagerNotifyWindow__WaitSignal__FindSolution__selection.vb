' Builds a checkbox list of notifications that a find-solution run may correct, labels each with
' its owner and an icon for the owner's kind, and writes the user's choices back to the
' notifications. initUi clears TreeView1 and fills it from a TFindSolutionEventArgs. It shows
' either the single notification given, or, for a device manager, the PC, setup and installed
' driver-package stores and USB devices in that order. Each node's Tag holds its notification.
' acceptCheckedState copies the checks back and sums up what the checked ones need. The shared
' fields _counter and _imageIndex must be set before each group is added.
Imports System.Runtime.CompilerServices
Imports DALDATOR.Core.INTERFACEs


Namespace Classes
Friend Class DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection

    ''' <summary>
    ''' Adds the three bitmaps to TreeView1.ImageList and _image16_list in the same order, so an
    ''' IndexOf result in _image16_list is also the ImageList index: PC 0, USB 1, driver 2.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Anwendungs-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _image16_PC = Common.DeviceManager.Images.DeviceManger.Image_pc_16
        _image16_USB = Common.DeviceManager.Images.DeviceManger.Image_USB_presented_16
        _image16_DRV = Common.DeviceManager.Images.DeviceManger.Image_setup_16

        TreeView1.ImageList = New ImageList()
        Dim tmpImage As Bitmap
        tmpImage = _image16_PC
        TreeView1.ImageList.Images.Add(tmpImage)
        _image16_list.Add(tmpImage)

        tmpImage = _image16_USB
        TreeView1.ImageList.Images.Add(tmpImage)
        _image16_list.Add(tmpImage)

        tmpImage = _image16_DRV
        TreeView1.ImageList.Images.Add(tmpImage)
        _image16_list.Add(tmpImage)

    End Sub

    ''' <summary>
    ''' Number of nodes added since the last initUi; gives the running number in node texts and
    ''' picks which rows are tinted.
    ''' </summary>
    Private _counter As Integer


    Private _image16_PC As Bitmap
    Private _image16_USB As Bitmap
    Private _image16_DRV As Bitmap
    Private _image16_list As New List(Of Bitmap)
    ''' <summary>
    ''' Image index given to every node the next init(owner, notify) call adds; callers set it
    ''' before each group.
    ''' </summary>
    Private _imageIndex As Integer

    ''' <summary>
    ''' The English captions are defaults, replaced only when e.T and its language object both
    ''' exist; Get receives the default as its second argument.
    ''' </summary>
    Friend Sub initUi(ByVal e As Core.EventArgs.TFindSolutionEventArgs)

        TreeView1.CheckBoxes = True
        TreeView1.ShowLines = False
        TreeView1.ShowNodeToolTips = True
        TreeView1.ShowPlusMinus = False
        TreeView1.ShowRootLines = False
        TreeView1.Nodes.Clear()


        Dim strPC As String = "PC"
        Dim strFileStorage__setup As String = "Driver packages (setup)"
        Dim strFileStorage__installed As String = "Driver packages (installed)"
        Dim strUsbDevices As String = "USB devices"
        Dim strErrors As String = "Deselect the message(s), that should not be corrected"

        If e.T IsNot Nothing Then
            If e.T.DeviceManager.Language IsNot Nothing Then
                strPC = e.T.DeviceManager.Language.[Get](Enums.TranslateDeviceManager.PC, strPC)
                strFileStorage__setup = e.T.DeviceManager.Language.[Get](Enums.TranslateDeviceManager.FazitDRVs__setup, strFileStorage__setup)
                strFileStorage__installed = e.T.DeviceManager.Language.[Get](Enums.TranslateDeviceManager.FazitDRVs__installed, strFileStorage__installed)
                strUsbDevices = e.T.DeviceManager.Language.[Get](Enums.TranslateDeviceManager.UsbDevices, strUsbDevices)
                strErrors = e.T.DeviceManager.Language.[Get](Enums.TranslateDeviceManager.DeselectNotifications, strErrors)
            End If
        End If

        ' Turns the instruction sentence into a label ending in a colon: "…corrected." becomes
        ' "…corrected:", and text without a final period simply gains ":".
        If strErrors.EndsWith(".") Then
            strErrors = strErrors.Substring(0, strErrors.Length - 1) & ":"
        Else
            strErrors &= ":"
        End If
        _label.Text = strErrors
        _counter = 0

        ' If e.T matches none of these interfaces, _imageIndex keeps its value from the previous
        ' initUi.
        If TypeOf e.T Is IDeviceManager Then
            _imageIndex = _image16_list.IndexOf(_image16_PC)
        ElseIf TypeOf e.T Is IUSB Then
            _imageIndex = _image16_list.IndexOf(_image16_USB)
        ElseIf TypeOf e.T Is IDriverPackage Then
            _imageIndex = _image16_list.IndexOf(_image16_DRV)
        End If


        ' IDs with the single-notify prefix list only e.Notify, labelled with e.T's text.
        If e.ID.StartsWith(Common.DeviceManager.Strings.DeviceManger.FindSolution__singleNotify__) Then
            'done in single-Notify-mode
            init(e.T.ToString, e.Notify)
        Else
            'done in init-all-mode
            If TypeOf e.T Is IDeviceManager Then


                Dim d As IDeviceManager
                d = CType(e.T, IDeviceManager)


                ' Each group sets its icon before adding nodes, so the numbering runs through PC,
                ' setup, installed and USB in this order.
                _imageIndex = _image16_list.IndexOf(_image16_PC)
                init(strPC, CType(d, IT))

                'init setup
                _imageIndex = _image16_list.IndexOf(_image16_DRV)
                ' The store's own notifications appear under the group caption first, then those
                ' of each item in it, labelled by the item's text.
                init(strFileStorage__setup, d.DriverPackages__setup.NotificationsObject)
                init(CType(d.DriverPackages__setup, ITCollection))

                'init installed
                _imageIndex = _image16_list.IndexOf(_image16_DRV)
                init(strFileStorage__installed, d.DriverPackages__installed.NotificationsObject)
                init(CType(d.DriverPackages__installed, ITCollection))

                'init USB
                _imageIndex = _image16_list.IndexOf(_image16_USB)
                init(strUsbDevices, d.USBs.NotificationsObject)
                init(CType(d.USBs, ITCollection))

            ElseIf TypeOf e.T Is ITCollectionNoitification Then
                ' Lists the notifications of every item in the wrapped collection, using the icon
                ' chosen above.
                Dim d As ITCollectionNoitification = CType(e.T, ITCollectionNoitification)
                init(d.Collection)
            ElseIf TypeOf e.T Is IT Then
                Dim d As IT = e.T
                init(d.ToString, d)
            End If
        End If
    End Sub
    Private Sub init(ByVal collection As ITCollection)
        For Each t As IT In collection
            init(t.ToString, t)
        Next
    End Sub
    Private Sub init(ByVal owner As String, ByVal T As IT)
        init(owner, T.Notifies, T.SupportedNotifies)
    End Sub
    ''' <summary>
    ''' A notification is offered only if soppCollection also contains it; others are skipped.
    ''' </summary>
    Private Sub init(ByVal owner As String, ByVal notifyCollection As TNotifyCollection, ByVal soppCollection As TNotifyCollection)
        For Each notify As ITNotifyData In notifyCollection
            If soppCollection.Contains(CType(notify, IUserNotify)) Then init(owner, notify)
        Next
    End Sub
    ''' <summary>
    ''' Notifications that cannot find a solution add no node and do not advance _counter, so
    ''' numbers stay gapless. The cast below expects every notify to be a UserNotify.
    ''' </summary>
    Private Sub init(ByVal owner As String, ByVal notify As ITNotifyData)
        If notify.CanFindSolution Then
            Dim strText As String = String.Format("{0}- {1}: {2}", _counter + 1, owner, notify.Message)
            Dim treeNode As New TreeNode(strText)

            treeNode.Checked = CType(notify, UserNotify)._canRunByFindSolution
            treeNode.Tag = notify
            treeNode.ImageIndex = _imageIndex
            treeNode.SelectedImageIndex = _imageIndex

            Dim clrOddNodeBackgroundColor As Color = Color.LightBlue
            Dim rowTint As Color
            ' Rows with an even _counter (the 1st, 3rd, …) get RGB(239, 245, 255), because
            ' subtracting -2 adds 2 to each channel; other rows keep the default background.
            If _counter Mod 2 = 0 Then
                Dim incrementor As Integer = -2
                rowTint = Color.FromArgb(237 - incrementor, 243 - incrementor, 253 - incrementor)

                treeNode.BackColor = rowTint
            End If
            TreeView1.Nodes.Add(treeNode)
            _counter += 1
        End If
    End Sub

    ''' <summary>
    ''' Writes each node's checkbox into its notification, counts the checked ones and ORs their
    ''' installation flags. For example, two checked notifications where only one uses the core
    ''' installation give Count 2, core True, single False.
    ''' </summary>
    Friend Function acceptCheckedState() As selectionInfo

        Dim i As New selectionInfo

        For Each o As TreeNode In TreeView1.Nodes
            ' Nodes whose Tag is not a TNotifyData are ignored.
            If TypeOf o.Tag Is TNotifyData Then
                Dim notify As UserNotify = CType(o.Tag, UserNotify)
                notify._canRunByFindSolution = o.Checked

                If o.Checked Then
                    i.Count += 1
                    i.inUse__singleInstallation = i.inUse__singleInstallation OrElse notify.FindSolutionUses__singleInstallation
                    i.inUse__coreInstallation = i.inUse__coreInstallation OrElse notify.FindSolutionUses__coreInstallation
                End If
                notify = Nothing
            End If
        Next

        Return i
    End Function
    ''' <summary>
    ''' Re-enables every listed notification without touching the checkboxes, so the tree shows the
    ''' old checks until initUi rebuilds it.
    ''' </summary>
    Friend Sub resetCheckedState()
        For Each o As TreeNode In TreeView1.Nodes
            If TypeOf o.Tag Is TNotifyData Then
                Dim notify As UserNotify = CType(o.Tag, UserNotify)
                notify._canRunByFindSolution = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' This struct offers detail information, if core or single installation should be installed or Not.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure selectionInfo
        ''' <summary>
        ''' Number of checked notifications; the two flags are True when at least one checked
        ''' notification uses that installation.
        ''' </summary>
        Friend Count As Integer
        Friend inUse__singleInstallation As Boolean
        Friend inUse__coreInstallation As Boolean

        Sub New(ByVal count As Integer, ByVal inUse__singleInstallation As Boolean, ByVal inUse__coreInstallation As Boolean)
            Me.Count = count
            Me.inUse__singleInstallation = inUse__singleInstallation
            Me.inUse__coreInstallation = inUse__coreInstallation
        End Sub
    End Structure

    ''' <summary>
    ''' Holds an owner, a notification and a zero-based index. Its ToString yields the same "n-
    ''' owner: message" text as the tree nodes, numbered from 1, with CRLFs in the message replaced
    ''' by spaces.
    ''' </summary>
    Friend Class notifyItem
        Friend _owner As String
        Friend _notify As ITNotifyData
        Friend _index As Integer

        Public Overrides Function ToString() As String
            Return String.Format("{0}- {1}: {2}", _index + 1, _owner, _notify.Message.Replace(vbCrLf, " "))
        End Function

        Sub New(ByVal owner As String, ByVal notify As ITNotifyData, ByVal index As Integer)
            _owner = owner
            _notify = notify
            _index = index
        End Sub
    End Class
End Class
End Namespace
