' Builds a shortcut menu whose entries all share one device manager, which the constructor hands
' to the base menu and to each item it creates. Items appear in the order added: the find-solution
' entry tagged with the DRVs__inst owner value, the two install entries, then refresh, in three
' groups split by separators.
Option Strict On

Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Context menu for the group of installed driver packages.
''' </summary>
Friend Class ToolContextMenuDeviceManager__DriverPackages__installed
    Inherits ToolContextDeviceManager__core

    ''' <summary>
    ''' The deviceManager is not kept in this class; it is only passed on, so the base and every
    ''' item act on the same instance.
    ''' </summary>
    Sub New(ByVal deviceManager As IDeviceManager)
        ' Visual Basic requires this base call to come first, so the base menu is set up before
        ' any item is added.
        MyBase.New(deviceManager)

        ' --------------------------------------------------------------------------------
        ' find solution
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__TCollection__lateBinding(deviceManager, Enums.TNotifyOwner.DRVs__inst))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' install driver packages
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackages__setup__install(deviceManager))

        ' --------------------------------------------------------------------------------
        ' install driver package by dailog
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackage__installByDialog(deviceManager))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' refresh
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager))

    End Sub

End Class
End Namespace
