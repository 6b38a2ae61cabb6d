' Builds the device-list context menu from a single DeviceListMenuStripItems entry. That entry
' first collects the discover entries. It then adds sorting, check-box, option, check-all and
' expand-all entries according to the filter, with self-hiding separators between the groups. The
' context menu takes that entry's drop-down items as its own top-level items, so they appear flat
' instead of under a submenu.
Imports System.ComponentModel


Namespace DALDATOR.Devices.Forms.MenuStrip


    ''' <summary>
    ''' The DeviceListSettingsMenuStripItems sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceListMenuStripContext
        Inherits DeviceContextMenuStrip
        ''' <summary>
        ''' Kept after its drop-down items are placed in this menu, so callers still have typed
        ''' access to the individual entries.
        ''' </summary>
        Public ReadOnly DeviceListMenuStripItems As DeviceListMenuStripItems

        Friend Sub New(parent As Control)

            Me.New(parent, Filter.ALL)

        End Sub

        Friend Sub New(parent As Control, filter As Filter)

            MyBase.New
            Me.DeviceListMenuStripItems = New DeviceListMenuStripItems(parent, filter)
            ' Items are taken in order, so the separators and filter choices made by the entry
            ' carry over unchanged.
            For Each a As ToolStripItem In Me.DeviceListMenuStripItems.DropDownItems
                Me.Items.Add(a)
            Next

        End Sub


    End Class

    ''' <summary>
    ''' The main DeviceListSettingsMenuStripItems sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceListMenuStripItems
        Inherits DeviceToolStripMenuItem

        Public ReadOnly DeviceDiscoverMenuStripItemDiscoverRun As DeviceDiscoverMenuStripItemDiscoverRun
        Public ReadOnly DeviceDiscoverMenuStripItemDiscoverCancel As DeviceDiscoverMenuStripItemDiscoverCancel


        Public ReadOnly DeviceDiscoverMenuStripItems As DeviceDiscoverMenuStripItems

        ''' <summary>
        ''' Each optional entry field stays Nothing when the filter excludes it, so callers must
        ''' check for Nothing before using it.
        ''' </summary>
        Public ReadOnly DeviceListMenuStripItemSortByPort As DeviceListMenuStripItemSortByPort
        Public ReadOnly DeviceListMenuStripItemCheckBoxes As DeviceListMenuStripItemCheckBoxes
        Public ReadOnly DeviceListMenuStripItemShowOption As DeviceListMenuStripItemShowOption
        Public ReadOnly DeviceListMenuStripItemExpandAll As DeviceListMenuStripItemExpandAll
        Public ReadOnly DeviceListMenuStripItemCheckAll As DeviceListMenuStripItemCheckAll

        Friend Sub New(parent As Control)


            Me.New(parent, Filter.ALL)
        End Sub

        Friend Sub New(parent As Control, filter As Filter)
            MyBase.New(parent)
            Me.DeviceDiscoverMenuStripItems = New DeviceDiscoverMenuStripItems(parent, filter)
            ' Places the discover entries at the front of this submenu.
            For Each a In Me.DeviceDiscoverMenuStripItems.DropDownItems
                Me.DropDownItems.Add(a)
            Next
            ' Example: with a filter that adds none of sort, check boxes or options, the second
            ' AddSeparator finds a separator as the last item and adds nothing.
            Me.AddSeparator()

            ' A zero filter adds every optional entry. Filter.Devices adds only sorting here, and
            ' Filter.Selection adds only check-all below.
            If filter = Filter.Devices OrElse filter = 0 Then
                DeviceListMenuStripItemSortByPort = DirectCast(Me.AddMenuItem(New DeviceListMenuStripItemSortByPort(parent)), DeviceListMenuStripItemSortByPort)
            End If
            If filter = 0 Then
                DeviceListMenuStripItemCheckBoxes = DirectCast(Me.AddMenuItem(New DeviceListMenuStripItemCheckBoxes(parent)), DeviceListMenuStripItemCheckBoxes)
            End If
            If filter = 0 Then
                DeviceListMenuStripItemShowOption = DirectCast(Me.AddMenuItem(New DeviceListMenuStripItemShowOption(parent)), DeviceListMenuStripItemShowOption)
            End If
            Me.AddSeparator()
            If filter = Filter.Selection OrElse filter = 0 Then
                DeviceListMenuStripItemCheckAll = DirectCast(Me.AddMenuItem(New DeviceListMenuStripItemCheckAll(parent)), DeviceListMenuStripItemCheckAll)
            End If
            ' Expand-all is added for every filter.
            DeviceListMenuStripItemExpandAll = DirectCast(Me.AddMenuItem(New DeviceListMenuStripItemExpandAll(parent)), DeviceListMenuStripItemExpandAll)
        End Sub


        Public Overrides ReadOnly Property IsChecked As Boolean
            Get

                Return False

            End Get

        End Property

        ''' <summary>
        ''' Always True, so the submenu stays clickable even while a discovery or file load disables
        ''' its children.
        ''' </summary>
        Public Overrides ReadOnly Property IsEnabled As Boolean
            Get
                Return True

            End Get

        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                ' Returns the current Text, so the refresh in UpdatePresentation keeps whatever
                ' caption was assigned.
                Return Me.Text

            End Get
        End Property

        ''' <summary>
        ''' Nothing to run, because this entry only groups its children.
        ''' </summary>
        Public Overrides Sub RunFunction()

        End Sub
    End Class

End Namespace
