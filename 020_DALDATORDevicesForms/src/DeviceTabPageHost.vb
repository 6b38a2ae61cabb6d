' A tab page that can carry a menu strip docked along its top edge. When built with menu items, it
' creates the strip and reorders it each time a child control is added.
Option Strict On
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms
    <ToolboxItem(False)>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    <ToolboxBitmap(GetType(TabPage))>
    Public Class DeviceTabPageHost
        Inherits TabPage

        Public Sub New()
            MyBase.new
        End Sub

        Public Sub New(menuitems() As ToolStripItem)
            ' A null or empty array leaves _menu as Nothing and hooks no handler, which gives a
            ' plain tab page.
            If menuitems IsNot Nothing AndAlso menuitems.Length <> 0 Then
                _menu = New System.Windows.Forms.MenuStrip()
                _menu.Dock = DockStyle.Top
                _menu.Parent = Me
                _menu.Items.AddRange(menuitems)
                _menu.Name = DateTime.Now.ToLongTimeString
                AddHandler Me.ControlAdded, AddressOf DeviceTabPageHost_ControlAdded
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            RemoveHandler Me.ControlAdded, AddressOf DeviceTabPageHost_ControlAdded
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents _menu As System.Windows.Forms.MenuStrip

        Private Sub DeviceTabPageHost_ControlAdded(sender As Object, e As ControlEventArgs)
            If _menu IsNot Nothing AndAlso Controls.Contains(_menu) Then
                ' Index Count-1 is the back of the z-order, which WinForms docks first, so the
                ' strip keeps the top edge above controls docked later.
                Controls.SetChildIndex(_menu, Controls.Count - 1)
            End If
        End Sub

    End Class
End Namespace
