' Supplies the menu entries for a device list: toggles for check boxes and port sorting, a
' show-option enum item, and Expand all and Check all commands that work on the parent tree view.
' The toggles read and write a DeviceListSettings object, which UpdatePresentation refreshes from
' the base discover settings. Their visibility comes from per-item flags on those settings. The
' tree commands reach the tree only when the parent control implements
' DeviceListPresentation.ITreeView. Each tree command picks its action and its caption from the
' same Required flag, so the caption names what a click will do.
Imports System.Windows.Forms
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms.MenuStrip
    Public MustInherit Class DeviceListMenuStripItem
        Inherits DeviceToolStripMenuItem

        ''' <summary>
        ''' Settings read by every derived item; it stays Nothing until the first UpdatePresentation
        ''' call.
        ''' </summary>
        Protected _settings As DeviceListSettings

        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub

        Public Overrides Sub UpdatePresentation()
            ' Refreshed before the base update, so any property read during that update sees the
            ' current settings.
            _settings = _discoversettings
            MyBase.UpdatePresentation()
        End Sub
        Friend ReadOnly Property ParentTreeView As DeviceListPresentation.ITreeView
            <DebuggerNonUserCode> Get
                ' Returns Nothing for any other parent, so callers have to handle a missing tree.
                If TypeOf _parent Is DeviceListPresentation.ITreeView Then
                    Return DirectCast(_parent, DeviceListPresentation.ITreeView)
                Else
                    Return Nothing
                End If
            End Get
        End Property
    End Class

    Public Class DeviceListMenuStripItemCheckBoxes
        Inherits DeviceListMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Writes the opposite of IsChecked, which reads the same setting, so each click flips
            ' CheckBoxes: True becomes False and back.
            _settings.CheckBoxes = Not IsChecked
        End Sub
        Public Overrides ReadOnly Property IsVisible As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsVisible Then Return False
                Return _settings.MenuItemCheckBoxesVisible
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property IsChecked As Boolean
            <DebuggerNonUserCode> Get
                Return _settings.CheckBoxes
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                Return "Show check boxes"
            End Get
        End Property
    End Class
    Public Class DeviceListMenuStripItemShowOption
        Inherits DeviceMenuStripItemEnum(Of DeviceListSettings, DeviceListShowOption)
        Public Sub New(parent As Control)
            ' Passes the name "ShowOption" to the generic enum item base, which is typed on
            ' DeviceListSettings and DeviceListShowOption.
            MyBase.New(parent, "ShowOption")
        End Sub
    End Class
    Public Class DeviceListMenuStripItemSortByPort
        Inherits DeviceListMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Same toggle pattern as CheckBoxes, applied to SortByPort.
            _settings.SortByPort = Not IsChecked
        End Sub
        Public Overrides ReadOnly Property IsVisible As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsVisible Then Return False
                ' Hides the item while the settings have not yet been set by UpdatePresentation.
                If _settings Is Nothing Then Return False
                Return _settings.MenuItemSortByPortVisible
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property IsChecked As Boolean
            <DebuggerNonUserCode> Get
                If _settings Is Nothing Then Return False
                Return _settings.SortByPort
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                Return "Show ports"
            End Get
        End Property
    End Class
    Public Class DeviceListMenuStripItemExpandAll
        Inherits DeviceListMenuStripItem
        Friend Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' ExpandAllRequired picks the action, and MyText tests the same flag, so a caption of
            ' "Expand all" leads to ExpandAll and "Collapse all" to CollapseAll.
            If ParentTreeView.ExpandAllRequired Then
                ParentTreeView.ExpandAll()
            Else
                ParentTreeView.CollapseAll()
            End If
        End Sub
        Public Overrides ReadOnly Property IsVisible As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsVisible Then Return False
                Return _settings.MenuItemExpandAllVisible
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                ' An empty tree leaves nothing to expand or collapse, so the item is greyed out.
                If ParentTreeView.Nodes.Count = 0 Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property IsChecked As Boolean
            <DebuggerNonUserCode> Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                If ParentTreeView.ExpandAllRequired Then
                    Return "Expand all"
                Else
                    Return "Collapse all"
                End If
            End Get
        End Property

    End Class
    Public Class DeviceListMenuStripItemCheckAll
        Inherits DeviceListMenuStripItem
        Friend Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Does nothing when the parent isn't a tree view.
            If ParentTreeView Is Nothing Then Return
            If ParentTreeView.CheckAllRequired Then
                ParentTreeView.CheckAll()
            Else
                ParentTreeView.UncheckAll()
            End If
        End Sub
        Public Overrides ReadOnly Property IsVisible As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsVisible Then Return False
                Return _settings.MenuItemCheckAllVisible
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                ' Enabled only with at least one node, check boxes switched on and the check-all
                ' flag set; the last test repeats the visibility condition.
                If Not MyBase.IsEnabled Then Return False
                If ParentTreeView.Nodes.Count = 0 Then Return False
                If Not _settings.CheckBoxes Then Return False
                Return _settings.MenuItemCheckAllVisible
            End Get
        End Property
        Public Overrides ReadOnly Property IsChecked As Boolean
            <DebuggerNonUserCode> Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                ' The caption follows CheckAllRequired the same way RunFunction does, for example
                ' "Check all" when that flag is True.
                If ParentTreeView.CheckAllRequired Then
                    Return "Check all"
                Else
                    Return "Uncheck all"
                End If
            End Get
        End Property

    End Class
End Namespace
