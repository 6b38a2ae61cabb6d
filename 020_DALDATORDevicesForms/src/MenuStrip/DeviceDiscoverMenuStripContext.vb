' Builds the "Discover" drop-down for a device context menu. The context strip creates one
' container item, and that item fills its DropDownItems with blue header labels, each followed by
' the setting and action items of its group. Every item receives the same parent control. Groups
' are split through AddToolStripSeparator, which skips a separator that would come first or follow
' another separator. The container itself reports unchecked, enabled and the text "Discover".
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Framework

Namespace DALDATOR.Devices.Forms.MenuStrip
#Region "Context"

''' <summary>
''' Always builds the full menu with Filter.ALL.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceDiscoverMenuStripContext
    Inherits DeviceContextMenuStrip
    ''' <summary>
    ''' Assigned once from AddMenuItem's result in the constructor and ReadOnly afterwards, so
    ''' callers can reach the group items through it.
    ''' </summary>
    Public ReadOnly DeviceDiscoverMenuStripItems As DeviceDiscoverMenuStripItems

    Friend Sub New(ByVal parent As Control)

        ' The parent control given here, not this strip, is what every item in the drop-down
        ' receives.
        Me.DeviceDiscoverMenuStripItems = Me.AddMenuItem(New DeviceDiscoverMenuStripItems(parent, Filter.ALL))
    End Sub
End Class
#End Region
#Region "Items"
<ToolboxItem(False)>
Public MustInherit Class DeviceDiscoverMenuStripItem
    Inherits DeviceToolStripMenuItem

    Sub New(ByVal parent As Control)
        MyBase.New(parent)

    End Sub

End Class
''' <summary>
''' Blue labels act as group headers. A filter other than ALL leaves out the Port, Selection and
''' Menu groups.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceDiscoverMenuStripItems
    Inherits DeviceDiscoverMenuStripItem


    Public Sub New(ByVal parent As Control, ByVal filter As Filter)

        MyBase.New(parent)

        Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Discover", .ForeColor = Color.Blue})
        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemDiscoverRun(parent))
        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemDiscoverCancel(parent))

        ' This is a plain Add rather than AddToolStripSeparator, but the list ends in the Cancel
        ' item at this point, so the result is the same.
        Me.DropDownItems.Add(New ToolStripSeparator)


        Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Configuration", .ForeColor = Color.Blue})
        Me.DropDownItems.Add(New DeviceFileMenuStripItemNew(parent))
        Me.DropDownItems.Add(New DeviceFileMenuStripItemFileLoad(parent))
        Me.DropDownItems.Add(New DeviceFileMenuStripItemSaveAs(parent))
        Me.DropDownItems.Add(New DeviceFileMenuStripItemSave(parent))
        ' The list ends in the Save item here, so this call always adds a separator.
        Me.AddToolStripSeparator()

        Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Provider", .ForeColor = Color.Blue})
        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemDiscoverDaldatorEnabled(parent))
        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemDiscover3partEnabled(parent))


        ' The Port group appears only with Filter.ALL.
        If filter = filter.ALL Then

            ' With Filter.ALL the order becomes Provider items, separator, Port label,
            ' KeepPortOpened, separator. Without it, the later unconditional call adds the only
            ' separator between Provider and Communication.
            Me.AddToolStripSeparator()
            Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Port", .ForeColor = Color.Blue})
            Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemKeepPortOpened(parent))

        End If
        ' The conditional separator keeps the optional groups from leaving doubled separators when
        ' they are left out.
        Me.AddToolStripSeparator()

        Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Communication", .ForeColor = Color.Blue})


        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemRefreshSensorCount(parent))
        Me.DropDownItems.Add(New DeviceDiscoverMenuStripItem7Bits(parent))

        ' With Filter.ALL, 7Bits is followed by a separator, the Selection label and its two
        ' items. It ends with another separator, the Menu label and MenuStripVisible. With any
        ' other filter the drop-down ends at 7Bits, with no trailing separator.
        If filter = filter.ALL Then

            Me.AddToolStripSeparator()
            Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Selection", .ForeColor = Color.Blue})


            Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemAutoSelectParameter(parent))
            Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemAutoSelectSourceObject(parent))
        End If

        If filter = filter.ALL Then

            Me.AddToolStripSeparator()
            Me.DropDownItems.Add(New ToolStripLabel With {.Text = "Menu", .ForeColor = Color.Blue})
            Me.DropDownItems.Add(New DeviceDiscoverMenuStripItemMenuStripVisible(parent))
        End If
    End Sub
    ''' <summary>
    ''' Adds nothing to an empty list, or after an item that is already a separator.
    ''' </summary>
    Friend Sub AddToolStripSeparator()
        ' The empty-list check stops a separator from appearing as the first entry.
        If Me.DropDownItems.Count = 0 Then Return
        If TypeOf Me.DropDownItems(Me.DropDownItems.Count - 1) Is ToolStripSeparator Then Return
        Me.DropDownItems.Add(New ToolStripSeparator)


    End Sub
    ''' <summary>
    ''' Container only: a click does nothing.
    ''' </summary>
    Public Overrides Sub RunFunction()

    End Sub

    ''' <summary>
    ''' These values are constants, so the container never shows a check mark and is never greyed
    ''' out, whatever the settings hold.
    ''' </summary>
    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return False

        End Get
    End Property

    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Discover"
        End Get
    End Property


End Class
#End Region
End Namespace
