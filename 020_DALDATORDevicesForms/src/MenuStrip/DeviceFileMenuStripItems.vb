' Provides the file menu for device configurations: a container item whose drop-down shows a blue
' heading, then New, Load, Save as and Save entries, each acting on DeviceCollection. Every entry
' is built for the same parent control and reports its own caption, enabled state and checked
' state through overrides of DeviceToolStripMenuItem. Save derives from Save as and swaps only the
' file name it hands to SaveToFileAsync, so both share one RunFunction and differ in FullFilename,
' their enabled test and their caption.
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Interfaces
Imports System.IO

Namespace DALDATOR.Devices.Forms.MenuStrip

    <ToolboxItem(False)>
    Public MustInherit Class DeviceFileMenuStripItem
        Inherits DeviceToolStripMenuItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
    End Class

    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripItems
        Inherits DeviceFileMenuStripItem

        Public Sub New(parent As Control)
            MyBase.New(parent)

            ' The heading reuses MyText, so it reads "Configuration", the same as the container
            ' item.
            DropDownItems.Add(New ToolStripLabel With {.Text = MyText, .ForeColor = Drawing.Color.Blue})
            DropDownItems.Add(New DeviceFileMenuStripItemNew(parent))
            DropDownItems.Add(New DeviceFileMenuStripItemFileLoad(parent))
            DropDownItems.Add(New DeviceFileMenuStripItemSaveAs(parent))
            DropDownItems.Add(New DeviceFileMenuStripItemSave(parent))
        End Sub


        ''' <summary>
        ''' The container only opens its drop-down; clicking it runs nothing.
        ''' </summary>
        Public Overrides Sub RunFunction()
            'NoFunctions
        End Sub
        Public Overrides ReadOnly Property IsChecked As Boolean
            <DebuggerNonUserCode> Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                Return "Configuration"
            End Get
        End Property
    End Class


    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripItemFileLoad
        Inherits DeviceFileMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Starts the load through the shared DeviceCollection call, with Nothing as the first
            ' argument and the keep-port-opened flag from the discover settings.
            DeviceCollection.LoadFromFileAsync(Nothing, DALDATOR.MySettings.DllFormSettings.DiscoverSettings.bKeepPortOpened)
        End Sub

        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                If Not TypeOf ParentPresentationTool Is IDevicePresentationTool Then Return False

                ' Disabled while a load is running, so the menu can't start a second load on top
                ' of it.
                If DeviceCollection.LoadFromFileRunning Then Return False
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
                Return "Load ..."
            End Get
        End Property
    End Class


    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripItemSaveAs
        Inherits DeviceFileMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Casts the parent tool to IDevicePresentationTool and its presented object to
            ' DeviceCollection; IsEnabled checks both of these first. Save reuses this method, so
            ' it passes its own file name but the same FileSaveReason.SaveAs value.
            DirectCast(DirectCast(ParentPresentationTool, IDevicePresentationTool).
                PresentedObject, DeviceCollection).
                    SaveToFileAsync(FullFilename, FileSaveReason.SaveAs)
        End Sub
        ''' <summary>
        ''' Nothing here, so Save as hands SaveToFileAsync no file name; Save overrides this with
        ''' the presentation's LoadFileName.
        ''' </summary>
        Public Overridable ReadOnly Property FullFilename As String
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                If Not TypeOf ParentPresentationTool Is IDevicePresentationTool Then Return False
                If DirectCast(ParentPresentationTool, IDevicePresentationTool).PresentedObject Is Nothing Then Return False
                If Not TypeOf DirectCast(ParentPresentationTool, IDevicePresentationTool).PresentedObject Is DeviceCollection Then Return False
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
                Return "Save as ..."
            End Get
        End Property

    End Class
    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripItemSave
        Inherits DeviceFileMenuStripItemSaveAs
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        ''' <summary>
        ''' An empty or Nothing value disables the item and drops the name from its caption.
        ''' </summary>
        Public Overrides ReadOnly Property FullFilename As String
            Get
                Return DirectCast(ParentPresentationTool, IDevicePresentationTool).Presentation.LoadFileName
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                ' The base check runs first, so FullFilename below casts the parent tool only
                ' after it is known to be an IDevicePresentationTool.
                If Not MyBase.IsEnabled Then Return False
                If String.IsNullOrEmpty(FullFilename) Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                If String.IsNullOrEmpty(FullFilename) Then
                    Return $"Save ..."
                Else
                    ' Only the file name part is shown: a FullFilename of dir\plant.cfg gives
                    ' "Save plant.cfg ...".
                    Return $"Save {Path.GetFileName(FullFilename)} ..."
                End If
            End Get
        End Property
    End Class


    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripItemNew
        Inherits DeviceFileMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' Loads an empty configuration under the fixed name STANDARD.CFG; unlike Load, this
            ' item doesn't depend on the parent tool type.
            DeviceCollection.LoadEmptyFile("STANDARD.CFG")
        End Sub
        Public Overrides ReadOnly Property IsEnabled As Boolean
            <DebuggerNonUserCode> Get
                If Not MyBase.IsEnabled Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            <DebuggerNonUserCode> Get
                Return $"New ..."
            End Get
        End Property
        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
