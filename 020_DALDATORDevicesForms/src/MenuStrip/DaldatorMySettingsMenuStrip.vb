' Builds a context menu whose single "MySettings" submenu holds two check entries, each bound to a
' Boolean flag on MySettings.DllApiSettings. Clicking an entry runs RunFunction, which inverts its
' flag, and the inherited click handling then calls UpdatePresentation so the check mark follows
' the new value. The discover entries expose the same two flags, so a change made in either menu
' shows up in the other once that menu refreshes.
Imports DALDATOR.Devices.Forms.Settings
Imports System.ComponentModel
Imports DALDATOR.DLL

Namespace DALDATOR.Devices.Forms.MenuStrip


    ''' <summary>
    ''' The MySettings context menu of the DeviceContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DaldatorSettingsMenuStripContext
        Inherits DeviceContextMenuStrip
        ''' <summary>
        ''' Holds the MySettings submenu that the constructor adds, so callers can reach its entries
        ''' after construction.
        ''' </summary>
        Public ReadOnly DaldatorMySettingsMenuStripItem As DaldatorMySettingsMenuStripItems
        Friend Sub New(parent As Control)

            ' AddMenuItem returns the item typed as ToolStripMenuItem, so the DirectCast restores
            ' the concrete type. It cannot fail, because the argument was just created as that
            ' type.
            DaldatorMySettingsMenuStripItem = DirectCast(Me.AddMenuItem(New DaldatorMySettingsMenuStripItems(parent)), DaldatorMySettingsMenuStripItems)
        End Sub
    End Class


    ''' <summary>
    ''' The MySettings sub menu entry of the DeviceContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public MustInherit Class DaldatorMySettingsMenuStripItem
        Inherits DeviceToolStripMenuItem
        Public Sub New(parent As Control)
            MyBase.New(parent)

        End Sub
        Public Overrides Sub UpdatePresentation()
            MyBase.UpdatePresentation()
        End Sub
    End Class

    ''' <summary>
    ''' The MySettings sub menu entry of the DeviceContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DaldatorMySettingsMenuStripItems
        Inherits DaldatorMySettingsMenuStripItem
        Public Sub New(parent As Control)

            MyBase.New(parent)
            ' Children are added after MyBase.New, so the refresh in the base constructor runs
            ' while the submenu is still empty. They are refreshed later, when the drop-down opens
            ' and the whole subtree is updated.
            Me.DropDownItems.Add(New DaldatorMySettingsMenuStripItemDiscover3partEnabled(parent))
            Me.DropDownItems.Add(New DaldatorMySettingsMenuStripItemDiscoverDaldatorEnabled(parent))

        End Sub


        ''' <summary>
        ''' Empty because this entry only opens its submenu. A click still triggers a refresh
        ''' through the base click handler.
        ''' </summary>
        Public Overrides Sub RunFunction()

        End Sub
        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                ' A container entry that is never shown as checked.
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            Get
                Return "MySettings"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The 3pard sub menu entry of the DeviceContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DaldatorMySettingsMenuStripItemDiscover3partEnabled
        Inherits DaldatorMySettingsMenuStripItem
        Public Sub New(parent As Control)

            MyBase.New(parent)

        End Sub


        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                ' Read on every refresh, so the check mark reflects the flag's current value even
                ' when another menu changed it.
                Return MySettings.DllApiSettings.Discover3partEnabled
            End Get

        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Discover 3rd party enabled"
            End Get
        End Property

        Public Overrides Sub RunFunction()

            ' Each click flips the stored flag. The base click handler's Finally block then
            ' redraws the check mark from IsChecked.
            MySettings.DllApiSettings.Discover3partEnabled = Not MySettings.DllApiSettings.Discover3partEnabled
        End Sub
    End Class

    ''' <summary>
    ''' The 3pard sub menu entry of the DeviceContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DaldatorMySettingsMenuStripItemDiscoverDaldatorEnabled
        Inherits DaldatorMySettingsMenuStripItem
        Public Sub New(parent As Control)


            MyBase.New(parent)

        End Sub

        Public Overrides ReadOnly Property IsChecked As Boolean
            Get

                Return MySettings.DllApiSettings.DiscoverDaldatorEnabled

            End Get

        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Discover DALDATOR devices enabled"

            End Get
        End Property

        Public Overrides Sub RunFunction()
            ' Uses the same toggle pattern as the third-party entry, applied to the
            ' DiscoverDaldatorEnabled flag.
            MySettings.DllApiSettings.DiscoverDaldatorEnabled = Not MySettings.DllApiSettings.DiscoverDaldatorEnabled

        End Sub
    End Class


End Namespace
